' Drives the row-header context menu of the GcSSNiniKomoku grid and the other mouse, key and zoom
' behaviour of this control. A right-click on a row header wires the menu's Click handlers once,
' guarded by a flag field. Each right-click then re-decides which items are enabled and stores the
' clicked row in _intPopUpMenuGyo_NiniKomoku, which the copy, cut and paste handlers read. Copy
' and cut also fill _strGcSSNiniKomoku_Copy, which enables paste on the next right-click. Mouse
' moves over GcSSImage_01 start or stop the _dtToolTip timer, OpenPopup opens Popup1, and
' Ctrl+wheel and InsatuSettei_ScaleChange drive the zoom.
Imports H2.Innsatu
Imports System.IO.Compression
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses.WPF.WPF.Controls.SpreadGridExtensions
Namespace Global.H2.Innsatu
Partial Public Class H2_InsatuSttei_UC
    Inherits UserControl
    Implements IDisposable


#Region "Mouse Operation PreviewMouseRightButtonDown 印刷設定関連"

#End Region

#Region "ContextMenu"
    ''' <summary>
    ''' Rebuilds the enabled state of the row-header menu for the row under the pointer.
    ''' MouseHitRowHead returns a negative index when the click is not on a row header, and then the
    ''' menu is left as it was.
    ''' </summary>
    Private Sub GcSSNiniKomoku_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        Try
            Dim sheet1 As GcSpreadGrid
            Dim intRowIndex As Integer

            ' Only the TryCast result is used. sheet1 supplies NewRowIndex and cell values, while
            ' hit-testing and menu items go through GcSSNiniKomoku directly.
            sheet1 = New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            sheet1 = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            intRowIndex = H2_Insatu_ViewModel1.MouseHitRowHead(GcSSNiniKomoku, e)
            If intRowIndex < 0 Then Return

            Dim aMenuItem As New MenuItem

            ' The flag keeps AddHandler to the first right-click. Without it each right-click
            ' would attach another handler, and one menu click would run its action several times.
            If _intGcSSNiniKomokuMenuHeader_F = 0 Then
                For Each aMenuItem In GcSSNiniKomoku.ContextMenu_RowsHeader_RightButtonDown.Items
                    aMenuItem.IsEnabled = True
                    Select Case aMenuItem.Header
                        Case "コピー"
                            AddHandler aMenuItem.Click, AddressOf GcSSNiniKomoku_copyRowMenuItem_Click
                        Case "切り取り"
                            AddHandler aMenuItem.Click, AddressOf GcSSNiniKomoku_CutRowMenuItem_Click
                        Case "貼り付け"
                            AddHandler aMenuItem.Click, AddressOf GcSSNiniKomoku_pasteRowMenuItem_Click
                        Case "削除"
                            AddHandler aMenuItem.Click, AddressOf GcSSNiniKomoku_removeRowMenuItem_Click
                        Case "挿入"
                            AddHandler aMenuItem.Click, AddressOf GcSSNiniKomoku_insertRowMenuItem_Click
                        ' The cut-cells insert item gets no Click handler; it is collapsed in the
                        ' loop below.
                        Case "切り取ったセルの挿入"
                            '処理パラメータ非表示 20250207
                        Case Else
                            ' Any header not listed raises this message once per such item, both
                            ' here and in the loop below.
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                Next
                _intGcSSNiniKomokuMenuHeader_F = 1
            End If

            'コンテキストメニュー選択可・不可  選択リセット
            For Each aMenuItem In GcSSNiniKomoku.ContextMenu_RowsHeader_RightButtonDown.Items
                ' Every item is reset to enabled before its own rule is applied, so a state
                ' decided for a previously clicked row does not carry over.
                aMenuItem.IsEnabled = True
                Select Case aMenuItem.Header
                    Case "コピー"
                        '最終行は選択不可
                        If sheet1.NewRowIndex = intRowIndex Then
                            aMenuItem.IsEnabled = False
                        Else
                            aMenuItem.IsEnabled = True
                        End If
                    ' The cut item is collapsed on every right-click, and nothing in this loop
                    ' makes it visible again.
                    Case "切り取り"
                        '項目に依らず選択不可
                        '2024.04.23 20240423追加 start --> 20250129非表示復活 start
                        aMenuItem.Visibility = Visibility.Collapsed
                        '2024.04.23 20240423追加 end -->   20250129非表示復活 end
                    Case "貼り付け"
                        ' The marker stays blank until copy or cut has run, so paste stays
                        ' disabled until something has been copied.
                        If Trim(_strGcSSNiniKomoku_Copy) = "" Then
                            'コピー選択がなければ不可
                            aMenuItem.IsEnabled = False
                        Else
                            aMenuItem.IsEnabled = True
                        End If
                    Case "削除"
                        '定数か最終行なら不可
                        If sheet1(intRowIndex, "項目名").Value = "定数" Or sheet1.NewRowIndex = intRowIndex Then

                            aMenuItem.IsEnabled = False
                        Else
                            aMenuItem.IsEnabled = True
                        End If
                    Case "挿入"
                        '最終行なら不可
                        If sheet1.NewRowIndex = intRowIndex Then
                            aMenuItem.IsEnabled = False
                        Else
                            aMenuItem.IsEnabled = True
                        End If
                    Case "切り取ったセルの挿入"
                        '2024.04.23 20240423追加 start
                        '処理パラメータ非表示 20250207
                        aMenuItem.Visibility = Visibility.Collapsed
                        '2024.04.23 20240423追加 start
                    Case Else
                        MessageBox.Show("予期しないメニュー項目です")
                End Select

                'シートがロックされていれば編集選択不可
                If GcSSNiniKomoku.Locked = True Then
                    ' A locked sheet overrides every rule above and disables all items.
                    aMenuItem.IsEnabled = False
                End If

            Next

            ' Click handlers receive no row information, so the clicked row is kept here for copy,
            ' cut and paste to use.
            _intPopUpMenuGyo_NiniKomoku = intRowIndex
            ' The "座標" value of the clicked row is stored in _RemovedPosition as well.
            _RemovedPosition = GcSSNiniKomoku(_intPopUpMenuGyo_NiniKomoku, "座標").Value

        Catch ex As Exception
            ' The error is shown to the user and written to both the event log and the file log.
            MessageBox.Show("GcSSNiniKomoku行のコンテキストメニューの表示に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    '追加行に行をコピー
    Private Sub GcSSNiniKomoku_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' The row count is kept so that paste can insert the same number of blank rows. For
        ' example, a three-row selection makes paste insert three rows.
        _intgcSSNiniKomoku_CopyRowCount = GcSSNiniKomoku.SelectedRanges.Max.RowCount
        GcSSNiniKomoku.ClipboardCopyOptions = GrapeCity.Windows.SpreadGrid.ClipboardCopyOptions.All
        GcSSNiniKomoku.EditCommands.Copy.Execute(GcSSNiniKomoku)
        ' The row index is stored through an implicit conversion, for example 4 becomes "4". The
        ' non-blank marker enables paste on the next right-click.
        _strGcSSNiniKomoku_Copy = _intPopUpMenuGyo_NiniKomoku
    End Sub

    Private Sub GcSSNiniKomoku_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Adds the whole clicked row (one row, all columns) to the current selection and copies
        ' it. The paste row count is left at the value set by the last copy.
        GcSSNiniKomoku.Select(New CellRange(_intPopUpMenuGyo_NiniKomoku, 0, 1, GcSSNiniKomoku.ColumnCount), SelectionType.Add)
        GcSSNiniKomoku.ClipboardCopyOptions = GrapeCity.Windows.SpreadGrid.ClipboardCopyOptions.All
        GcSSNiniKomoku.EditCommands.Copy.Execute(GcSSNiniKomoku)
        _strGcSSNiniKomoku_Copy = _intPopUpMenuGyo_NiniKomoku
    End Sub

    '追加行に行を挿入ペースト
    Private Sub GcSSNiniKomoku_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Pasted rows are inserted at the right-clicked row, so that row and the rows below it
            ' move down.
            Dim iInsertRowIndex As Integer = _intPopUpMenuGyo_NiniKomoku
            Dim iFocusColumIndex As Integer = 0

            ' Blank rows are inserted first so the paste fills new rows instead of overwriting.
            ' For example, a right-click on row 5 with a count of 2 makes rows 5 and 6 new, and
            ' the old row 5 becomes row 7.
            GcSSNiniKomoku.Rows.InsertUnboundRow(iInsertRowIndex, _intgcSSNiniKomoku_CopyRowCount)
            ' Column 0 of the first inserted row is the anchor from which the paste is placed.
            GcSSNiniKomoku.ActiveCellPosition = New CellPosition(iInsertRowIndex, iFocusColumIndex)
            GcSSNiniKomoku.ClipboardPasteOptions = GrapeCity.Windows.SpreadGrid.ClipboardPasteOptions.All
            GcSSNiniKomoku.EditCommands.Paste.Execute(GcSSNiniKomoku)
        Catch ex As Exception
            MessageBox.Show("貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    '行を削除
    Private Sub GcSSNiniKomoku_removeRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    '行を挿入
    Private Sub GcSSNiniKomoku_insertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
    End Sub

#End Region

#Region "20240426追加 GcSSImage_01_EditElementShowing"
    'エンターキーでセル内改行
    Private Sub GcSSImage_01_EditElementShowing(sender As Object, e As EditElementShowingEventArgs)
        ' Only text editors are changed: Enter inserts a line break inside the cell instead of
        ' committing the edit.
        If TypeOf e.EditElement Is GrapeCity.Windows.SpreadGrid.Editors.TextEditElement Then
            e.EditElement.InputBindings.Add(New InputBinding(EditingCommands.EnterLineBreak, New KeyGesture(Key.Return)))
            AddHandler e.EditElement.PreviewKeyDown, AddressOf EditElement_PreviewKeyDown
        End If
    End Sub
    Private Sub EditElement_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        ' Alt+Enter arrives as Key.System with SystemKey Return. Marking it handled swallows it,
        ' so only plain Enter breaks lines in the cell.
        If e.Key = Key.System AndAlso e.SystemKey = Key.Return AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Alt Then
            e.Handled = True
        End If
    End Sub
#End Region

#Region "20240429追加 Popup QuestionIcon"

    ''' <summary>
    ''' Acts only in "表紙形式" mode, and only while neither of the two template-editing flags is set.
    ''' </summary>
    Private Sub GcSSImage_01_MouseMove(sender As Object, e As MouseEventArgs)
        '2024.04.29追加

        If _strMode = "表紙形式" AndAlso _IsTemplateEditingNiniKoumoku = False AndAlso _IsTemplateEditingFiledKomoku = False Then
            Dim aGcSSImage_01 As GcSpreadGrid = CType(sender, GcSpreadGrid)
            Dim l_viewmodel1 = New H2_Insatu_ViewModel()
            ' A fresh view model is created on each move just to map the hit-test result to a
            ' cell.
            Dim aHitTest = l_viewmodel1.MouseHitCells(aGcSSImage_01, aGcSSImage_01.HitTest(e.GetPosition(aGcSSImage_01)))
            ' With no cell under the pointer, both the popup and the timer keep their current
            ' state.
            If aHitTest Is Nothing Then
                '何もしない
            Else

                ' While a cell is being edited the popup is closed and no timer logic runs.
                If GcSSImage_01.EditElement IsNot Nothing Then
                    Popup1.IsOpen = False
                    Return
                End If

                Dim NiniKomokuRowIndex As Integer '2025.02.10書き換え

                Dim aRowIndex As Integer
                Dim aColumnIndex As Integer

                aRowIndex = aHitTest.RowIndex
                aColumnIndex = aHitTest.ColumnIndex

                Dim SectionNm As String = ""
                '--------------------------------------------'

                _dtToolTip.Interval = New System.TimeSpan(0, 0, 1)

                ' get_CellPosition fills NiniKomokuRowIndex by reference. When it returns False,
                ' SectionNm stays blank, and Case Else below closes the popup.
                If CBool(get_CellPosition(GcSSNiniKomoku, aColumnIndex, aRowIndex, NiniKomokuRowIndex) = True) Then
                    '--------------------------------------------'
                    SectionNm = CStr(GcSSNiniKomoku(NiniKomokuRowIndex, "セクション").Value)
                End If

                ' Over the three listed sections, the one-second timer set above is started only
                ' while the popup is closed. Any other section stops the timer and closes the
                ' popup.
                Select Case SectionNm
                    Case "環境設定", "基本情報", "追加項目"
                        If Popup1.IsOpen = False Then
                            _dtToolTip.Start()
                        Else
                            _dtToolTip.Stop()
                        End If
                    Case Else
                        _dtToolTip.Stop()
                        Popup1.IsOpen = False
                End Select

            End If

        End If

    End Sub

    '20240703 追加
    Private Sub OpenPopup(sender As Object, e As EventArgs)
        'メッセージ出力
        If Popup1.IsOpen = False Then Popup1.IsOpen = True
        ' Stopping the timer here means the popup is opened once, not again on every interval.
        _dtToolTip.Stop()
    End Sub
