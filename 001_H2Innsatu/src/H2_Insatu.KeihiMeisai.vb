' Switches the printing window in and out of a mode for editing or viewing the 経費明細 rows in
' GcSS_00. Keihimeisai handles both directions. When strMode is "開始", it asks for confirmation,
' locks the surrounding ribbon, tabs and tree, reshapes the grid's columns and loads the rows
' through the view model. KeihiMeisai_ChangeMode then decides which columns are editable. Any
' other strMode optionally saves the grid back into the template, writes the template to the
' database, and undoes every change to the layout. The two branches mirror each other, so any
' control disabled or hidden on entry must be restored on exit.
Option Strict Off
Option Explicit On
Imports H2.Kihon
Imports H2.Kihon.H_Class
Imports H2.Kihon.Class_Kihon
Imports H2.Kihon.Constant_H2Kihon.Common
Imports SkClasses
Imports SkClasses.Win.Common
Imports SkClasses.Common
Imports SkClasses.Win
Imports SkClasses.Common.SkStringMath
Imports H2.Select
Imports SkClasses.Protection
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.Model.Global_Variable


Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    ''' <summary>
    ''' intNo indexes _lstTemplateProperty and so selects the template whose settings are read and
    ''' saved. Every path ends in the Finally block, including the early Exit Sub on Cancel, which
    ''' resets _intKeihiMeisaiJyun and the cursor.
    ''' </summary>
    Private Sub Keihimeisai(ByVal intNo As Integer, ByVal strMode As String)

        Try

            ' Commits any pending cell edit first, so that a half-typed value is part of the grid
            ' before it is read or saved.
            GcSS_00.CommitCellEdit(True)

            Dim _c_Dictionary As New Dictionary

            TabControl0.Visibility = Windows.Visibility.Visible
            TabControl1.Visibility = Windows.Visibility.Visible
            StackPanel_PreviewGaido.Visibility = Windows.Visibility.Collapsed

            Dim sm As New SkClasses.Common.SkStringMath.SkStringMath()
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData()
            Dim sno As String = sm.StrSuti("D2", intNo + 5)
            Dim tag As String = "RibbonButton01_" & sno & "_05"


            Dim 編集区分 As Boolean

            'パターンオブジェクト取得
            Dim Objパターン As Dictionary(Of String, Object) = CType(_dic帳票(_パターンID), Dictionary(Of String, Object))

            ' The ordering option is stored as a parameter inside 経費明細情報. A missing parameter
            ' comes back as an empty string and is turned into "false", because CBool("") would
            ' throw an InvalidCastException.
            Dim strPRM As String = sd.PrmGet(_lstTemplateProperty(intNo).経費明細情報, "経費明細表示順機能")
            If strPRM = "" Then
                strPRM = "false"
            End If

            ' _intKeihiMeisaiJyun is 1 only while the check box is set from the stored value. It
            ' is reset on the next line and again in Finally, in case the assignment throws.
            _intKeihiMeisaiJyun = 1
            Me.CheckBox_KeihiMeisaiJyun.IsChecked = CBool(strPRM)
            _intKeihiMeisaiJyun = 0


            If strMode = "開始" Then

                ' The session is editable when Program_Mode is 1, or when the template is
                ' user-managed and its 社内備考 does not mark 代理店 as "data". Every other template
                ' opens read-only after a second confirmation.
                If Program_Mode = 1 Or (_lstTemplateProperty(intNo).管理区分 = "ユーザー" AndAlso sd.PrmGet(_lstTemplateProperty(intNo).社内備考, "代理店") <> "data") Then
                    Dim r As MessageBoxResult = MessageBox.Show("経費明細の編集を開始します。" & vbCr & "出力順の変更、レベルの変更、文字列の置き換えができます。", "経費明細編集の開始", MessageBoxButton.OKCancel, MessageBoxImage.Information)
                    If r = Windows.MessageBoxResult.OK Then
                        Dim ColorBrush As System.Windows.Media.SolidColorBrush
                        ColorBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
                        編集区分 = True
                    Else
                        Exit Sub
                    End If
                Else

                    ' Only picks the word shown in the read-only prompt. The 代理店 flag yields "代理店"
                    ' and anything else yields "標準".
                    Dim strDaityo As String = ""
                    If sd.PrmGet(_lstTemplateProperty(intNo).社内備考, "代理店") = "data" Then
                        strDaityo = "代理店"
                    Else
                        strDaityo = "標準"
                    End If

                    Dim r As MessageBoxResult = MessageBox.Show("この帳票定義は「" & strDaityo & "」データです。" & vbCr & "閲覧はできますが編集はできません。続行しますか。", "経費明細閲覧の開始", MessageBoxButton.OKCancel, MessageBoxImage.Question)
                    If r = Windows.MessageBoxResult.OK Then
                        Dim ColorBrush As System.Windows.Media.SolidColorBrush
                        ColorBrush = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                        編集区分 = False
                    Else
                        Exit Sub
                    End If
                End If

                ' Applies the stored ordering option to the grid before the rows are loaded
                ' further down.
                _H2_Insatu_ViewModel1.CheckBox_KeihiMeisaiJyun_Click(CBool(strPRM), GcSS_00, _lstTemplateProperty(intNo))

                ' Disables the definition grid, collapses the left grid column to zero width, and
                ' locks the other ribbon tabs and groups. The end branch reverses each of these
                ' settings, with a width of 300.
                Me.GcSSTeigi.IsEnabled = False
                Me.GridFrame.ColumnDefinitions(0).Width = New System.Windows.GridLength(0)
                RibbonTab_CodeTikan.IsEnabled = False
                RibbonTab_CodeTukekae.IsEnabled = False
                RibbonTab_HelpTab.IsEnabled = False
                RibbonTab_Option.IsEnabled = False
                RibbonButtonAll.IsEnabled = False
                RibbonGroup_StuturyokuSaki.IsEnabled = False
                RibbonToggleButton_PaternHenko.IsChecked = False
                StackPanel_ChyohyoPatern.IsEnabled = False

                Me.CheckBox_KeihiMeisaiJyun.Visibility = Windows.Visibility.Visible
                Me.CheckBox_CyohyoPSentaku.Visibility = Windows.Visibility.Collapsed
                Me.StackPanel_検索.Visibility = Windows.Visibility.Collapsed

                ' The 17 ribbon positions are handled by index. Groups 0, 15 and 16 are disabled,
                ' 1 to 3 are left as they are, and group 4 is shown and enabled. For 5 to 14 the
                ' button "RibbonButton" & StrSuti(1) & "_" & StrSuti(j) & "_04" is disabled, and
                ' the inner loop runs exactly once, with l = 1. For example, j = 7 disables the
                ' button built from StrSuti(1) and StrSuti(7). The end branch must use the same
                ' mapping.
                For j As Integer = 0 To 16

                    Dim sno_t As String = sm.StrSuti("D2", j)

                    Select Case j

                        Case 0, 15, 16
                            CType(Me.Ribbon.FindName("Group01_" & sno_t), Microsoft.Windows.Controls.Ribbon.RibbonGroup).IsEnabled = False

                        Case 1, 2, 3

                        Case 4
                            CType(Me.Ribbon.FindName("Group01_" & sno_t), Microsoft.Windows.Controls.Ribbon.RibbonGroup).Visibility = System.Windows.Visibility.Visible
                            CType(Me.Ribbon.FindName("Group01_" & sno_t), Microsoft.Windows.Controls.Ribbon.RibbonGroup).IsEnabled = True

                        Case Else
                            '他のレベルはすべて閉じる
                            For l As Integer = 1 To 1

                                Dim sno_l As String = sm.StrSuti("D2", l)
                                CType(Me.Ribbon.FindName("RibbonButton" & sno_l & "_" & sno_t & "_04"), Microsoft.Windows.Controls.Ribbon.RibbonButton).IsEnabled = False
                            Next l

                    End Select
                Next

                ' Hides page and code columns by giving them zero width and shows the 編集 columns
                ' at 100 each. The end branch swaps these widths back.
                GcSS_00.Columns("コード").CanUserSort = False

                GcSS_00.Columns("ページ番号").Width = 0
                GcSS_00.Columns("表示ページ番号").Width = 0
                GcSS_00.Columns("累積ページ番号").Width = 0
                GcSS_00.Columns("コード").Width = 0
                GcSS_00.Columns("コード_編集").Width = 0
                GcSS_00.Columns("明細備考").Width = 0
                GcSS_00.Columns("名称編集").Width = 100
                GcSS_00.Columns("規格編集").Width = 100
                GcSS_00.Columns("数量編集").Width = 100
                GcSS_00.Columns("単位編集").Width = 100
                GcSS_00.Columns("区分").Width = 40
                GcSS_00.Columns("備考_").Width = 1

                ' Outside Program_Mode 1, zero-width columns cannot be resized, so a user cannot
                ' drag a hidden column back into view. Every other column stays resizable.
                If Program_Mode <> 1 Then
                    For i As Integer = 0 To GcSS_00.ColumnCount - 1
                        If GcSS_00.Columns(i).Width = 0 Then
                            GcSS_00.Columns(i).CanUserResize = False
                        Else
                            GcSS_00.Columns(i).CanUserResize = True
                        End If
                    Next
                End If

                ' Fills the grid from 経費明細情報 and the list data, then applies the selection step.
                ' The end branch repeats Set after Get to rebuild the list from the saved edits.
                _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_Set(GcSS_00, _lstTemplateProperty(intNo).経費明細情報, _lstZenhyoList, _lstTemplateProperty(intNo).定義情報, _lstU000_U040_Kijyun, _dic定数)
                _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_Select(_lstU000_U040_Kijyun, _lstZenhyoList, GcSS_00, _dic定数, _lstTemplateProperty(intNo).定義情報)

                ' Filtering on 区分 and レベル and sorting on コード and レベル are turned off during the
                ' session, which keeps the row order the grid shows. All four are re-enabled on
                ' exit.
                GcSS_00.Columns("区分").CanUserFilter = False
                GcSS_00.Columns("レベル").CanUserFilter = False
                GcSS_00.Columns("コード").CanUserSort = False
                GcSS_00.Columns("レベル").CanUserSort = False

                TabControl1.SelectedIndex = 0
                Grid_ColumnDefinition_TabContorl0.Width = New System.Windows.GridLength(0)


                ' Collapses tab items 1 to 10. On exit, only items whose Tag is not blank are
                ' shown again.
                For j As Integer = 1 To 10

                    Dim sno_j As String = sm.StrSuti("D2", j)
                    CType(TabControl1.FindName("TabItem_" & sno_j), TabItem).Visibility = Windows.Visibility.Collapsed

                Next

                GcSS_00.CanUserAutoFitRows = False
                GcSS_00.CanUserResizeRows = False
                GcSS_00.ColumnDragMode = CType(2, DragMode)


                ' Called after the grid is filled, so the lock and colour settings apply to the
                ' loaded columns.
                KeihiMeisai_ChangeMode(編集区分)

                ' Gives every loaded row header a height of 40. Rows cannot be auto-fitted or
                ' resized by the user while the session lasts.
                For j As Integer = 0 To GcSS_00.RowCount - 1
                    GcSS_00.RowHeader.Rows(j).Height = 40
                Next

            Else

                ' KeihiMeisai_ChangeMode sets コード_編集 to focusable only for an editable session,
                ' and the restore below sets it back to False. The save question is therefore
                ' asked only after an editable session, provided the column was not focusable
                ' beforehand.
                If GcSS_00.Columns("コード_編集").Focusable = True Then

                    Dim r As MessageBoxResult = MessageBox.Show("経費明細の設定内容を保存しますか。", "経費明細編集の終了", MessageBoxButton.YesNo)

                    If r = Windows.MessageBoxResult.Yes Then

                        ' 作成区分：0
                        _intSakuseiF = 0

                        Me.Cursor = Cursors.Wait

                        ' Reads the edited grid back into the template property and the pattern
                        ' object, then rebuilds the list data from that result.
                        _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_Get(strPRM, GcSS_00, _lstTemplateProperty(intNo), Objパターン, _dic定数)
                        _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_Set(GcSS_00, _lstTemplateProperty(intNo).経費明細情報, _lstZenhyoList, _lstTemplateProperty(intNo).定義情報, _lstU000_U040_Kijyun, _dic定数)

                        ' Wraps the template entry under the key "定義", serializes it to JSON and
                        ' stores it with TemplateSave_toField_fromObj. A failed save only shows a
                        ' message, and the table updates below still run.
                        Dim strJson As String = ""
                        Dim dic分類 As New Dictionary(Of String, Object)
                        dic分類.Add("定義", _dic帳票(_パターンID)(_lstTemplateProperty(intNo).テンプレートID))
                        _c_Dictionary.dicserialize(0, dic分類, strJson)
                        If Not _H2_Insatu_ViewModel1.TemplateSave_toField_fromObj(_dic帳票(_パターンID)(_lstTemplateProperty(intNo).テンプレートID)("分類1"), _パターンID, _lstTemplateProperty(intNo).テンプレートID,
                                                                        Nothing, Nothing, Nothing, Nothing, strJson) Then
                            MessageBox.Show("テンプレートデータの保存に失敗しました")
                        End If

                        Dim c_DB_Hyoujyun As New DataManager_Hyoujyun(CS_Hyoujyun)
                        Dim c_DB_User As New DataManager_User(CS_User)
                        ' AcceptChanges is called only when the matching update reports success.
                        ' After a failed update, the T182 or T282 rows keep their pending changes.
                        If c_DB_Hyoujyun.T182_Update(_dsHyoujyun) = True Then
                            _dsHyoujyun.T182.AcceptChanges()
                        End If
                        If c_DB_User.T282_Update(_dsUser) = True Then
                            _dsUser.T282.AcceptChanges()
                        End If

                    End If
                End If
                ' The restore runs whether the user answered Yes or No, or was never asked. The
                ' wait cursor set here is returned to the arrow in Finally.
                Me.Cursor = Cursors.Wait
                Me.GcSSTeigi.IsEnabled = True
                Me.GridFrame.ColumnDefinitions(0).Width = New System.Windows.GridLength(300)
                RibbonTab_CodeTikan.IsEnabled = True
                RibbonTab_CodeTukekae.IsEnabled = True
                RibbonTab_HelpTab.IsEnabled = True
                RibbonTab_Option.IsEnabled = True
                RibbonGroup_StuturyokuSaki.IsEnabled = True
                RibbonToggleButton_PaternHenko.IsChecked = True
                RibbonButtonAll.IsEnabled = True
                StackPanel_ChyohyoPatern.IsEnabled = True

                Me.CheckBox_KeihiMeisaiJyun.Visibility = Windows.Visibility.Collapsed
                Me.CheckBox_CyohyoPSentaku.Visibility = Windows.Visibility.Visible
                Me.StackPanel_検索.Visibility = Windows.Visibility.Visible

                For j As Integer = 0 To 16

                    Dim sno_t As String = sm.StrSuti("D2", j)

                    Select Case j

                        Case 0, 15, 16
                            CType(Me.Ribbon.FindName("Group01_" & sno_t), Microsoft.Windows.Controls.Ribbon.RibbonGroup).IsEnabled = True

                        Case 1, 2, 3

                        Case 4
                            CType(Me.Ribbon.FindName("Group01_" & sno_t), Microsoft.Windows.Controls.Ribbon.RibbonGroup).Visibility = System.Windows.Visibility.Collapsed

                        Case Else
                            For l As Integer = 1 To 1

                                Dim sno_l As String = sm.StrSuti("D2", l)
                                CType(Me.Ribbon.FindName("RibbonButton" & sno_l & "_" & sno_t & "_04"), Microsoft.Windows.Controls.Ribbon.RibbonButton).IsEnabled = True
                            Next l

                    End Select
                Next

                ' Returns the grid to its normal state: 出力, コード and 明細備考 become editable, and the
                ' 編集 columns stop being focusable. These columns are also set to zero width, so
                ' they disappear again.
                GcSS_00.Columns("階層順").CanUserSort = False
                GcSS_00.Columns("出力").Locked = False
                GcSS_00.Columns("レベル").Focusable = False
                GcSS_00.Columns("コード").Focusable = True
                GcSS_00.Columns("コード").Locked = False
                GcSS_00.Columns("明細備考").Focusable = True
                GcSS_00.Columns("明細備考").Locked = False
                GcSS_00.Columns("コード_編集").Focusable = False
                GcSS_00.Columns("名称編集").Focusable = False
                GcSS_00.Columns("規格編集").Focusable = False
                GcSS_00.Columns("数量編集").Focusable = False
                GcSS_00.Columns("単位編集").Focusable = False
                GcSS_00.Columns("ページ番号").Width = 40
                GcSS_00.Columns("表示ページ番号").Width = 0
                GcSS_00.Columns("累積ページ番号").Width = 40
                GcSS_00.Columns("コード").Width = 100
                GcSS_00.Columns("明細備考").Width = 100
                GcSS_00.Columns("コード_編集").Width = 0
                GcSS_00.Columns("名称編集").Width = 0
                GcSS_00.Columns("規格編集").Width = 0
                GcSS_00.Columns("数量編集").Width = 0
                GcSS_00.Columns("単位編集").Width = 0
                GcSS_00.Columns("区分").Width = 40
                GcSS_00.Columns("備考_").Width = 0

                ' Reapplies the resize rule to the widths of the normal layout. Columns that were
                ' hidden during the session may be resizable now, and the reverse.
                If Program_Mode <> 1 Then
                    For i As Integer = 0 To GcSS_00.ColumnCount - 1
                        If GcSS_00.Columns(i).Width = 0 Then
                            GcSS_00.Columns(i).CanUserResize = False
                        Else
                            GcSS_00.Columns(i).CanUserResize = True
                        End If
                    Next
                End If

                GcSS_00.CanUserDragFill = False
                GcSS_00.RowDragMode = CType(1, DragMode)

                GcSS_00.Columns("区分").CanUserFilter = True
                GcSS_00.Columns("レベル").CanUserFilter = True
                GcSS_00.Columns("コード").CanUserSort = True
                GcSS_00.Columns("レベル").CanUserSort = True

                ' ZenhyoList_Tumiage_Select_Pre is called and the tree is rebuilt with
                ' TreeView_Make_All(0) after the layout is restored, so both work on the normal
                ' column set.
                ZenhyoList_Tumiage_Select_Pre()

                GcSS_00.CanUserAutoFitRows = True
                GcSS_00.CanUserResizeRows = True

                TreeView_Make_All(0)

                For j As Integer = 1 To 10

                    Dim sno_j As String = sm.StrSuti("D2", j)
                    If Trim(CStr(CType(TabControl1.FindName("TabItem_" & sno_j), TabItem).Tag)) <> "" Then
                        CType(TabControl1.FindName("TabItem_" & sno_j), TabItem).Visibility = Windows.Visibility.Visible
                    End If

                Next

                Grid_ColumnDefinition_TabContorl0.Width = New System.Windows.GridLength(300)

                ' Drops any sort the user applied while the grid was in its normal layout, so that
                ' the grid no longer keeps it.
                If GcSS_00.SortDescriptions.Count > 0 Then
                    GcSS_00.SortDescriptions.Clear()
                End If
            End If

        Catch ex As Exception
            ' Every failure in either branch is shown to the user and written to both the event
            ' log and the file log. The layout may then be only partly switched.
            MessageBox.Show("経費詳細の処理に失敗しました。" & ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _intKeihiMeisaiJyun = 0
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Called only from the start branch of Keihimeisai, with IsSyanai carrying the editable or
    ''' read-only decision. Nine named columns are editable with a white background when IsSyanai is
    ''' True, and locked with a light-yellow background when it is False. Every other column is
    ''' always locked and light yellow. The order check box is enabled or disabled together with the
    ''' editable columns. If none of the nine columns exist, its state is left unchanged.
    ''' </summary>
    Private Sub KeihiMeisai_ChangeMode(ByVal IsSyanai As Boolean)
        Try


            For i As Integer = 0 To GcSS_00.ColumnCount - 1

                Select Case GcSS_00.Columns(i).Name
                    ' These nine names are the only columns a user can change during an editable
                    ' session. A column added to editing must be listed here.
                    Case "出力", "レベル", "コード", "コード_編集", "明細備考", "名称編集", "規格編集", "数量編集", "単位編集"

                        If IsSyanai = True Then

                            With GcSS_00
                                .Columns(i).Focusable = True
                                .Columns(i).Locked = False
                                .Columns(i).Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
                            End With

                            ' Set once for each matching column. The value is the same every time,
                            ' so repeating it has no further effect.
                            CheckBox_KeihiMeisaiJyun.IsEnabled = True

                        Else

                            With GcSS_00
                                .Columns(i).Locked = True
                                .Columns(i).Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                            End With

                            CheckBox_KeihiMeisaiJyun.IsEnabled = False

                        End If

                    ' Unlike the named case, this branch never sets Focusable. Columns other than
                    ' the nine keep their current focus setting.
                    Case Else
                        With GcSS_00
                            .Columns(i).Locked = True
                            .Columns(i).Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                        End With


                End Select
            Next

        Catch ex As Exception
            ' Errors are only logged here and no message is shown. Columns processed before the
            ' failure keep their new settings.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


End Class
