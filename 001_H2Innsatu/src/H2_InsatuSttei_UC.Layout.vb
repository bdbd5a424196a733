' Event handlers for a print-layout user control with three GrapeCity spread grids: two item lists
' (GcSSFiledKomoku and GcSSNiniKomoku) and an image grid, GcSSImage_01, that shows the template.
' Rows dragged from a list are pasted as values into the image grid, at the cell that the
' drag-over handler keeps active under the pointer. Size and zoom changes all go through
' H2_Insatu_ViewModel1.SSHeight, and the first size change with a real height reads the template
' once. The row context menu for GcSSFiledKomoku shares the clicked row, the copied row count and
' a copy marker with its copy, cut, paste and delete handlers.
Option Explicit On

Imports System.Drawing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_InsatuSttei_UC
    Inherits System.Windows.Controls.UserControl

#Region "コントロールの配置"



    Private Sub GcSSImage_01_Drop(sender As Object, e As System.Windows.DragEventArgs)
        ' The dragged range sets how many rows and columns SetClipSpecial pastes; the
        ' "SpreadGridXml" data supplies the cell content.
        Dim dragData As CellRange = CType(e.Data.GetData("Range"), CellRange)
        Dim tmpRanges As System.Collections.ObjectModel.ReadOnlyCollection(Of CellRange) =
                            GcSSImage_01.SelectedRanges
        Dim selectedRange As CellRange
        ' Copies the first selected range of the image grid, so at least one selection must exist;
        ' this code sits outside the Try and is not caught.
        selectedRange = New CellRange(tmpRanges(0).Row, tmpRanges(0).Column,
                                tmpRanges(0).RowCount, tmpRanges(0).ColumnCount)
        ' _DragFrom names the source grid. If set_CellPosition returns False for that grid, the
        ' drop is abandoned before anything is pasted, and _DragFrom keeps its value.
        Select Case _DragFrom
            Case "GcSSFiledKomoku"
                If (set_CellPosition(GcSSFiledKomoku, selectedRange, GcSSFiledKomoku.ActiveRowIndex)) = False Then
                    Exit Sub
                End If
            Case "GcSSNiniKomoku"
                If (set_CellPosition(GcSSNiniKomoku, selectedRange, GcSSNiniKomoku.ActiveRowIndex)) = False Then
                    Exit Sub
                End If
        End Select

        Try
            ' Pastes values only, with the active cell as the top-left corner;
            ' GcSSImage_01_DragOver has already moved the active cell under the pointer. _DragFrom
            ' is cleared only after a paste that succeeds.
            GcSSImage_01.SetClipSpecial(GcSSImage_01.ActiveRowIndex, GcSSImage_01.ActiveColumnIndex,
                                           dragData.RowCount, dragData.ColumnCount, e.Data.GetData("SpreadGridXml"),
                                           ClipboardPasteOptions.Values, ClipboardOptions.None, False)
            _DragFrom = ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try



    End Sub
    Private Sub GcSSImage_01_DragOver(sender As Object, e As System.Windows.DragEventArgs)
        'ドロップされる要素上にマウスカーソルがあるときに実行されるイベント
        'ドロップされる要素を表す型は IDropTarget インターフェイスを継承する必要がある
        Dim HitTestInfo = GcSSImage_01.HitTest(e.GetPosition(GcSSImage_01))
        ' Hits on headers or empty space leave the active cell where it was, so the drop lands on
        ' the last cell the pointer crossed.
        If TypeOf HitTestInfo Is CellHitTestInfo Then
            GcSSImage_01.ActiveCellPosition =
             New CellPosition((TryCast(HitTestInfo, CellHitTestInfo)).RowIndex, (TryCast(HitTestInfo, CellHitTestInfo)).ColumnIndex)
        End If

    End Sub
    ''' <summary>
    ''' Runs on the UI thread during long work. The layout calls and DoEvents let the bar repaint
    ''' before control returns. Setting Value fires ProgressBar1_ValueChanged, which writes "N%";
    ''' the ValueText assignment comes after that, so ValueText is the text that stays.
    ''' </summary>
    Private Sub Progress_Change(valuePercent As Integer, ValueText As String)
        ProgressBar1.Value = CDbl(valuePercent)
        ProgressBar1.UpdateLayout()
        TextBlock_ProgressText.Text = ValueText
        TextBlock_ProgressText.UpdateLayout()
        DoEvents()
    End Sub

    Private Sub ProgressBar1_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles ProgressBar1.ValueChanged
        ' Guards the case where the text block has not been assigned yet when the value changes.
        If Me.TextBlock_ProgressText IsNot Nothing Then
            Me.TextBlock_ProgressText.Text = CInt(Me.ProgressBar1.Value) & "%"
            DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Pushes a nested dispatcher frame and queues a Background-priority callback that ends it. All
    ''' pending work of higher priority, such as rendering and input, runs first, and then the call
    ''' returns.
    ''' </summary>
    Private Sub DoEvents()
        Dim f As New Windows.Threading.DispatcherFrame
        Windows.Threading.Dispatcher.CurrentDispatcher.BeginInvoke(
            Windows.Threading.DispatcherPriority.Background,
            New Windows.Threading.DispatcherOperationCallback(Function(obj)
                                                                  CType(obj, Windows.Threading.DispatcherFrame).Continue = False
                                                                  Return Nothing
                                                              End Function), f)
        Windows.Threading.Dispatcher.PushFrame(f)
    End Sub

    Private Sub GcSSFiledKomoku_InitializingNewItem(ByVal sender As Object, ByVal e As GrapeCity.Windows.SpreadGrid.InitializingNewItemEventArgs)
        'テンプレートの設定値を入力する

        Dim gcss As GcSpreadGrid = CType(sender, GcSpreadGrid)
        ' Each new row in either item list starts with its 出力指定 column set to True.
        gcss(gcss.NewRowIndex, "出力指定").Value = True

    End Sub

    Private Sub GcSSNiniKomoku_InitializingNewItem(ByVal sender As Object, ByVal e As GrapeCity.Windows.SpreadGrid.InitializingNewItemEventArgs)
        'テンプレートの設定値を入力する

        Dim gcss As GcSpreadGrid = CType(sender, GcSpreadGrid)
        gcss(gcss.NewRowIndex, "出力指定").Value = True

    End Sub

    Private Sub GcSS_CellEditEnding(ByVal sender As Object, ByVal e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndingEventArgs)
        Dim gcss As GcSpreadGrid = CType(sender, GcSpreadGrid)
        ' gcol holds the active row and grow the active column; the indexer takes them in row,
        ' column order.
        Dim gcol As Integer = gcss.ActiveRowIndex
        Dim grow As Integer = gcss.ActiveColumnIndex
        If TypeOf (gcss(gcol, grow).InheritedCellType) Is ComboBoxCellType Then
            Dim combo As GrapeCity.Windows.SpreadGrid.Editors.GcComboBox = TryCast(gcss.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If combo IsNot Nothing Then
                ' Detaches GcSpread_SelectionChanged from the combo editor when editing of a
                ' combo-box cell ends, so that editor no longer raises it.
                RemoveHandler combo.SelectionChanged, AddressOf GcSpread_SelectionChanged
            End If

        End If


    End Sub
    Private Sub Button_ScaleSlider_Plus_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider.Value += 0.1
        ' Rounds the value to one decimal to drop floating-point drift. Example: 1.2 + 0.1 gives
        ' 1.3000000000000003, times 10 gives 13.000000000000002, CInt gives 13, and the result is
        ' 1.3.
        ScaleSlider.Value = CInt(ScaleSlider.Value * 10) / 10
    End Sub
    Private Sub Button_ScaleSlider_Minus_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider.Value -= 0.1
        ScaleSlider.Value = CInt(ScaleSlider.Value * 10) / 10
    End Sub
    Private Sub ScaleSlider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        H2_Insatu_ViewModel1.SSHeight(GcSSImage_01, GridImage_01, ScaleSlider)

    End Sub

    Private Sub TextBox_Slider_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub

    Private Sub GridImage_01_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        H2_Insatu_ViewModel1.SSHeight(GcSSImage_01, GridImage_01, ScaleSlider)

    End Sub

    Private Sub GcSpread_SizeChanged(sender As Object, e As EventArgs)
        ' AndAlso binds tighter than OrElse. The handler runs when Grid1 is Nothing, or when Grid1
        ' is not collapsed and has a nonzero height.
        If Me.Grid1 Is Nothing OrElse Me.Grid1.Visibility <> Windows.Visibility.Collapsed AndAlso Me.Grid1.ActualHeight <> 0 Then
            GcSpread_SizeChanged()
        End If


    End Sub
    Private Sub GcSpread_SizeChanged()

        If Me.Grid1 IsNot Nothing Then
            If Me.Grid1.ActualHeight = 0 Then
                Exit Sub
            End If
            ' All four sizes must exceed 3 before subtracting the 3-unit margin, so no list grid
            ' is given a zero or negative size.
            If Grid_GcSSFiledKomoku.ActualHeight > 3 And Grid_GcSSNiniKomoku.ActualHeight > 3 _
                And Grid_GcSSFiledKomoku.ActualWidth > 3 And Grid_GcSSNiniKomoku.ActualWidth > 3 Then
                GcSSFiledKomoku.Height = Grid_GcSSFiledKomoku.ActualHeight - 3
                GcSSNiniKomoku.Height = Grid_GcSSNiniKomoku.ActualHeight - 3
                GcSSFiledKomoku.Width = Grid_GcSSFiledKomoku.ActualWidth - 3
                GcSSNiniKomoku.Width = Grid_GcSSNiniKomoku.ActualWidth - 3

            End If

        End If
        H2_Insatu_ViewModel1.SSHeight(GcSSImage_01, GridImage_01, ScaleSlider)

        If Me.Grid1 IsNot Nothing Then
            If Me.Grid1.ActualHeight <> 0 Then
                'テンプレート更新
                Dim SP As New H2_Insatu_ViewModel()
                ' The template is read only once: _InitTemplateReadFlg is cleared afterwards, so
                ' later size changes skip this block. _InitFlg is 1 only while TemplateRead runs.
                ' Styles and values are applied after the read, since they act on the loaded
                ' template.
                If _InitTemplateReadFlg = 1 And _strWorkExcelFileFullPath IsNot Nothing Then
                    _InitFlg = 1
                    SP.TemplateRead(GcSSImage_01, _strWorkExcelFileFullPath, "",
                                    _recTemplateProperty.管理区分, _strPaternID, _recTemplateProperty.テンプレートID, "最小ページ")
                    _InitTemplateReadFlg = 0
                    _InitFlg = 0
                    set_TemplateGridStyles()
                    set_ValuesToTemplate()
                End If
            End If
        End If


    End Sub


    Private Sub H2_InsatuSttei_UC_LostFocus(sender As Object, e As RoutedEventArgs)
        Image01_CommitEditing()
    End Sub
    Private Sub H2_InsatuSttei_HyoshiSize()
        Try
            Dim HallH As Integer = 0
            Dim HallW As Integer = 0
            ' HallH is an Integer, so each Double row height is rounded as it is added. For
            ' example, three rows of 20.4 add up to 60, not 61.2.
            For i = 0 To GcSSImage_01.RowCount - 1
                Dim int As Double = GcSSImage_01.Rows(i).Height
                HallH = HallH + int

            Next i
            For i = 0 To GcSSImage_01.ColumnCount - 1
                Dim intw As Integer = CType(GcSSImage_01.Columns(i).Width, Integer)
                HallW += intw
            Next i
            Dim scale As Double = _ImageScale
            ' The image grid is enlarged only at a scale of 1.0 or more, with a 30-unit margin.
            ' The control itself always gets a 60-unit margin. Example: HallH 400 at scale 1.5
            ' gives a grid height of 630 and a control height of 660.
            If scale >= 1.0 Then
                With GcSSImage_01

                    .Height = HallH * scale + 30
                    .Width = HallW * scale + 30
                End With
            End If

            Me.Height = HallH * scale + 60
            Me.Width = HallW * scale + 60
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub CheckBox_Title_Click(sender As Object, e As RoutedEventArgs)
        ' Numbered headers are set on every click, so the headers show row and column numbers
        ' whenever they are visible.
        GcSSImage_01.ColumnHeader.AutoText = HeaderAutoText.Numbers
        GcSSImage_01.RowHeader.AutoText = HeaderAutoText.Numbers
        ' IsChecked is a nullable Boolean. An indeterminate state does not equal True, so it hides
        ' the headers.
        If CheckBox_Title.IsChecked = True Then
            GcSSImage_01.RowHeader.IsVisible = True
            GcSSImage_01.ColumnHeader.IsVisible = True
        Else
            GcSSImage_01.RowHeader.IsVisible = False
            GcSSImage_01.ColumnHeader.IsVisible = False
        End If

    End Sub

    Private Sub CheckBox_Grid_Click(sender As Object, e As RoutedEventArgs)
        If CheckBox_Grid.IsChecked = True Then
            ' Thin gray lines when checked. Otherwise the same color with BorderLineStyle.None
            ' hides the grid lines.
            GcSSImage_01.VerticalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin)
            GcSSImage_01.HorizontalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin)
        Else
            GcSSImage_01.VerticalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
            GcSSImage_01.HorizontalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
        End If


    End Sub
    Private Sub GcSSFiledKomoku_PreviewMouseRightButtonDown(ByVal sender As Object, e As MouseButtonEventArgs)
        Try
            Dim gcss As New GcSpreadGrid
            gcss = TryCast(sender, GcSpreadGrid)
            ' A negative result means the click was not on a row header, and no menu is prepared.
            Dim intGyo As Integer = H2_Insatu_ViewModel1.MouseHitRowHead(GcSSFiledKomoku, e)

            If intGyo < 0 Then Exit Sub
            Dim menuitem As New MenuItem

            ' The Click handlers are attached only on the first right-click and the flag is then
            ' set. Attaching them again on each click would make one menu choice run its handler
            ' several times.
            If _intGcSSFiledKomokuMenuHeader_F = 0 Then
                For Each menuitem In GcSSFiledKomoku.ContextMenu_RowsHeader_RightButtonDown.Items
                    menuitem.IsEnabled = True

                    Select Case menuitem.Header
                        Case "コピー"
                            AddHandler menuitem.Click, AddressOf gcssFiledKomoku_copyRowMenuItem_Click
                        Case "切り取り"
                            AddHandler menuitem.Click, AddressOf gcssFiledKomoku_CutRowMenuItem_Click
                        Case "貼り付け"
                            AddHandler menuitem.Click, AddressOf gcssFiledKomoku_pasteRowMenuItem_Click
                        Case "削除"
                            AddHandler menuitem.Click, AddressOf gcssFiledKomoku_removeRowMenuItem_Click
                        Case "挿入"
                            AddHandler menuitem.Click, AddressOf gcssFiledKomoku_insertRowMenuItem_Click
                        Case "切り取ったセルの挿入"
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select


                Next
                _intGcSSFiledKomokuMenuHeader_F = 1
            End If
            ' This pass runs on every right-click and sets each item for the clicked row. Items
            ' that cannot act on the new-item row are disabled; cut and cut-insert are collapsed.
            For Each menuitem In GcSSFiledKomoku.ContextMenu_RowsHeader_RightButtonDown.Items
                menuitem.IsEnabled = True
                Select Case menuitem.Header
                    Case "コピー"
                        '新規追加行をコピーすることはできないので使用不能にする
                        If gcss.NewRowIndex = intGyo Then
                            menuitem.IsEnabled = False
                        Else
                            menuitem.IsEnabled = True
                        End If

                    Case "切り取り"
                        menuitem.Visibility = Visibility.Collapsed

                    Case "貼り付け"
                        ' Paste is enabled only after a copy has stored the source row in
                        ' _strgcssFiledKomoku_Copy.
                        If Trim(_strgcssFiledKomoku_Copy) = "" Then
                            menuitem.IsEnabled = False
                        Else
                            menuitem.IsEnabled = True
                        End If
                    Case "削除"
                        '新規追加行を削除することはできないので使用不能にする
                        If gcss.NewRowIndex = intGyo Then
                            menuitem.IsEnabled = False
                        Else
                            menuitem.IsEnabled = True
                        End If
                    Case "挿入"
                        '新規追加行前に挿入することはできないので使用不能にする
                        If gcss.NewRowIndex = intGyo Then
                            menuitem.IsEnabled = False
                        Else
                            menuitem.IsEnabled = True
                        End If
                    Case "切り取ったセルの挿入"
                        menuitem.Visibility = Visibility.Collapsed
                    Case Else
                        MessageBox.Show("予期しないメニュー項目です")
                End Select
                ' A locked grid disables every item, whatever the checks above decided.
                If GcSSFiledKomoku.Locked Then
                    menuitem.IsEnabled = False
                End If

            Next
            ' The clicked row and its 座標 value are kept for the menu handlers that run after the
            ' menu closes.
            _intPopUpMenuGyo_FiledKomoku = intGyo
            _RemovedPosition = GcSSFiledKomoku(_intPopUpMenuGyo_FiledKomoku, "座標").Value
        Catch ex As Exception
            MessageBox.Show("gcssFiledKomoku行のコンテキストメニューの表示に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub
    Private Sub gcssFiledKomoku_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Stores the row count of the selected range that paste later uses to insert rows. The
        ' copy also records the source row, which enables the paste item.
        _intgcssFiledKomoku_CopyRowCount = GcSSFiledKomoku.SelectedRanges.Max.RowCount
        GcSSFiledKomoku.ClipboardCopyOptions = ClipboardCopyOptions.All
        GcSSFiledKomoku.EditCommands.Copy.Execute(GcSSFiledKomoku)
        _strgcssFiledKomoku_Copy = _intPopUpMenuGyo_FiledKomoku
    End Sub
    Private Sub gcssFiledKomoku_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Adds the whole clicked row to the current selection before copying, so the copy can
        ' include other selected cells.
        GcSSFiledKomoku.Select( _
                 New CellRange(_intPopUpMenuGyo_FiledKomoku, 0, 1, GcSSFiledKomoku.ColumnCount), _
                GrapeCity.Windows.SpreadGrid.SelectionType.Add)

        GcSSFiledKomoku.ClipboardCopyOptions = ClipboardCopyOptions.All
        GcSSFiledKomoku.EditCommands.Copy.Execute(GcSSFiledKomoku)
        _strgcssFiledKomoku_Copy = _intPopUpMenuGyo_FiledKomoku
    End Sub
    Private Sub gcssFiledKomoku_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try

            ' When the active row is the last row, the copied number of unbound rows is first
            ' inserted at the clicked row, so the paste has rows to fill.
            If GcSSFiledKomoku.ActiveRowIndex = GcSSFiledKomoku.RowCount - 1 Then
                GcSSFiledKomoku.Rows.InsertUnboundRow(_intPopUpMenuGyo_FiledKomoku, _intgcssFiledKomoku_CopyRowCount)
            End If
            ' The paste starts at column 0 of the row that was right-clicked, whatever cell was
            ' active before.
            GcSSFiledKomoku.ActiveCellPosition = New CellPosition(_intPopUpMenuGyo_FiledKomoku, 0)
            GcSSFiledKomoku.ClipboardPasteOptions = ClipboardPasteOptions.All
            GcSSFiledKomoku.EditCommands.Paste.Execute(GcSSFiledKomoku)
        Catch ex As Exception
            MessageBox.Show("貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub
    Private Sub gcssFiledKomoku_removeRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        ' Clears the background of whichever cell is active in the image grid, then removes the
        ' single row that was right-clicked in the list.
        CType(GcSSImage_01(GcSSImage_01.ActiveCellPosition.Row, GcSSImage_01.ActiveCellPosition.Column), Global.GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = Nothing
        GcSSFiledKomoku.Rows.Remove(_intPopUpMenuGyo_FiledKomoku, 1)


    End Sub
    Private Sub gcssFiledKomoku_insertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)

    End Sub

#End Region

End Class
