Partial Class H2_insatu_Hikaku
    Inherits System.Windows.Window
    Implements System.IDisposable

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                RemoveHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change
                RemoveHandler Me._H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Me.Progress_Change
                _dicTreeExpand.Clear()
                _dicTreeCheck.Clear()
                gImagePath = ""
                gPreviewPath = ""
                gWorkPath = ""
                gintEsc = 0

                'DataTableをクリアする
                _dsSekkeisyo.T030.Clear()
                _dsSekkeisyo.T031.Clear()
                _dsSekkeisyo.T040.Clear()
                _dsSekkeisyo.T041.Clear()
                _dsSekkeisyo.T042.Clear()
                _dsSekkeisyo.Dispose()

                _dsSagyo.U030.Clear()
                _dsSagyo.U031.Clear()
                _dsSagyo.U040.Clear()
                _dsSagyo.U041.Clear()
                _dsSagyo.U042.Clear()
                _dsSagyo.Dispose()

                _dicItiranPageNo.Clear()
                _dicL005.Clear()

                _dicTreeCheck.Clear()
                _dicTreeExpand.Clear()

                _dic帳票.Clear()
                _dic定数.Clear()
                _H2_Insatu_ViewModel1.Dispose()
                System.GC.Collect(2)

            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

    Friend WithEvents H2_Insatu As H2_insatu_Hikaku
    Friend WithEvents Ribbon As Microsoft.Windows.Controls.Ribbon.Ribbon
    Friend WithEvents RibbonApplicationMenuItem_HozonSyuryo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItem_Syuryo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonToggleButton_RibbonMini As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton
    Friend WithEvents RibbonTab_Home As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group01_00 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Syuryo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_04 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_比較実行 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_05 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_前を表示 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_次を表示 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_06 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_経費情報閉じる As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_01 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonCheckBox_発注_名規 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_数量 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_単位 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_施工P条件 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_明細 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_明細数 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_明細の内訳数 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_発注_突合ID使用 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents Group01_02 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonCheckBox_積上_名規 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_数量 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_単位 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_単価 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_金額 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_共通仮設費_明細 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_現場管理費_明細 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_一般管理費_明細 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_明細ユーザー集計 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_積上_突合ID使用 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents Group01_03 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonCheckBox_発注図書指定 As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents Group01_07 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_結果一覧 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonTab_Option As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group4 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonComboBox_TreeHeder As Microsoft.Windows.Controls.Ribbon.RibbonComboBox
    Friend WithEvents RibbonGallery_TreeHeder As Microsoft.Windows.Controls.Ribbon.RibbonGallery
    Friend WithEvents RibbonGalleryCategory_TreeHeder As Microsoft.Windows.Controls.Ribbon.RibbonGalleryCategory
    Friend WithEvents grid_設計書エリア As System.Windows.Controls.Grid
    Friend WithEvents ColumnDefinition_Tree As System.Windows.Controls.ColumnDefinition
    Friend WithEvents Grid_Tree As System.Windows.Controls.Grid
    Friend WithEvents Grid_KisotankaHyoji As System.Windows.Controls.Grid
    Friend WithEvents ToggleButton_Hyojikirikae As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents CheckBox_KisotankaHyoji As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_Kosyubetu As System.Windows.Controls.CheckBox
    Friend WithEvents SpreadGridViewer1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents TreeView00 As System.Windows.Controls.TreeView
    Friend WithEvents GridSplitter01 As System.Windows.Controls.GridSplitter
    Friend WithEvents TreeView01 As System.Windows.Controls.TreeView
    Friend WithEvents GridSplitter02 As System.Windows.Controls.GridSplitter
    Friend WithEvents TabControl1 As System.Windows.Controls.TabControl
    Friend WithEvents TabItem_00 As System.Windows.Controls.TabItem
    Friend WithEvents Grid_表1 As System.Windows.Controls.Grid
    Friend WithEvents Grid_工事名_1 As System.Windows.Controls.Grid
End Class
