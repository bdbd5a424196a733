' Handles editing of the GcSpreadGrid_CsvPlus condition grid in this window: it checks 条件番号 and
' 基準項目名 as cells are edited, offers the selectable items for 基準項目名 as a dropdown, drives a
' row-header context menu for copy, cut and paste, and closes the dialog with a result mode. The
' lookups come from ViewModel_Hosyu_Jyoken, fed with the shared fields _lstJyokenClass and dic設定.
' Shared fields connect the handlers: the right-click handler records the target row in
' _intPopUpMenuGyo_FiledKomoku and attaches the menu Click handlers, so a right-click must come
' before any menu action. Copy and cut fill _strGcSpreadGrid_CsvPlus_Copy, and the paste item
' stays disabled until that field is non-blank.
Imports H2.Tankahyo
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports DORVEVIA.Common
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2Classes.Model
Imports SkClasses.Common.SkStringFormat

Partial Public Class View_Hosyu_Jyoken
    Inherits Window



    ''' <summary>
    ''' Runs in three stages. First, an edited 条件番号 is range-checked and the item list for it is
    ''' shown. Next, an edited 基準項目名 is checked for duplicates. Last, the row is colored and its
    ''' 基準項目名パス is rebuilt. Any exception is only written to the event log and the file log, and no
    ''' message is shown to the user.
    ''' </summary>
    Private Sub GcSpreadGrid_CsvPlus_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)

        Try

            Dim vm As New ViewModel_Hosyu_Jyoken
            Dim vmH2 As New H2_ViewModelClass
            Dim sk As New SkClasses.Common.SkStringMath.SkStringMath

            If e.CellPosition.ColumnName = "条件番号" Then
                ' Only numeric values are range-checked, so text in the cell passes through. For
                ' example, 12 is numeric and greater than 10, so the message is shown, the cell is
                ' reset to 1 and the later stages are skipped for this edit.
                If IsNumeric(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value) AndAlso _
                   (GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value < 1 Or
                    GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value > 10) Then
                    MessageBox.Show("条件番号は1以上10以下の値です。登録し直してください。")
                    GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value = 1
                    Exit Sub
                End If
                If IsNumeric(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, e.CellPosition.ColumnName).Value) Then

                    ' The selectable list for the new 条件番号 is shown only when the row already has
                    ' a 基準項目名.
                    If Not String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名").Value) Then
                        Dim str選択項目 As String = ""
                        vm.Make_Dic選択項目(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value, "基準項目名", _lstJyokenClass, str選択項目)
                        Me.TextBlock_編集.Text = str選択項目
                    End If
                End If
            End If



            ' These values are read after the 条件番号 stage above, and they feed both the duplicate
            ' test and the path lookup.
            Dim strTargetBase As String = GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名").Value
            Dim str判定式 As String = GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "判定式").Value
            Dim str条件番号 As String = GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value
            If e.CellPosition.ColumnName = "基準項目名" Then

                For Each item In GcSpreadGrid_CsvPlus.Rows
                    If item.Index <> e.CellPosition.Row Then
                        ' Two rows clash when 判定式 and 基準項目名, joined with "-", match and 条件番号 also
                        ' matches. For example, "X-Y" on two rows with the same 条件番号 is rejected.
                        ' A blank 基準項目名 never counts as a duplicate.
                        If GcSpreadGrid_CsvPlus.Cells(item.Index, "判定式").Value & "-" & GcSpreadGrid_CsvPlus.Cells(item.Index, "基準項目名").Value = str判定式 & "-" & strTargetBase AndAlso
                           Not String.IsNullOrWhiteSpace(strTargetBase) AndAlso
                           GcSpreadGrid_CsvPlus.Cells(item.Index, "条件番号").Value = str条件番号 Then
                            MessageBox.Show("基準項目名[" & strTargetBase & "]は2重に指定できません。")
                            ' The rejected name is cleared and the cell is shown as blank (white)
                            ' before leaving, so no path is computed for it.
                            GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, e.CellPosition.ColumnName).Value = ""
                            CType(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名"), SpreadElement).Background = New SolidColorBrush(Colors.White)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            ' The background marks whether the row has a 基準項目名: white when it is blank and Azure
            ' when it is set.
            If String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名").Value) Then
                CType(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名"), SpreadElement).Background = New SolidColorBrush(Colors.White)
            Else
                CType(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "基準項目名"), SpreadElement).Background = New SolidColorBrush(Colors.Azure)
                ' CInt throws on a non-numeric 条件番号, and the exception ends up in the Catch block
                ' below.
                Dim lvl = CInt(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value)

                Dim c As Integer = e.CellPosition.Row
                Dim str入力条件 As String = ""
                Dim str基準項目名パス As String = ""
                ' The returned value becomes the row's 基準項目名パス. The same call is also given
                ' str入力条件, which is checked afterwards.
                Dim Path As String = vm.get_条件階層(_lstJyokenClass, lvl, strTargetBase, str判定式, str入力条件, dic設定, str基準項目名パス)
                GcSpreadGrid_CsvPlus.Cells(c, "基準項目名パス").Value = Path
                ' 判定式 is replaced only when the lookup produced a non-blank condition, so an
                ' existing 判定式 survives an empty result.
                If Not String.IsNullOrWhiteSpace(str入力条件) Then
                    GcSpreadGrid_CsvPlus.Cells(c, "判定式").Value = str入力条件
                End If

            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try


    End Sub

    Private Sub GcSpreadGrid_CsvPlus_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)

        Try

            Dim vm As New ViewModel_Hosyu_Jyoken
            Dim str項目名入力可能項目 As String = ""

            ' This builds the selectable list only when the edit starts in the 基準項目名 column, using
            ' the row's 条件番号.
            If e.CellPosition.ColumnName = "基準項目名" Then
                vm.Make_Dic選択項目(GcSpreadGrid_CsvPlus.Cells(e.CellPosition.Row, "条件番号").Value, "基準項目名", _lstJyokenClass, str項目名入力可能項目)

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try
    End Sub

    ''' <summary>
    ''' On a left click in the cell area while 基準項目名 is the active column, the 基準項目名 cell of the
    ''' clicked row gets a new editable combo box. Its items are rebuilt from the row's 条件番号 on
    ''' every click.
    ''' </summary>
    Private Sub GcSpreadGrid_CsvPlus_PreviewMouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Try

            Dim hti As HitTestInfo = GcSpreadGrid_CsvPlus.HitTest(e.GetPosition(GcSpreadGrid_CsvPlus))
            Dim vmH2 As New ViewModel_Hosyu_Jyoken
            If TypeOf hti Is CellHitTestInfo Then
                Dim c As CellHitTestInfo = CType(hti, CellHitTestInfo)
                If c.Area = SpreadArea.Cells Then
                    Dim strText As String = ""
                    If GcSpreadGrid_CsvPlus.ActiveColumn IsNot Nothing AndAlso GcSpreadGrid_CsvPlus.ActiveColumn.Name = "基準項目名" Then
                        vmH2.Make_Dic選択項目(GcSpreadGrid_CsvPlus.Cells(c.RowIndex, "条件番号").Value, "基準項目名", _lstJyokenClass, strText)


                        Dim cbt As GrapeCity.Windows.SpreadGrid.ComboBoxCellType = New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
                        cbt.AutoOpenDropDown = True
                        cbt.IsEditable = True
                        ' The list is split on CRLF, so "A" & vbCrLf & "B" gives the two items A
                        ' and B. An empty list text gives one empty item.
                        cbt.ItemsSource = Split(strText, vbCrLf)
                        CType(GcSpreadGrid_CsvPlus.Cells(c.RowIndex, "基準項目名"), SpreadElement).CellType = cbt
                    End If
                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try
    End Sub

    ''' <summary>
    ''' Clearing Topmost once the window has focus lets other windows come in front of it again.
    ''' </summary>
    Private Sub View_Hosyu_Jyoken_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        Topmost = False
    End Sub

