''' <summary>
''' Loaded of the print-settings control H2_InsatuSttei_UC: nothing joined it. It does the set-up the other pieces
''' of H2_InsatuSttei_UC expect to have happened (the item lists read by the cell editors, the tooltip timer, the
''' template grid's mouse handler and the display properties the host sets before showing it).
''' </summary>
Partial Public Class H2_InsatuSttei_UC

    Private Sub H2_InsatuSttei_UC_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' The item lists are read by GcSS_CellEnter (print functions of T400).
            If _lstT400 Is Nothing OrElse _lstT400.Count = 0 Then
                Dim lst = H2_Insatu_ViewModel1.get_lstT400("印刷関数_")
                If lst IsNot Nothing Then _lstT400 = lst
            End If

            ' OpenPopup shows the tooltip of the template cell one tick after the mouse stops.
            RemoveHandler _dtToolTip.Tick, AddressOf OpenPopup
            AddHandler _dtToolTip.Tick, AddressOf OpenPopup
            RemoveHandler GcSSImage_01.MouseMove, AddressOf GcSSImage_01_MouseMove
            AddHandler GcSSImage_01.MouseMove, AddressOf GcSSImage_01_MouseMove

            ' Display properties set by the host before the control is shown.
            GcSSImage_01.HorizontalScrollBarVisibility = If(_ImageScrollBarVisible, ScrollBarVisibility.Auto, ScrollBarVisibility.Hidden)
            GcSSImage_01.VerticalScrollBarVisibility = If(_ImageScrollBarVisible, ScrollBarVisibility.Auto, ScrollBarVisibility.Hidden)
            If _UCBackgroundColor IsNot Nothing Then Me.Background = _UCBackgroundColor
            If _ImageScale > 0 Then ScaleSlider.Value = _ImageScale

            ' GcSpread_SizeChanged reads the template once the control has a real size.
            _InitTemplateReadFlg = 1
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the settings of the template handed over in the properties (_dic帳票定義, _dic設定値,
    ''' _dic定数, _dic基本項目, _dic追加項目, the design-document lists) in the given mode
    ''' ("表紙形式", "保守", "保守共通_..."). Called by H2_InsatuSttei_Frame (Loaded) and by
    ''' H2_Insatu_ViewModelHyoji (cover sheet) after they set the properties.
    ''' </summary>
    Public Sub Kaishi(strMode As String)
        _strMode = strMode
        _InitFlg = 1
        Try
            H2_Insatu_ViewModel1.set帳票パターン同期(_dic帳票定義, _recTemplateProperty)
            Syosai_Disp(1, _strExcelFilePath, _recTemplateProperty, _dic設定値, _dic定数, _dic基本項目, _dic追加項目, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _InitFlg = 0
        End Try
    End Sub

    ''' <summary>
    ''' The row of an item grid (GcSSFiledKomoku / GcSSNiniKomoku) whose 座標 is the template cell
    ''' (zero-based column and row; 座標 is 1-based "column:row", optionally followed by ",merge").
    ''' </summary>
    Private Function get_CellPosition(gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, intCol As Integer, intRow As Integer, ByRef intFoundRow As Integer) As Boolean
        Dim s座標 As String = String.Format("{0}:{1}", intCol + 1, intRow + 1)
        For i As Integer = 0 To gcss.RowCount - 1
            Dim z As String = gcss(i, "座標").Text
            If z = s座標 OrElse (z IsNot Nothing AndAlso z.StartsWith(s座標 & ",")) Then
                intFoundRow = i
                Return True
            End If
        Next
        intFoundRow = -1
        Return False
    End Function

    ''' <summary>
    ''' Stores the edited settings of one template (OK of H2_InsatuSttei_Frame in mode 保守): the
    ''' field names must be unique, then H2_Insatu_ViewModelSettei.Set_HozenData writes the header
    ''' (GcSSFiledKomokuH), field (GcSSFiledKomoku) and free items (GcSSNiniKomoku) into the
    ''' template definition and the settings. Returns "" when done, otherwise the message shown.
    ''' </summary>
    Public Function Set_HozenData(ByRef dic帳票定義 As Dictionary(Of String, Object), ByRef dic設定値 As Dictionary(Of String, Object)) As String
        GcSSFiledKomokuH.CommitCellEdit(True)
        GcSSFiledKomoku.CommitCellEdit(True)
        GcSSNiniKomoku.CommitCellEdit(True)
        Dim vm As New H2_Insatu_ViewModelSettei
        Dim strDup As String = vm.CheckFiledName(GcSSFiledKomoku, GcSSNiniKomoku)
        If strDup <> "" Then
            Dim strMes As String = "フィールド名が重複しています⇒" & strDup
            MessageBox.Show(strMes)
            Return strMes
        End If
        If Not vm.Set_HozenData(_strMode, dic帳票定義, dic設定値, GcSSFiledKomoku, GcSSFiledKomokuH, GcSSNiniKomoku, _recTemplateProperty) Then
            Dim strMes As String = "設定の保存データ作成に失敗しました"
            MessageBox.Show(strMes)
            Return strMes
        End If
        Return ""
    End Function

    ''' <summary>Stores the pattern-wide settings (mode 保守共通) from the header grid into the pattern.</summary>
    Public Sub Set_HozenData_Kyotu(ByRef dic帳票パターン As Dictionary(Of String, Object))
        GcSSFiledKomokuH.CommitCellEdit(True)
        Dim vm As New H2_Insatu_ViewModelSettei
        vm.Set_HozenData_kyotu(dic帳票パターン, GcSSFiledKomokuH)
    End Sub

    ''' <summary>
    ''' True when Cells(intRowIndex, intColumnIndex) lies inside the grid (the template image GcSSImage_01), so that
    ''' ShowCell and Cells may be called with the same two indices.
    ''' </summary>
    Private Function CellIsInRangeOf(ByVal gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal intRowIndex As Integer, ByVal intColumnIndex As Integer) As Boolean
        If gcss Is Nothing Then Return False
        Return intRowIndex >= 0 AndAlso intColumnIndex >= 0 AndAlso intRowIndex < gcss.RowCount AndAlso intColumnIndex < gcss.ColumnCount
    End Function

    ''' <summary>
    ''' Puts the template cells an item was dropped on (selectedRange of GcSSImage_01) into the 座標 of the item's row
    ''' intActiveRow: "col:row" (1-based, column first, the form get_CellPosition and Cell_GetPosition read), and for a
    ''' block of several cells ",lastCol:lastRow" after it. False (nothing changes) when no item row is active.
    ''' </summary>
    Private Function set_CellPosition(ByVal gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal selectedRange As GrapeCity.Windows.SpreadGrid.CellRange, ByVal intActiveRow As Integer) As Boolean
        If gcss Is Nothing OrElse intActiveRow < 0 OrElse intActiveRow >= gcss.RowCount Then Return False
        Dim s座標 As String = String.Format("{0}:{1}", selectedRange.Column + 1, selectedRange.Row + 1)
        If selectedRange.RowCount > 1 OrElse selectedRange.ColumnCount > 1 Then
            s座標 &= String.Format(",{0}:{1}", selectedRange.Column + selectedRange.ColumnCount, selectedRange.Row + selectedRange.RowCount)
        End If
        gcss(intActiveRow, "座標").Value = s座標
        Return True
    End Function

    ''' <summary>
    ''' Shows the items' values on the template image: the 項目値 of every row of the field items (GcSSFiledKomoku) and
    ''' free items (GcSSNiniKomoku) goes into the image cell its 座標 names ("col:row", 1-based, read as
    ''' Cell_GetPosition reads it). Rows without a 座標 or with one outside the image are passed over.
    ''' </summary>
    Private Sub set_ValuesToTemplate()
        Dim vm As New H2_Insatu_ViewModelSettei
        For Each gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid In {GcSSFiledKomoku, GcSSNiniKomoku}
            If gcss Is Nothing Then Continue For
            For r As Integer = 0 To gcss.RowCount - 1
                Dim str座標 As String = gcss(r, "座標").Text
                If String.IsNullOrWhiteSpace(str座標) Then Continue For
                Dim intCol As Integer = -1
                Dim intRow As Integer = -1
                If Not vm.Cell_GetPosition(str座標, intCol, intRow) OrElse intCol < 1 OrElse intRow < 1 Then Continue For
                If Not CellIsInRangeOf(GcSSImage_01, intRow - 1, intCol - 1) Then Continue For
                GcSSImage_01.Cells(intRow - 1, intCol - 1).Value = gcss(r, "項目値").Value
            Next
        Next
    End Sub

    ''' <summary>Template cells shown highlighted by Cell_HighlightOn, each with the background it had before.</summary>
    Private _lstHighlightCell As New List(Of KeyValuePair(Of GrapeCity.Windows.SpreadGrid.Cell, System.Windows.Media.Brush))

    ''' <summary>
    ''' 雛形上の該当セルに反転をかける: the template cells (GcSSImage_01) of the item row active in gc are shown in the
    ''' highlight colour: the cell its 座標 names, or the whole block when the 座標 has a second corner
    ''' ("col:row,lastCol:lastRow"). The cells highlighted before get their own background back first.
    ''' </summary>
    Private Sub Cell_HighlightOn(gc As GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        Cell_HighlightOff()
        If gc Is Nothing OrElse gc.ActiveRowIndex < 0 OrElse gc.ActiveRowIndex >= gc.RowCount Then Exit Sub
        Dim str座標 As String = CStr(gc(gc.ActiveRowIndex, "座標").Value)
        If String.IsNullOrWhiteSpace(str座標) Then Exit Sub
        Dim vm As New H2_Insatu_ViewModelSettei
        Dim intCol As Integer = -1
        Dim intRow As Integer = -1
        Dim intMergeCol As Integer = -1
        Dim intMergeRow As Integer = -1
        If Not vm.Cell_GetPosition(str座標, intCol, intRow, intMergeCol, intMergeRow) Then Exit Sub
        If intMergeCol < intCol Then intMergeCol = intCol
        If intMergeRow < intRow Then intMergeRow = intRow
        For r As Integer = intRow - 1 To intMergeRow - 1
            For c As Integer = intCol - 1 To intMergeCol - 1
                If Not CellIsInRangeOf(GcSSImage_01, r, c) Then Continue For
                Dim cell As GrapeCity.Windows.SpreadGrid.Cell = GcSSImage_01.Cells(r, c)
                _lstHighlightCell.Add(New KeyValuePair(Of GrapeCity.Windows.SpreadGrid.Cell, System.Windows.Media.Brush)(cell, cell.Background))
                cell.Background = System.Windows.SystemColors.HighlightBrush
            Next
        Next
    End Sub

    ''' <summary>Gives the cells Cell_HighlightOn highlighted their own background back.</summary>
    Private Sub Cell_HighlightOff()
        For Each kv In _lstHighlightCell
            kv.Key.Background = kv.Value
        Next
        _lstHighlightCell.Clear()
    End Sub

    ''' <summary>
    ''' SelectionChanged of the combo editor in the セルタイプ column of the field items (GcSSFiledKomoku): the chosen
    ''' entry is committed at once, so the cell holds it without leaving the cell. GcSS_CellEditEnding detaches it.
    ''' </summary>
    Private Sub GcSpread_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ComboEdit_Commit(GcSSFiledKomoku, sender)
    End Sub

    ''' <summary>The same for the combo editor in the コントロール column of the free items (GcSSNiniKomoku).</summary>
    Private Sub GcSSNiniKomoku_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ComboEdit_Commit(GcSSNiniKomoku, sender)
    End Sub

    Private Sub ComboEdit_Commit(gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, sender As Object)
        Dim combo As GrapeCity.Windows.SpreadGrid.Editors.GcComboBox = TryCast(sender, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
        If combo Is Nothing OrElse combo.SelectedItem Is Nothing Then Exit Sub
        If gcss Is Nothing OrElse gcss.EditElement IsNot combo Then Exit Sub
        gcss.CommitCellEdit(False)
    End Sub

    ''' <summary>
    ''' Look of the template image after GcSpread_SizeChanged has read the template into it: row/column headers and
    ''' grid lines as the タイトル and グリッド boxes say, the display scale of the slider, and no highlight left over
    ''' from the sheet read before.
    ''' </summary>
    Private Sub set_TemplateGridStyles()
        _lstHighlightCell.Clear()
        CheckBox_Title_Click(CheckBox_Title, Nothing)
        CheckBox_Grid_Click(CheckBox_Grid, Nothing)
        H2_Insatu_ViewModel1.SSHeight(GcSSImage_01, GridImage_01, ScaleSlider)
    End Sub

    ''' <summary>
    ''' Makes the template image (GcSSImage_01) ready for output when the cover sheet is printed
    ''' (H2_Insatu_ViewModelHyoji, HyoshiMode.Print): the pending edit is committed, the item values go into their
    ''' cells, the highlight is taken off, and headers and grid lines are not shown.
    ''' </summary>
    Public Sub TemplateExportSetting()
        Image01_CommitEditing()
        Cell_HighlightOff()
        set_ValuesToTemplate()
        GcSSImage_01.RowHeader.IsVisible = False
        GcSSImage_01.ColumnHeader.IsVisible = False
        GcSSImage_01.VerticalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
        GcSSImage_01.HorizontalGridLine = New GrapeCity.Windows.SpreadGrid.BorderLine(System.Windows.Media.Colors.Gray, GrapeCity.Windows.SpreadGrid.BorderLineStyle.None)
    End Sub

End Class
