' Handles the unit-price detail settings (単価詳細設定) on the window's two spread grids, 基礎 and 損料.
' 単価詳細設定の更新 clears the highlights, then reloads the settings from one of three sources: the active
' estimate, a unit-price pattern, or the master rules. It then rebinds the grids and validates
' them. CellBeginEdit stores the grid being edited in _GcSpreadGrid and swaps in combo cell types
' built from the current selections. Get_cltTankaSyousaiSettei and
' TankaSyousaiSettei_AddFormulaRule read that field, so they only work properly after an edit has
' begun. Every catch writes the message as a warning to both the event log and the file log.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon.View
Imports H2Classes.Model
Imports H2Classes.Model.Kihon_Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.Common.SkLog
Imports SkClasses.Model.Enum
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class Kihon_View
    Inherits System.Windows.Window

    ''' <summary>
    ''' Main view model that every method here reads. The selected orderer master, unit-price area,
    ''' apply date and the single-price detail collections all come from it.
    ''' </summary>
    Private _Kihon_ViewModel As Kihon_ViewModel                                 'ViewModel
    Private _Kihon_ViewModel_歩掛年月日 As ViewModel_歩掛年月日
    ''' <summary>
    ''' The event log and file log are always written as a pair in each catch block below.
    ''' </summary>
    Private myEventlog As SKEventLog
    Private myFilelog As SKFileLog
#Region "変数"
    ''' <summary>
    ''' Grid whose cell most recently began editing. It stays Nothing until CellBeginEdit runs; if
    ''' it is read before then, the NullReferenceException is caught and an empty collection is
    ''' returned.
    ''' </summary>
    Private _GcSpreadGrid As GcSpreadGrid
#End Region