#Region "コンテキストメニュー"

    Private Sub GcSpreadGrid_CsvPlus_PreviewMouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Try
            Dim MyGc As New SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
            Dim vm As New ViewModel_Hosyu_Jyoken
            Dim intRow As Integer
            ' MyGc is taken from the sender. If the sender is not an ExGcSpreadGrid, MyGc is
            ' Nothing, the NewRowIndex checks below throw, and the failure message in Catch is
            ' shown.
            MyGc = TryCast(sender, SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid)
            intRow = vm.MouseHitRowHead(Me.GcSpreadGrid_CsvPlus, e)
            ' A negative result means the click was not on a row header, so the menu is left
            ' untouched.
            If intRow < 0 Then
                Exit Sub
            End If

            Dim mi As New MenuItem

            ' The flag makes the Click handlers attach only on the first right-click. Without it,
            ' each right-click would add another handler and one menu click would run its action
            ' several times.
            If _intGcSpreadGrid_CsvPlusMenuHeader_F = 0 Then
                For Each mi In Me.GcSpreadGrid_CsvPlus.ContextMenu_RowsHeader_RightButtonDown.Items
                    mi.IsEnabled = True
                    Select Case mi.Header
                        Case "コピー" : AddHandler mi.Click, AddressOf GcSpreadGrid_CsvPlus_copyRowMenuItem_Click
                        Case "切り取り" : AddHandler mi.Click, AddressOf GcSpreadGrid_CsvPlus_CutRowMenuItem_Click
                        Case "貼り付け" : AddHandler mi.Click, AddressOf GcSpreadGrid_CsvPlus_pasteRowMenuItem_Click
                        Case "削除" : AddHandler mi.Click, AddressOf GcSpreadGrid_CsvPlus_removeRowMenuItem_Click
                        Case "挿入" : AddHandler mi.Click, AddressOf GcSpreadGrid_CsvPlus_insertRowMenuItem_Click

                        Case "切り取ったセルの挿入"
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                Next
                _intGcSpreadGrid_CsvPlusMenuHeader_F = 1
            End If

            ' Enabled states are recomputed on every right-click. Copy, delete and insert are
            ' disabled on the grid's new row. Cut and 切り取ったセルの挿入 are hidden. Paste depends on the
            ' copy field.
            For Each mi In Me.GcSpreadGrid_CsvPlus.ContextMenu_RowsHeader_RightButtonDown.Items
                mi.IsEnabled = True
                Select Case mi.Header
                    Case "コピー"
                        If MyGc.NewRowIndex = intRow Then
                            mi.IsEnabled = False
                        Else
                            mi.IsEnabled = True
                        End If
                    Case "切り取り"
                        mi.Visibility = Visibility.Collapsed
                    Case "貼り付け"
                        If Trim(_strGcSpreadGrid_CsvPlus_Copy) = "" Then
                            mi.IsEnabled = False
                        Else
                            mi.IsEnabled = True
                        End If

                    Case "削除"
                        If MyGc.NewRowIndex = intRow Then
                            mi.IsEnabled = False
                        Else
                            mi.IsEnabled = True
                        End If
                    Case "挿入"
                        If MyGc.NewRowIndex = intRow Then
                            mi.IsEnabled = False
                        Else
                            mi.IsEnabled = True
                        End If
                    Case "切り取ったセルの挿入"
                        mi.Visibility = Visibility.Collapsed
                    Case Else
                        MessageBox.Show("予期しないメニュー項目です")
                End Select


                ' A locked grid overrides every case above and disables all items.
                If Me.GcSpreadGrid_CsvPlus.Locked Then
                    mi.IsEnabled = False
                End If

            Next
            ' The row recorded here is the one the copy, cut and paste handlers work on.
            _intPopUpMenuGyo_FiledKomoku = intRow
        Catch ex As Exception
            MessageBox.Show("GcSpreadGrid_CsvPlus行のコンテキストメニューの表示に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try


    End Sub

    Private Sub GcSpreadGrid_CsvPlus_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The number of copied rows is kept so that paste can insert the same number of rows.
        _intGcSpreadGrid_CsvPlus_CopyRowCount = GcSpreadGrid_CsvPlus.SelectedRanges.Max().RowCount
        Me.GcSpreadGrid_CsvPlus.ClipboardCopyOptions = ClipboardCopyOptions.ExcludeRowHeader Or ClipboardCopyOptions.NoColumnHeaders Or ClipboardCopyOptions.AllColumns
        Me.GcSpreadGrid_CsvPlus.EditCommands.Copy.Execute(Me.GcSpreadGrid_CsvPlus)
        ' The copy field receives the recorded row number. Even row 0 becomes the non-blank "0",
        ' which is what enables paste.
        _strGcSpreadGrid_CsvPlus_Copy = _intPopUpMenuGyo_FiledKomoku

    End Sub

    Private Sub GcSpreadGrid_CsvPlus_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Cut selects the whole recorded row, one row across all columns, and copies it with the
        ' same clipboard options as copy.
        Me.GcSpreadGrid_CsvPlus.Select(New CellRange(_intPopUpMenuGyo_FiledKomoku, 0, 1, Me.GcSpreadGrid_CsvPlus.ColumnCount), SelectionType.Normal)
        Me.GcSpreadGrid_CsvPlus.ClipboardCopyOptions = ClipboardCopyOptions.ExcludeRowHeader Or ClipboardCopyOptions.NoColumnHeaders Or ClipboardCopyOptions.AllColumns
        Me.GcSpreadGrid_CsvPlus.EditCommands.Copy.Execute(Me.GcSpreadGrid_CsvPlus)
        _strGcSpreadGrid_CsvPlus_Copy = _intPopUpMenuGyo_FiledKomoku
    End Sub
    Private Sub GcSpreadGrid_CsvPlus_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try

            ' When the active row is the grid's last row, rows are inserted at the recorded row,
            ' as many as were copied, before the paste. Otherwise the paste writes over existing
            ' rows.
            If Me.GcSpreadGrid_CsvPlus.ActiveRowIndex = Me.GcSpreadGrid_CsvPlus.RowCount - 1 Then
                Me.GcSpreadGrid_CsvPlus.Rows.InsertUnboundRow(_intPopUpMenuGyo_FiledKomoku, _intGcSpreadGrid_CsvPlus_CopyRowCount)
            End If

            ' The paste starts at column 0 of the recorded row, matching the AllColumns copy.
            Me.GcSpreadGrid_CsvPlus.ActiveCellPosition = New CellPosition(_intPopUpMenuGyo_FiledKomoku, 0)
            Me.GcSpreadGrid_CsvPlus.ClipboardPasteOptions = ClipboardPasteOptions.ExcludeRowHeader Or ClipboardPasteOptions.NoColumnHeaders Or ClipboardPasteOptions.AllColumns

            'Editコマンドを実行
            Me.GcSpreadGrid_CsvPlus.EditCommands.Paste.Execute(Me.GcSpreadGrid_CsvPlus)

        Catch ex As Exception
            MessageBox.Show("貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub GcSpreadGrid_CsvPlus_removeRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        CType(Me.GcSpreadGrid_CsvPlus(Me.GcSpreadGrid_CsvPlus.ActiveCellPosition.Row, Me.GcSpreadGrid_CsvPlus.ActiveCellPosition.Column), SpreadElement).Background = Nothing

    End Sub
    Private Sub GcSpreadGrid_CsvPlus_insertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
    End Sub
#End Region
    Private Sub RibbonButton_Syuryo_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The grid is sorted by display order before validation. If validation fails, the window stays
    ''' open with DialogResult unset.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)

        Try
            Button_ソート("Button_ソート表示順")

            Dim vm As New ViewModel_Hosyu_Jyoken
            If vm.Set_CsvPlusParameter_Check(Me.GcSpreadGrid_CsvPlus, _lstSP_CsvPlus) = False Then Exit Sub

            Me.DialogResult = True
            _str終了モード = "OK"
            Me.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Button_テスト実行_Click(sender As Object, e As RoutedEventArgs)
        Try

            Dim vm As New ViewModel_Hosyu_Jyoken
            ' After validation, the grid data is turned into text and compared with
            ' _strCsvPlus_org. The user is asked to confirm only when the two differ.
            If vm.Set_CsvPlusParameter_Check(Me.GcSpreadGrid_CsvPlus, _lstSP_CsvPlus) = False Then Exit Sub

            Dim str As String = ""
            vm.Set_CsvPlusParameter(lstSP_CsvPlus, str, _str単価表コード, _str単価表名)
            If str <> _strCsvPlus_org Then
                If MessageBox.Show("データは変更されています。テストを実行する前にデータを更新します。更新したデータは、この画面でキャンセルで終わっても元に戻せません。実行しますか", "テストモードの実行", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Exit Sub
            End If
            ' A "テスト" exit mode returns True like OK, and the caller tells the two apart by
            ' _str終了モード.
            Me.DialogResult = True
            _str終了モード = "テスト"
            Me.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Button_削除_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Everything is cleared: the list is emptied and _intRoeOld is reset to -1.
            _intRoeOld = -1
            _lstSP_CsvPlus.Clear()
            ' Detaching and then reattaching the same list makes the grid re-read it, so it now
            ' shows the emptied list.
            Me.GcSpreadGrid_CsvPlus.ItemsSource = Nothing
            Me.GcSpreadGrid_CsvPlus.ItemsSource = _lstSP_CsvPlus
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