#End Region

    ''' <summary>
    ''' The slider is always updated, but the stored scale and the cover resize happen only once the
    ''' control is at least 30 wide.
    ''' </summary>
    Public Sub InsatuSettei_ScaleChange(aScale As Double)
        ScaleSlider.Value = aScale
        If Me.ActualWidth < 30.00 Then Exit Sub
        If Me.ActualWidth < 30 Then Exit Sub
        _ImageScale = aScale

        H2_InsatuSttei_HyoshiSize()
    End Sub

    ''' <summary>
    ''' Pending cell edits are committed first, so that the cover-size recalculation in "表紙形式" mode
    ''' works on the committed values.
    ''' </summary>
    Public Sub Image01_CommitEditing()
        GcSSImage_01.CommitCellEdit(True)
        If _strMode = "表紙形式" Then H2_InsatuSttei_HyoshiSize()

    End Sub

#Region "Preview Excel PreviewShow"

    ''' <summary>
    ''' Shows the Excel view as a modal, topmost dialog. Returns True whenever it opens and closes
    ''' without an exception, whatever the dialog result, and returns False after logging with id 2.
    ''' </summary>
    Private Function Disp_Preview_Excel(strMode As String,
                                         strFilePaths As String,
                strFileName As String, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Try

            Dim aview_xls As New Innsatu_View_Excel
            aview_xls.lstTemplateProperty = lstTemplateProperty
            aview_xls.Topmost = True
            aview_xls.strMode = strMode
            aview_xls.strFiles = strFilePaths
            aview_xls.strFileName = strFileName
            'ウインドウの表示
            If aview_xls.ShowDialog = True Then
                Select Case strMode
                    Case "Edit"

                    Case "Preview"

                    Case "Printer"


                    Case "Excel"

                    Case "PDF"


                End Select

            End If
            ' The window is disposed after ShowDialog returns, on both OK and cancel.
            aview_xls.Dispose()
            aview_xls = Nothing
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
            Return False
        End Try

    End Function

#End Region

#Region " TemplateRangeAdjust() 印刷範囲"
    '印刷範囲
    Private Sub TemplateRangeAdjust()
        ' Resizes GcSSImage_01 to the range in 出力範囲1. The two ends of the range are split into
        ' column and row numbers. For example, ends at column 2, row 3 and column 5, row 10 give 8
        ' rows and 4 columns.
        Try
            Dim excelRange As String

            Dim intColFrom As Integer
            Dim intRowFrom As Integer

            Dim intColTo As Integer
            Dim intRowTo As Integer

            excelRange = _recTemplateProperty.出力範囲1

            ' A blank range leaves the grid size unchanged. A range without ":" makes the index
            ' (1) throw, and the error is logged below.
            If excelRange.Trim = "" Then Exit Sub
            Dim aVM As H2_Insatu_ViewModel

            aVM = New H2_Insatu_ViewModel
            aVM.ExcelColRowBunkatu(Split(excelRange, ":")(0), intColFrom, intRowFrom)
            aVM.ExcelColRowBunkatu(Split(excelRange, ":")(1), intColTo, intRowTo)

            GcSSImage_01.RowCount = intRowTo - intRowFrom + 1
            GcSSImage_01.ColumnCount = intColTo - intColFrom + 1

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


#End Region

#Region "Mouse Operation"
    'CTRL+ホイール スライダー変更
    Private Sub GcSSImage_MouseWheel(sender As Object, e As MouseWheelEventArgs)
        If (Keyboard.Modifiers And ModifierKeys.Control) > 0 Then
            ' Works in whole percent. For example, a slider value of 1.0 becomes 100, one wheel
            ' notch (Delta 120) adds 5, and the slider becomes 1.05.
            Dim iDelta = CInt(ScaleSlider.Value * 100)   '現在の表示倍率
            iDelta += e.Delta / 120 * 5  '変更量

            '最大・最小（5%単位）
            If iDelta > ScaleSlider.Maximum * 100 Then
                ' Values past either end are clamped to the slider's own Maximum or Minimum.
                ScaleSlider.Value = ScaleSlider.Maximum
            ElseIf iDelta < ScaleSlider.Minimum * 100 Then
                ScaleSlider.Value = ScaleSlider.Minimum
            Else
                ScaleSlider.Value = iDelta / 100
            End If
            ' Marking the event handled keeps the grid from also scrolling on Ctrl+wheel.
            e.Handled = True
        End If
    End Sub

#End Region

#Region "行ヘッダー OpenFile"
    ''' <summary>
    ''' Opens the pattern selection dialog only when the active cell sits right of a "コード付替パターンID"
    ''' label. Clicks that come from the two parameter buttons are ignored.
    ''' </summary>
    Private Sub GcSSFiledKomokuH_Click(sender As Object, e As RoutedEventArgs)

        If TypeOf e.OriginalSource Is Button Then
            If CType(e.OriginalSource, Button).Name = "parameterButton" Then Exit Sub
            If CType(e.OriginalSource, Button).Name = "parameterButton1" Then Exit Sub
        End If

        ' Column 0 has no left neighbour to check, so the handler stops there.
        If GcSSFiledKomokuH.ActiveColumnIndex <= 0 Then Exit Sub
        If GcSSFiledKomokuH(GcSSFiledKomokuH.ActiveRowIndex, GcSSFiledKomokuH.ActiveColumnIndex - 1).Value <> "コード付替パターンID" Then Exit Sub
        Dim aGcSSFiledKomokuH As GcSpreadGrid = CType(sender, GcSpreadGrid)
        Dim strCodeTukekae As String = ""
        strCodeTukekae = CStr(aGcSSFiledKomokuH.ActiveCell.Value)
        ' The dialog is seeded with the current cell value and the _dicコード付替 dictionary.
        Dim aViewSyutoku = New Innsatu_View_SelectCombobox(strCodeTukekae, _dicコード付替)
        aViewSyutoku.ShowDialog()
        If aViewSyutoku.DialogResult = True Then
            aGcSSFiledKomokuH.ActiveCell.Value = aViewSyutoku._strID
            Dim l_viewmodel1 = New H2_Insatu_ViewModelSettei()

            ' After a new ID is chosen, the cell to its right is recalculated from its old value,
            ' the new ID and the dictionary.
            aGcSSFiledKomokuH(aGcSSFiledKomokuH.ActiveRowIndex, aGcSSFiledKomokuH.ActiveColumnIndex + 1).Value = l_viewmodel1.gcSSSetei_CodeTukekae(aGcSSFiledKomokuH(aGcSSFiledKomokuH.ActiveRowIndex, aGcSSFiledKomokuH.ActiveColumnIndex + 1).Value, CStr(aGcSSFiledKomokuH.ActiveCell.Value), _dicコード付替)
        End If
        aViewSyutoku.Dispose()
        aViewSyutoku = Nothing
    End Sub


#End Region


#Region " SelectionChanged 経費項目名等のクリックに説明"
    Private Sub GcSSFiledKomoku_SelectionChanged(sender As Object, e As EventArgs)
        Dim Sheet1 As GcSpreadGrid = TryCast(sender, GcSpreadGrid)

        ' Each of the three named columns shows its own help text. Any other column hides the
        ' panel and clears the text.
        If Sheet1.ActiveColumn.Name = "経費項目名" Then
            Grid_説明.Visibility = Visibility.Visible
            TextBox_項目説明.Text = "経費項目名：数値型の経費変数、経費変数を使った四則演算の計算式や、経費の名称の設定ができます。" & vbCrLf &
                "型が数値型の場合、四則演算の計算式を設定できます。 例　共通仮設費積上 + 現場管理費積上" & vbCrLf &
                        "型が空白の場合に、' (シングルクォーテーション)で文字を囲み入力することで、" & vbCrLf &
                        "経費項目名に設定した文字を出力できます。　例　'直接工事費'" & vbCrLf &
                        "※項目名＝[経費項目]　 項目計算式 = 空白　型＝文字型、数値型、空白の設定が必要です。"

        ElseIf Sheet1.ActiveColumn.Name = "エクセル計算式" Then
            Grid_説明.Visibility = Visibility.Visible
            TextBox_項目説明.Text = "計算式項目：計算式や文字色、背景色、表示形式を指定できます。　例　計算式=R[-1]C[-1]+R[-1]C[区切]文字色=RGB(255,0,0)[区切]背景色=RGB(128,128,128)[区切]表示形式=#,##0;""▲""#,##0" & vbCrLf &
                        "※計算式は、項目の型属性が文字列　数値文字列　等は指定できません。計算式は　相対座標(例:R[-1]C[-1])を使用します。絶対座標(例:A1)は使用できません。"
        ElseIf Sheet1.ActiveColumn.Name = "座標" Then
            Grid_説明.Visibility = Visibility.Visible
            TextBox_項目説明.Text = "連結指定：出力条件項目にレベル指定があるとき(レベル1　等)自動的に右側罫線まで連結します。" & vbCrLf & "　　　　　※レベル指定によらず連結したいときは　12:4,15,5 (列1:行1,列2:行2)のように対角の座標を指定します。レベル指定による連結より、座標指定による連結が優先されます。"
        Else
            Grid_説明.Visibility = Visibility.Collapsed
            TextBox_項目説明.Text = ""
        End If

    End Sub
#End Region

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeated calls harmless; there are no resources to release.
        If Me.disposedValue = False Then
            If disposing Then

            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime that no finalizer run is needed after an explicit Dispose.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Private Sub GcSSImage_01_CellLeave_1(sender As Object, e As SpreadCellLeaveEventArgs)

    End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub viewPSB_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Try
            ' Returns at once if another handler has already cancelled the close, if the sender is
            ' not a ParameterStringBuilder, or if the string is blank.
            If e.Cancel Then Return

            Dim aViewPSB As SkClasses.WPF.Windows.Window.ParameterStringBuilder = TryCast(sender, SkClasses.WPF.Windows.Window.ParameterStringBuilder)
            If aViewPSB Is Nothing Then Return


            Dim strParameterString As String = aViewPSB.ParameterString

            If String.IsNullOrWhiteSpace(strParameterString) Then Return
            ' The double negative returns when the string equals 初期値, so an unchanged string
            ' closes without a prompt.
            If Not strParameterString <> aViewPSB.初期値 Then Return

            ' Half-width and full-width spaces are both removed before the check, so "[経費帳票指定]
            ' [帳票パターンID]" still matches. Cancel sets e.Cancel and keeps the window open.
            If strParameterString.Replace(" ", "").Replace("　", "").Contains("[経費帳票指定][帳票パターンID]") Then
                Dim iRes As MessageBoxResult = MessageBox.Show(aViewPSB, "『経費帳票指定』が設定されていない設定があります。" & vbCrLf & "　OKでそのまま確定します。" & vbCrLf & "　Cancelで設定画面に戻ります。", "確認", MessageBoxButton.OKCancel)

                If iRes = MessageBoxResult.Cancel Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            ' Errors here are only written to the file log, and only when that log exists.
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
        End Try

    End Sub
End Class
End Namespace