#Region "単価詳細設定 Image"
    ''' <summary>
    ''' Resets every validation indicator before 単価詳細設定_Validation_Info_ALL re-applies them. It
    ''' hides the image, the three labels and the revert button, paints every cell white and clears
    ''' both grids' tooltip tables, so highlights from the previous data cannot linger.
    ''' </summary>
    Private Sub 単価詳細設定_Validation_Clear()
        Try
            Image_単価詳細設定.Visibility = Visibility.Collapsed
            lbl発注者と異なる.Visibility = Visibility.Collapsed
            lbl未設定単価.Visibility = Visibility.Collapsed
            lblシステム未設定.Visibility = Visibility.Collapsed
            Button_発注者設定に戻す.Visibility = Visibility.Collapsed

            ' A new white brush is created for every cell of the 基礎 grid, then the same is done
            ' for the 損料 grid.
            For Each mrow In ExGcSpreadGrid_TankaSyusaiSettei_Kiso.Rows
                For Each mcell In mrow.Cells
                    mcell.Background = New SolidColorBrush(Colors.White)
                Next
            Next
            For Each mrow In ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.Rows
                For Each mcell In mrow.Cells
                    mcell.Background = New SolidColorBrush(Colors.White)
                Next
            Next
            ExGcSpreadGrid_TankaSyusaiSettei_Kiso.ToolTip_対応表_Clear()
            ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.ToolTip_対応表_Clear()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 単価詳細設定を更新する
    ''' </summary>
    Private Function 単価詳細設定の更新(ByVal 積算切り替え中 As Boolean) As Boolean
        ' The result is True in every case, because the catch block logs and then falls through to
        ' the final Return. Callers therefore cannot detect a failure from the return value.
        Try
            単価詳細設定_Validation_Clear()

            ' Or evaluates both sides. If no orderer master with both an ID and a HyoujyunUser is
            ' selected, the settings can only come from the active estimate, and only while the
            ' estimate is being switched.
            If _Kihon_ViewModel.Selected_発注者マスター.ID Is Nothing Or _Kihon_ViewModel.Selected_発注者マスター.HyoujyunUser Is Nothing Then

                If 積算切り替え中 Then
                    ' A True result means the collections were reloaded from the active estimate,
                    ' so the grids must be rebound before they show the new rows.
                    If _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From設計書_積算(_Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                        ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
                    End If
                End If
                _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()
            Else
                ' With a master selected, the collections are first rebuilt from it, and the grids
                ' are rebound only when that load reports success.
                If _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From発注者マスター(_Kihon_ViewModel.Selected_発注者マスター) Then
                    ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
                End If

                'コンボボックスの選択値を単価適用日に設定する
                Dim mcmb単価適用日 As row_単価適用日_ComboBox = TryCast(ComboBox_TankaTekiyoubi.SelectedItem, row_単価適用日_ComboBox)
                ' Stays "" when the apply-date combo has no selection or its item is not a
                ' row_単価適用日_ComboBox.
                Dim str単価適用日 As String = ""
                If Not mcmb単価適用日 Is Nothing Then str単価適用日 = mcmb単価適用日.str単価適用日

                '単価パターンによる単価詳細設定の更新
                Dim mflg As Boolean = False
                ' A unit-price pattern is tried only outside an estimate switch. During a switch
                ' mflg stays False, so the rule-based branch runs and its result is then replaced
                ' by the estimate's stored settings.
                If Not 積算切り替え中 Then
                    Dim m単価パターン更新日 As Date
                    Dim m歩掛年月日 As Date
#Region "単価パターンによる単価詳細設定の更新"
                    Dim m単価パターン名称 As String                             '単価パターン名称 As 求める値

                    'T060_設計書_単価詳細設定/ T050_設計書_発注条件は保持・T040_設計書_全体設定は上書き
                    Dim ViewModel_単価詳細設定 = New H2Classes.ViewModel.Kihon_ViewModel_単価詳細設定
                    ' The handlers are detached so the pattern's bulk edits do not fire per-item
                    ' collection handling. The Finally block re-attaches them even if the update
                    ' throws, which keeps exactly one subscription per collection.
                    RemoveHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.CollectionChanged, AddressOf _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                    RemoveHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料.CollectionChanged, AddressOf _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                    Try
                    ' The pattern name, update date and 歩掛 date used below are read back after
                    ' this call. mflg tells whether a pattern was applied.
                    mflg = ViewModel_単価詳細設定.単価パターンによる単価詳細設定の更新(_Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎, _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料, _Kihon_ViewModel.Selected_発注者マスター.KeyWord, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区.ID, m単価パターン名称, m単価パターン更新日, m歩掛年月日)
                    If mflg Then
                        _Kihon_ViewModel.Selected_発注者マスター.単価パターン名称_設計書保存用 = m単価パターン名称
                        _Kihon_ViewModel.Selected_発注者マスター.単価パターン更新日_設計書保存用 = m単価パターン更新日

                        ' b decides whether the 歩掛年月日 combo is re-filtered to the pattern's date.
                        ' If the user is working in the 歩掛年度 combo and the pattern's date belongs
                        ' to a different year, the user's choice is kept. For example, a pattern
                        ' row showing "X 10月版" is compared as "X" against the combo's "X", so b
                        ' stays True.
                        Dim b As Boolean = True
                        If ComboBox_歩掛年度.IsKeyboardFocusWithin Then
                            Dim mrow As Row_歩掛年月日 = TryCast(ComboBox_歩掛年度.SelectedItem, Row_歩掛年月日)                        '表示用の歩掛年度コンボ表示用
                            If Not mrow Is Nothing Then
                                Dim selectedRow As Row_歩掛年月日 = _Kihon_ViewModel_歩掛年月日.lst歩掛年月日全て.Where(Function(a) a.年月日 = m歩掛年月日).FirstOrDefault
                                If Not selectedRow Is Nothing AndAlso selectedRow.歩掛年度.Replace(" 10月版", "") <> mrow.歩掛年度 Then
                                    b = False
                                End If
                            End If
                        End If
                        If b Then ComboBox_歩掛年月日_filter_and_Select(m歩掛年月日, False)
                    Else
                        ' With no matching pattern, the stored name and date are cleared, so
                        ' values from an earlier pattern are not kept on the master.
                        _Kihon_ViewModel.Selected_発注者マスター.単価パターン名称_設計書保存用 = ""
                        _Kihon_ViewModel.Selected_発注者マスター.単価パターン更新日_設計書保存用 = Nothing
                    End If
                    Finally
                    AddHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.CollectionChanged, AddressOf _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                    AddHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料.CollectionChanged, AddressOf _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_CollectionChanged
                    End Try
#End Region
                End If

                ' When a pattern was applied, only a rebind and validation are needed. Otherwise
                ' the settings are rebuilt from the master rules using the master's 基準優先順.
                If mflg Then
                    ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()
                Else
                    'CompoBox_採用設定_SelectionChangedから
#Region "マスターによる単価詳細設定の更新"
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.ルールによる単価詳細設定の更新(True, _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎, _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料,
                    _Kihon_ViewModel.Selected_単価適用日, str単価適用日, _Kihon_ViewModel.Selected_歩掛年月日, _Kihon_ViewModel.Selected_単価地区.ID, _Kihon_ViewModel.Selected_発注者マスター.基準優先順)
                    ' A snapshot is taken, the data is validated, and a snapshot is taken again.
                    ' The second snapshot captures the validated state as the baseline.
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.clone_clt単価詳細設定()
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()               'Kihon_ViewModel_単価詳細設定　初期化
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.clone_clt単価詳細設定()                         'clone初期化
                    'クリア時は対象外
                    If 積算切り替え中 Then
                        If _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From設計書_積算(_Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                            _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_Validation_ALL()               'Kihon_ViewModel_単価詳細設定　初期化
                        End If
                    End If
                    ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
#End Region
                End If
                ' The pattern consistency check runs only while the development ribbon tab is
                ' visible.
                If RibbonTab_開発.Visibility = Visibility.Visible Then
                    '歩掛年月日の一致チェック
                    _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.単価パターンとの一致チェック(_Kihon_ViewModel, mflg)
                End If
            End If
            単価詳細設定_Validation_Info_ALL(False)
            ' After a switch, the loaded estimate becomes the snapshot baseline.
            If 積算切り替え中 Then
                _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.clone_clt単価詳細設定()
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Empty handler; clicking the image does nothing.
    ''' </summary>
    Private Sub Image_単価詳細設定_MouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub ExGcSpreadGrid_TankaSyusaiSettei_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)
        Try
            ' Both the active estimate and the view model are flagged as manually updated as soon
            ' as editing begins, whether or not a value is then changed.
            _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = True
            _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = True
            _GcSpreadGrid = CType(sender, GcSpreadGrid)                     '変数初期化
            Dim mclt単価詳細設定 As ItemPropertyChangedObservableCollection(Of row_単価詳細設定)
            ' Only the two known grid names select a collection. For any other grid the handler
            ' exits, but _GcSpreadGrid still holds that grid.
            Select Case _GcSpreadGrid.Name
                Case "ExGcSpreadGrid_TankaSyusaiSettei_Kiso"
                    mclt単価詳細設定 = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
                Case "ExGcSpreadGrid_TankaSyusaiSettei_Sonryou"
                    mclt単価詳細設定 = _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料
                Case Else
                    Exit Sub
            End Select

            ' The cell type is replaced right before editing, so each dropdown reflects the row's
            ' current kind and adoption value.
            Select Case e.CellPosition.ColumnName
                Case "TankaSyuruiNo"

#Region "選択セルの設定 TankaSyousaiSettei_Set_TankaSyuruiCombo"
                    _GcSpreadGrid.Cells(e.CellPosition.Row, "TankaSyuruiNo").CellType = TankaSyousaiSettei_Set_TankaSyuruiCombo(Get_Display())
#End Region
                Case "TankaKijyunTable"

#Region "選択セルの設定 TankaSyousaiSettei_Set_TankaNameCombo"
                    Dim str採用 As String
                    ' Order is matched 1-based against ActiveRowIndex: active row 3 matches the
                    ' row whose Order is 4. The lookup uses the active row, not
                    ' e.CellPosition.Row.
                    Dim mrow As row_単価詳細設定 = mclt単価詳細設定.Where(Function(c) c.Order = _GcSpreadGrid.ActiveRowIndex + 1).FirstOrDefault
                    If Not mrow Is Nothing Then
                        str採用 = mrow.Saiyou
                    Else
                        str採用 = ""
                    End If

                    ' An empty TankaSyuruiNo cell passes CInt(Nothing), which is 0. A non-numeric
                    ' value throws, the exception is logged, and the cell type is left as it was.
                    _GcSpreadGrid.Cells(e.CellPosition.Row, "TankaKijyunTable").CellType = TankaSyousaiSettei_Set_TankaNameCombo(CInt(_GcSpreadGrid.Cells(e.CellPosition.Row, "TankaSyuruiNo").Value), str採用, mrow)
#End Region

            End Select

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Adds two whole-sheet rules, with (-1,-1,-1,-1) covering every cell. $A1 is relative to the
    ''' row, so each row is coloured by its own column A value: 1 gives pink and 2 gives yellow.
    ''' Each call adds rules without removing earlier ones, and nothing is added while the current
    ''' collection is empty.
    ''' </summary>
    Private Function TankaSyousaiSettei_AddFormulaRule() As Boolean
        Try
            If Get_cltTankaSyousaiSettei().Count > 0 Then
                Dim RangeAll As New CellRange(-1, -1, -1, -1)
                Dim s As StyleInfo
                Dim fomula As String
                '減アイドル
                s = New StyleInfo()
                s.Background = New SolidColorBrush(Colors.LightPink)
                fomula = "$A1=1"
                _GcSpreadGrid.ConditionalFormat.AddFormulaRule(fomula, s, New CellRange() {RangeAll})
                '残アイドル
                s = New StyleInfo()
                s.Background = New SolidColorBrush(Colors.LightYellow)
                fomula = "$A1=2"    '繰越アイドル
                _GcSpreadGrid.ConditionalFormat.AddFormulaRule(fomula, s, New CellRange() {RangeAll})
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function TankaSyousaiSettei_Set_TankaSyuruiCombo(intDisplay As Integer) As ComboBoxCellType
        Try
            Dim combo = New ComboBoxCellType()
            Dim vm = New ViewModel_Tanka
            combo.MaxDropDownItems = 20
            ' The "設定しない" entry is excluded, so the kind combo cannot choose that option. At most
            ' 20 items show before scrolling.
            combo.ItemsSource = vm.get_TankaSyurui_ComboList(intDisplay).Where(Function(a) a.TankaSyuruiName <> "設定しない")
            combo.ContentPath = "TankaSyuruiName"
            combo.SelectedValuePath = "TankaSyuruiNo"
            combo.DropDownButtonVisibility = CellButtonVisibility.Always
            ' Immediate pushes the chosen value to the bound row at once instead of waiting for
            ' the edit to end.
            combo.UpdateSourceTrigger = SpreadUpdateSourceTrigger.Immediate
            Return combo
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the name combo for one row. An area filter is applied only while the area button
    ''' shows "解除", only for the listed kinds, and only when the area ID is longer than two
    ''' characters. For those cases the first two characters become the filter.
    ''' </summary>
    Private Function TankaSyousaiSettei_Set_TankaNameCombo(ByVal intTankaSyurui As Integer, 採用 As String, 現在設定_row_単価詳細設定 As row_単価詳細設定) As ComboBoxCellType
        Try
            Dim combo = New ComboBoxCellType()
            combo.MaxDropDownItems = 20
            combo.ItemsSource = Nothing
            Dim vm = New ViewModel_Tanka

            '単価地区フィルター(兵庫県の時のめんどくさい設定)
            Dim 単価地区 As String = ""
            If Button_地区で絞る.Content = "解除" Then
                Dim myTankaSyurui As Row_TankaSyurui = _Kihon_ViewModel._lstTankaSyurui.Where(Function(a) a.TankaSyuruiNo = intTankaSyurui).FirstOrDefault
                If Not myTankaSyurui Is Nothing Then
                    Select Case myTankaSyurui.TankaSyuruiName
                        Case "新年度労務単価", "県農林部単価", "県土木部単価", "基本単価", "基本単価(建築)", "市場単価", "市場単価(建築コスト情報)", "市場単価(建築)", "下水道協会損料", "機械設備単価", "市土木部単価", "県処分費単価", "県メーカー単価", "参考単価"
                            If Not _Kihon_ViewModel.Selected_単価地区 Is Nothing AndAlso _Kihon_ViewModel.Selected_単価地区.ID IsNot Nothing AndAlso _Kihon_ViewModel.Selected_単価地区.ID.Length > 2 Then
                                単価地区 = _Kihon_ViewModel.Selected_単価地区.ID.Substring(0, 2)
                                '県土建
                                If myTankaSyurui.TankaSyuruiName = "県土木部単価" Then
                                    ' This holds whenever 採用 is not "中国地整". For 県土木部単価 in that
                                    ' case, prefix "64" becomes "34", so an ID of "6412" filters
                                    ' by "34".
                                    If String.IsNullOrEmpty(採用) Or 採用 <> "中国地整" Then
                                        Select Case 単価地区
                                            Case "64"
                                                '中国地整でない場合、兵庫県の西播磨を姫路市の場合兵庫県の北播磨に変更
                                                単価地区 = "34"
                                        End Select
                                    End If
                                Else
                                    ' For the other listed kinds, "63" becomes "41" and "64"
                                    ' becomes "34". Any other prefix is used unchanged.
                                    Select Case 単価地区
                                        Case "63"
                                            '兵庫県の西播磨を姫路市の場合兵庫県の北播磨に変更
                                            単価地区 = "41"
                                        Case "64"
                                            '兵庫県の西播磨を姫路市の場合兵庫県の北播磨に変更
                                            単価地区 = "34"
                                    End Select

                                End If
                            End If
                    End Select
                End If
            Else
                単価地区 = ""
            End If
            ' The current row, which may be Nothing, and the apply date are passed along with the
            ' filter when the list is built.
            combo.ItemsSource = vm.get_TankaName_ComboList(intTankaSyurui, 単価地区, 採用, _Kihon_ViewModel.Selected_単価適用日, 現在設定_row_単価詳細設定)
            combo.ContentPath = "TankaName"
            combo.SelectedValuePath = "TankaKijyunTable"
            combo.DropDownButtonVisibility = CellButtonVisibility.Always
            combo.UpdateSourceTrigger = SpreadUpdateSourceTrigger.Immediate
            Return combo
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Chooses the collection by substring of the remembered grid's name, checking "Kiso" first and
    ''' then "Sonryou". Any other name returns a new empty collection, so counts taken on it are 0.
    ''' </summary>
    Private Function Get_cltTankaSyousaiSettei() As ObservableCollection(Of row_単価詳細設定)
        Try
            If _GcSpreadGrid.Name.IndexOf("Kiso") < 0 Then
                If _GcSpreadGrid.Name.IndexOf("Sonryou") < 0 Then
                    Return New ObservableCollection(Of row_単価詳細設定)
                End If
                Return _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料
            End If
            Return _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return New ObservableCollection(Of row_単価詳細設定)
        End Try
    End Function

End Class
