' Builds the table list shown in GcSS_00 and the hierarchy tree for the selected tab of the print
' window. MakeZenhyolist_Check decides whether a rebuild is needed and picks the template for the
' tab. MakeZenhyolist saves the grid settings, has the view model fill _lstZenhyoList and display
' it, restores the settings, then reapplies the accumulation selection. TreeView_Make_All derives
' the form kind from the tab, rebuilds the tree and colours its items from the template's
' definition info.
Imports H2.Select
Imports System.Windows

Imports System.Windows.Controls

Imports SkClasses.WPF.Forms
Imports SkClasses.WPF.Design.DpiHelper

Imports FarPoint.Excel
Imports System.Drawing

Imports SkClasses.Common
Imports H2Classes.Model
Imports SkClasses.WPF.Framework
Imports GrapeCity.Spreadsheet
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.WPF.Extensions
Imports SkClasses.WPF.Serialize
Imports SkClasses.WPF.TypeConversions
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkProcessPlus
Imports SkClasses.Common.SkReflection
Imports SkClasses.WPF.Forms.SkControl
Imports SkClasses.WPF.Reflection

Imports System.Windows.Controls.Primitives
Imports SkClasses.WPF.Design.SkComboBoxTextItem
Imports SkClasses.WPF.TypeConversions.SkWpfEvent2KeyDown

Imports GrapeCity.Spreadsheet.Data
Imports H2.Kihon
Imports SkClasses.WPF.TypeConversions.SkWpfGeometry
Imports SkClasses.Common.SkLangProcess
Imports SkClasses.WPF.TypeConversions.Converter
Imports SkClasses.WPF.Windows.GcSpreadSpecialCells

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "一覧リスト・選択中リスト"

    Private Sub MakeZenhyolist(blnMode As Boolean, ByVal recTemplateProperty As TemplateProperty)

        ' Grid settings are saved before the view model rewrites GcSS_00 and restored afterwards;
        ' _GcSS_00_Showed becomes True only after the first rebuild.
        GcSpreadGrid_ConfigDataUpdate(GcSS_00, _GcSS_00_Showed)
        ' A failed build only shows a message, and the display step below still runs.
        If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(blnMode, recTemplateProperty,
                                   _lstZenhyoList, _lstU000_U040_Kijyun, RibbonComboBox_TreeHeder.Text, _dicItiranAll, _dic定数) = False Then
            MessageBox.Show("表の一覧作成に失敗しました。")
        End If

        '選択一覧をGcSS_00に表示する
        If _H2_Insatu_ViewModel1.SentakuSyuturyoku(GcSS_00, Global_Variable.Program_Mode) = False Then
            MessageBox.Show("表の一覧作成の表示に失敗しました。")
        End If
        GcSpreadGrid_ConfigDataSet(GcSS_00, _GcSS_00_Showed)
        _GcSS_00_Showed = True

        ZenhyoList_Tumiage_Select_Pre()
    End Sub

    Private Sub MakeZenhyolist_Check(Optional blnMake As Boolean = False)

        ' An empty header on column 0 is taken to mean the list has not been built yet.
        If GcSS_00.Columns(0).Header = "" Or
           blnMake = True Then
            If TabControl1.SelectedIndex > 0 Then
                ' Tab 0 has no template; tab n uses _lstTemplateProperty(n - 1), so tab 3 uses
                ' element 2.
                MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked.Value, _lstTemplateProperty(TabControl1.SelectedIndex - 1))
            Else
                MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked.Value, Nothing)
            End If
        End If
    End Sub

    Private Sub ZenhyoList_Tumiage_Select_Pre()
        ' _intSortF is 1 only while the view model applies the selection.
        _intSortF = 1
        _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(_lstZenhyoList, GcSS_00)

        _intSortF = 0
    End Sub
#End Region
    Private Sub TreeView_Make_All(intKaiso As Integer)

        Dim intTab As Integer = 0
        Dim intTaisyoKbn As Integer = 0

        ' Indices outside 0 to 10 fall back to tab 0.
        If TabControl1.SelectedIndex = -1 Or
           TabControl1.SelectedIndex > 10 Then
            TabControl1.SelectedIndex = 0
        End If

        If TabControl1.SelectedIndex = 0 Then
            intTab = 1
        Else
            intTab = _lstTemplateProperty(TabControl1.SelectedIndex - 1).帳票種類
        End If

        ' Tab 0 counts as form kind 1; kinds 1 and 2 give target class 1, and any other kind gives
        ' 0.
        If intTab = 2 Or
           intTab = 1 Then
            intTaisyoKbn = 1
        End If


        ' The Integer converts to the Visibility enum (0 Visible, 1 Hidden, 2 Collapsed), and the
        ' tree is rebuilt only when it is 0.
        Grid_TabItem0.Visibility = intKaiso
        If intKaiso = 0 Then
            If TreeView_Make("階層", RibbonComboBox_TreeHeder.Text, intTaisyoKbn, TreeViewKaiso, GcSS_00, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, intTab) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If
            Dim sdSkStringMath As New SkStringData
            If TabControl1.SelectedIndex > 0 And TabControl1.SelectedIndex < 11 Then
                If _lstTemplateProperty(TabControl1.SelectedIndex - 1).帳票種類 = 1 Then
                    Dim dicSub As New Dictionary(Of String, Object)
                    dicSub = _dic帳票(_パターンID)(_lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID)
                    If dicSub.ContainsKey("定義情報") = True Then
                        ' Both levels are read from the definition string and drive the item
                        ' colouring.
                        Dim strChokoku As String = sdSkStringMath.PrmGet(dicSub("定義情報"), "直工積上レベル")
                        Dim strKeihi As String = sdSkStringMath.PrmGet(dicSub("定義情報"), "経費積上レベル")
                        _H2_Insatu_ViewModel1.TreeViewItem_ItemColor(_lstTreeView_Model, _lstU000_U040_Kijyun, strChokoku, strKeihi)

                    End If
                End If
            End If
        End If

    End Sub



End Class
