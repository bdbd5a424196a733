' Stand-in for GrapeCity SpreadGrid for WPF: GcSpreadGrid, the grid control. It keeps rows, columns and cell values
' (own values or values read from and written to the bound ItemsSource items); drawing stays plain (a bare Control).
Imports System.Collections
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows.Markup

Namespace GrapeCity.Windows.SpreadGrid

    <ContentProperty("Columns")>
    Public Class GcSpreadGrid
        Inherits Control

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _columns As ColumnCollection
        Private ReadOnly _cells As CellCollection
        ' The active cell starts at the top left cell.
        Private _activeRow As Integer = 0
        Private _activeColumn As Integer = 0
        Private _observed As INotifyCollectionChanged

        Public Sub New()
            _rows = New RowCollection(Me)
            _columns = New ColumnCollection(Me)
            _cells = New CellCollection(Me)
            AddHandler SortDescriptions.CollectionChanged, Sub(s, e) ApplySort()
            AddHandler FilterDescriptions.CollectionChanged, Sub(s, e) ApplyFilter()
        End Sub

        ' Hides the rows the filter descriptions leave out: a row stays when, for every description, one of its
        ' conditions holds for the row's cell in the description's column.
        Friend Sub ApplyFilter()
            For r = 0 To _rows.Count - 1
                Dim keep = True
                For Each fd In FilterDescriptions
                    Dim col = If(fd.ColumnName IsNot Nothing, _columns(fd.ColumnName), Nothing)
                    If col Is Nothing AndAlso fd.PropertyName IsNot Nothing Then col = _columns(fd.PropertyName)
                    If col Is Nothing OrElse fd.Conditions.Count = 0 Then Continue For
                    Dim cell = _cells(r, col.Index)
                    Dim av As New CellActualValue(Me, cell)
                    If Not fd.Conditions.Any(Function(c) c.Evaluate(av, r, col.Index, av)) Then keep = False : Exit For
                Next
                _rows(r).FilteredOut = Not keep
            Next
        End Sub

        ' Orders the rows by the sort descriptions (column values, stable).
        Private Sub ApplySort()
            If SortDescriptions.Count = 0 OrElse _rows.Count < 2 Then Return
            Dim keys As New List(Of Tuple(Of Column, System.ComponentModel.ListSortDirection))
            For Each sd In SortDescriptions
                Dim col = If(sd.ColumnName IsNot Nothing, _columns(sd.ColumnName), Nothing)
                If col Is Nothing AndAlso sd.PropertyName IsNot Nothing Then col = _columns(sd.PropertyName)
                If col IsNot Nothing Then keys.Add(Tuple.Create(col, sd.Direction))
            Next
            If keys.Count = 0 Then Return
            Dim list = _rows.ToList()
            Dim ordered = list.Select(Function(r, i) New With {.Row = r, .Index = i}).ToList()
            ordered.Sort(Function(a, b)
                             For Each k In keys
                                 Dim va = _cells(a.Index, k.Item1.Index).Value
                                 Dim vb = _cells(b.Index, k.Item1.Index).Value
                                 Dim c = System.Collections.Comparer.Default.Compare(va, vb)
                                 If c <> 0 Then Return If(k.Item2 = System.ComponentModel.ListSortDirection.Descending, -c, c)
                             Next
                             Return a.Index.CompareTo(b.Index)
                         End Function)
            _rows.Reorder(ordered.Select(Function(o) o.Row).ToList())
            RaiseEvent Sorted(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return _cells
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
            Set(value As Integer)
                _rows.SetCount(value)
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return _columns.Count
            End Get
            Set(value As Integer)
                _columns.SetCount(value)
            End Set
        End Property

        Public Property ActiveRowIndex As Integer
            Get
                If _rows.Count = 0 Then Return -1
                Return Math.Min(_activeRow, _rows.Count - 1)
            End Get
            Set(value As Integer)
                _activeRow = value
            End Set
        End Property

        Public Property ActiveColumnIndex As Integer
            Get
                If _columns.Count = 0 Then Return -1
                Return Math.Min(_activeColumn, _columns.Count - 1)
            End Get
            Set(value As Integer)
                _activeColumn = value
            End Set
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                If ActiveRowIndex < 0 OrElse ActiveColumnIndex < 0 Then Return Nothing
                Return _cells(ActiveRowIndex, ActiveColumnIndex)
            End Get
        End Property

        Public ReadOnly Property ActiveRow As Row
            Get
                If ActiveRowIndex < 0 Then Return Nothing
                Return _rows(ActiveRowIndex)
            End Get
        End Property

        Public ReadOnly Property ActiveColumn As Column
            Get
                If ActiveColumnIndex < 0 Then Return Nothing
                Return _columns(ActiveColumnIndex)
            End Get
        End Property

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty =
            DependencyProperty.Register("ItemsSource", GetType(IEnumerable), GetType(GcSpreadGrid),
                                        New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))

        Public Property ItemsSource As IEnumerable
            Get
                Return CType(GetValue(ItemsSourceProperty), IEnumerable)
            End Get
            Set(value As IEnumerable)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Private Shared Sub OnItemsSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, GcSpreadGrid).BindItems()
        End Sub

        Public Property AutoGenerateColumns As Boolean = True

        ' Rebuilds the rows from the bound items (one row per item).
        Friend Sub BindItems()
            If _observed IsNot Nothing Then RemoveHandler _observed.CollectionChanged, AddressOf OnSourceCollectionChanged
            _observed = TryCast(ItemsSource, INotifyCollectionChanged)
            If _observed IsNot Nothing Then AddHandler _observed.CollectionChanged, AddressOf OnSourceCollectionChanged
            ' Rows of items still in the source keep their own cell values and settings.
            Dim keep As New Dictionary(Of Object, Row)(New ReferenceComparer())
            For Each r In _rows
                If r.DataItem IsNot Nothing AndAlso Not keep.ContainsKey(r.DataItem) Then keep(r.DataItem) = r
            Next
            _rows.ClearRows()
            If ItemsSource Is Nothing Then Return
            Dim items As New List(Of Object)
            For Each it In ItemsSource
                items.Add(it)
            Next
            If AutoGenerateColumns AndAlso _columns.Count = 0 AndAlso items.Count > 0 AndAlso (TypeOf items(0) Is String OrElse (items(0) IsNot Nothing AndAlso items(0).GetType().IsPrimitive)) Then
                ' Items of a plain type (a list of texts) are shown as they are, in one column.
                _columns.Add(New Column() With {.Name = "Value", .Header = "Value", .AutoGenerated = True, .Binding = New Binding(".")})
            ElseIf AutoGenerateColumns AndAlso _columns.Count = 0 AndAlso items.Count > 0 Then
                For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(items(0))
                    Dim col As New Column() With {.Name = pd.Name, .Header = pd.Name, .AutoGenerated = True}
                    col.Binding = New Binding(pd.Name)
                    _columns.Add(col)
                Next
            End If
            For Each it In items
                Dim r As Row = Nothing
                If it Is Nothing OrElse Not keep.TryGetValue(it, r) Then r = New Row() With {.DataItem = it}
                keep.Remove(If(it, New Object()))
                _rows.Add(r)
            Next
            If SortDescriptions.Count > 0 Then ApplySort()
            If FilterDescriptions.Count > 0 Then ApplyFilter()
        End Sub

        Private Sub OnSourceCollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            BindItems()
            RaiseEvent RowCollectionChanged(Me, New SpreadCollectionChangedEventArgs(e.Action))
        End Sub

        Friend Sub OnRowsChanged(action As NotifyCollectionChangedAction)
            RaiseEvent RowCollectionChanged(Me, New SpreadCollectionChangedEventArgs(action))
        End Sub

        Friend Sub OnInitializingNewItem(e As InitializingNewItemEventArgs)
            RaiseEvent InitializingNewItem(Me, e)
        End Sub

        Private _inValueChanged As Boolean

        ' Raised for every value written to a cell; a value written by a handler of the event raises no new event.
        Friend Sub OnCellValueChanged(cell As Cell, oldValue As Object)
            If _inValueChanged Then Return
            _inValueChanged = True
            Try
                RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(cell.RowIndex, cell.ColumnIndex) With {.OldValue = oldValue, .NewValue = cell.Value})
            Finally
                _inValueChanged = False
            End Try
        End Sub

        ' Cells by row and column (the grid's default property).
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return _cells(row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, columnName As String) As Cell
            Get
                Return _cells(row, columnName)
            End Get
        End Property

        Default Public ReadOnly Property Item(position As CellPosition) As Cell
            Get
                Return _cells(position)
            End Get
        End Property

        Public Function GetCellValue(row As Integer, column As Integer) As Object
            Return _cells(row, column).Value
        End Function

        Public Function GetColumnWidth(column As Integer) As Double
            Return _columns(column).ActualWidth
        End Function

        Public Property ActiveCellPosition As CellPosition
            Get
                If ActiveRowIndex < 0 OrElse ActiveColumnIndex < 0 Then Return CellPosition.Empty
                Return New CellPosition(ActiveRowIndex, ActiveColumnIndex) With {.ColumnName = _columns(ActiveColumnIndex).Name}
            End Get
            Set(value As CellPosition)
                _activeRow = value.Row
                _activeColumn = If(value.Column < 0 AndAlso value.ColumnName IsNot Nothing AndAlso _columns(value.ColumnName) IsNot Nothing, _columns(value.ColumnName).Index, value.Column)
            End Set
        End Property

        ' The bound item of the active row; setting it makes that item's row the active one.
        Public Property SelectedItem As Object
            Get
                Dim r = ActiveRow
                If r Is Nothing Then Return Nothing
                Return r.DataItem
            End Get
            Set(value As Object)
                For i = 0 To _rows.Count - 1
                    If _rows(i).DataItem Is value Then
                        _activeRow = i
                        If _activeColumn < 0 AndAlso _columns.Count > 0 Then _activeColumn = 0
                        RaiseEvent SelectionChanged(Me, EventArgs.Empty)
                        Return
                    End If
                Next
            End Set
        End Property

        ' The bound items of the rows the selected ranges touch.
        Public ReadOnly Property SelectedItems As IList
            Get
                Dim list As New List(Of Object)
                For Each r In SelectedRanges
                    For i = Math.Max(r.Row, 0) To Math.Min(r.Row + Math.Max(r.RowCount, 1), _rows.Count) - 1
                        If _rows(i).DataItem IsNot Nothing AndAlso Not list.Contains(_rows(i).DataItem) Then list.Add(_rows(i).DataItem)
                    Next
                Next
                If list.Count = 0 AndAlso SelectedItem IsNot Nothing Then list.Add(SelectedItem)
                Return list
            End Get
        End Property

        Public ReadOnly Property ActiveElement As Object
            Get
                Return EditElement
            End Get
        End Property

        ' The editor shown in the active cell; the plain stand-in shows none.
        Public ReadOnly Property EditElement As FrameworkElement
            Get
                Return Nothing
            End Get
        End Property

        ' Index of the row for a new item: past the last row when users may add rows, else -1.
        Public ReadOnly Property NewRowIndex As Integer
            Get
                If CanUserAddRows Then Return _rows.Count
                Return -1
            End Get
        End Property

        Private ReadOnly _selected As New List(Of CellRange)

        Public ReadOnly Property SelectedRanges As System.Collections.ObjectModel.ReadOnlyCollection(Of CellRange)
            Get
                Return _selected.AsReadOnly()
            End Get
        End Property

        ' Starts editing the active cell; the plain stand-in edits values directly.
        Public Sub BeginEdit()
        End Sub

        Public Sub [Select](range As CellRange, type As SelectionType)
            If type <> SelectionType.Add Then _selected.Clear()
            _selected.Add(range)
            If range.Row >= 0 Then _activeRow = range.Row
            If range.Column >= 0 Then _activeColumn = range.Column
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property ColumnHeader As New SpreadGridArea(1, 0)
        Public ReadOnly Property RowHeader As New SpreadGridArea(0, 1)
        Public ReadOnly Property CornerHeader As New SpreadGridArea(1, 1)
        Public ReadOnly Property ConditionalFormat As New ConditionalFormat()
        Public ReadOnly Property PrintSettings As New PrintSettings()
        Public ReadOnly Property EditCommands As New EditCommands()
        Public ReadOnly Property FilterDescriptions As New System.Collections.ObjectModel.ObservableCollection(Of SpreadFilterDescription)
        ''' <summary>
        ''' Group descriptions are only kept here, and Reset clears them; no code in this class
        ''' groups the rows, unlike SpreadGrid, which shows the rows in groups.
        ''' </summary>
        Public ReadOnly Property GroupDescriptions As New System.Collections.ObjectModel.ObservableCollection(Of SpreadGroupDescription)
        Public ReadOnly Property SortDescriptions As New System.Collections.ObjectModel.ObservableCollection(Of SpreadSortDescription)

        ' The style cells take when they set none of their own (font settings).
        Public ReadOnly Property DefaultStyle As New StyleInfo()
        ''' <summary>
        ''' These look settings are only stored, because the bare Control draws nothing. Grid lines,
        ''' selection look, frozen rows and columns, and scroll bar settings therefore change
        ''' nothing on screen, unlike in SpreadGrid, which draws them.
        ''' </summary>
        Public Property HorizontalGridLine As BorderLine
        Public Property VerticalGridLine As BorderLine
        Public Property SelectionBorder As BorderLine
        Public Property SelectionBackground As Brush
        Public Property FrozenColumnCount As Integer
        Public Property FrozenRowCount As Integer
        Public Property DefaultRowHeight As Double = 20
        Public Property DefaultColumnWidth As Double = 64
        Public Property DefaultHeaderColumnWidth As Double = 40
        Public Property RowHeaderWidth As Double = 40
        Public Property ColumnHeaderHeight As Double = 20
        Public Property ReferenceStyle As ReferenceStyle
        Public Property CanCellOverflow As Boolean
        Public Property CanUserAddRows As Boolean
        Public Property [Protected] As Boolean
        Public Property Locked As Boolean
        Public Property IsReadOnly As Boolean
        Public Property ClipboardCopyOptions As ClipboardCopyOptions = ClipboardCopyOptions.All
        Public Property ClipboardPasteOptions As ClipboardPasteOptions = ClipboardPasteOptions.All
        Public Property RowDragMode As DragMode
        ' Settings the XAML of older versions gives as text (kept as given).
        Public Property ScrollBars As String = "Both"
        Public Property HorizontalScrollBar As ScrollBarVisibility = ScrollBarVisibility.Auto
        Public Property VerticalScrollBar As ScrollBarVisibility = ScrollBarVisibility.Auto
        Public Property HorizontalScrollBarVisibility As ScrollBarVisibility = ScrollBarVisibility.Auto
        Public Property VerticalScrollBarVisibility As ScrollBarVisibility = ScrollBarVisibility.Auto
        Public Property SelectionPolicy As SelectionPolicy = SelectionPolicy.MultiRange
        Public Property SelectionUnit As SelectionUnit
        Public Property SelectionMode As String
        Public Property BorderStyle As String
        ''' <summary>
        ''' The drag, zoom and CanUser settings that follow are only stored, since this bare control
        ''' takes no mouse or key input; in SpreadGrid they allow or block what users may do.
        ''' </summary>
        Public Property AllowDragDrop As Boolean
        Public Property AllowUserZoom As Boolean = True
        Public Property CanUserFilter As Boolean
        Public Property CanUserSort As Boolean
        Public Property CanUserReorderRows As Boolean
        Public Property CanUserResizeColumns As Boolean = True
        Public Property CanUserResizeRows As Boolean = True
        Public Property CanUserDragFill As Boolean
        Public Property CanUserAutoFitColumns As Boolean
        Public Property CanUserAutoFitRows As Boolean
        Public Property CanUserEditFormula As Boolean
        Public Property ColumnDragMode As DragMode
        Public Property CurrentCellBorderThickness As Double = 2
        Public Property FocusBorderThickness As Double = 1
        Public Property ShowColumnHeaders As Boolean
            Get
                Return ColumnHeader.IsVisible
            End Get
            Set(value As Boolean)
                ColumnHeader.IsVisible = value
            End Set
        End Property
        Public Property ShowRowHeaders As Boolean
            Get
                Return RowHeader.IsVisible
            End Get
            Set(value As Boolean)
                RowHeader.IsVisible = value
            End Set
        End Property

        ' Draws border lines on a range: kept on the cells (BorderLeft/Top/Right/Bottom).
        Public Sub SetBorder(range As CellRange, line As BorderLine, options As SetBorderOptions)
            Dim r0 = Math.Max(range.Row, 0), c0 = Math.Max(range.Column, 0)
            Dim r1 = If(range.RowCount < 0, _rows.Count, Math.Min(r0 + range.RowCount, _rows.Count)) - 1
            Dim c1 = If(range.ColumnCount < 0, _columns.Count, Math.Min(c0 + range.ColumnCount, _columns.Count)) - 1
            For r = r0 To r1
                For c = c0 To c1
                    Dim cell = _cells(r, c)
                    If (options And SetBorderOptions.Left) <> 0 AndAlso c = c0 Then cell.BorderLeft = line
                    If (options And SetBorderOptions.Right) <> 0 AndAlso c = c1 Then cell.BorderRight = line
                    If (options And SetBorderOptions.Top) <> 0 AndAlso r = r0 Then cell.BorderTop = line
                    If (options And SetBorderOptions.Bottom) <> 0 AndAlso r = r1 Then cell.BorderBottom = line
                    If (options And SetBorderOptions.InsideVertical) <> 0 Then
                        If c > c0 Then cell.BorderLeft = line
                        If c < c1 Then cell.BorderRight = line
                    End If
                    If (options And SetBorderOptions.InsideHorizontal) <> 0 Then
                        If r > r0 Then cell.BorderTop = line
                        If r < r1 Then cell.BorderBottom = line
                    End If
                Next
            Next
        End Sub

        ' The merged block a cell belongs to (itself when not merged).
        Public Function GetSpanInfo(row As Integer, column As Integer) As CellRange
            For r = 0 To Math.Min(row, _rows.Count - 1)
                For c = 0 To Math.Min(column, _columns.Count - 1)
                    Dim cell As Cell = Nothing
                    If _rows(r).CellMap.TryGetValue(_columns(c), cell) AndAlso (cell.RowSpan > 1 OrElse cell.ColumnSpan > 1) Then
                        If row < r + cell.RowSpan AndAlso column < c + cell.ColumnSpan Then Return New CellRange(r, c, cell.RowSpan, cell.ColumnSpan)
                    End If
                Next
            Next
            Return New CellRange(row, column, 1, 1)
        End Function

        ' Finds the cell or header under a point, from the kept row heights and column widths (no scrolling).
        Public Function HitTest(point As Point) As HitTestInfo
            Dim x = point.X, y = point.Y
            Dim hx = If(RowHeader.IsVisible, DefaultHeaderColumnWidth, 0)
            Dim hy = If(ColumnHeader.IsVisible, ColumnHeaderHeight * Math.Max(ColumnHeader.RowCount, 1), 0)
            Dim col = -1, row = -1
            Dim acc = hx
            For c = 0 To _columns.Count - 1
                Dim w = _columns(c).ActualWidth
                If x >= acc AndAlso x < acc + w Then col = c : Exit For
                acc += w
            Next
            acc = hy
            For r = 0 To _rows.Count - 1
                Dim h = If(_rows(r).IsVisible AndAlso Not _rows(r).FilteredOut, _rows(r).Height, 0)
                If y >= acc AndAlso y < acc + h Then row = r : Exit For
                acc += h
            Next
            If x < hx AndAlso y < hy Then Return New HitTestInfo(SpreadArea.TopLeft)
            If y < hy AndAlso col >= 0 Then Return New CellHitTestInfo(SpreadArea.ColumnHeader, 0, col) With {.ColumnName = _columns(col).Name}
            If x < hx AndAlso row >= 0 Then Return New CellHitTestInfo(SpreadArea.RowHeader, row, 0)
            If row >= 0 AndAlso col >= 0 Then Return New CellHitTestInfo(SpreadArea.Cells, row, col) With {.ColumnName = _columns(col).Name}
            Return New HitTestInfo(SpreadArea.None)
        End Function

        ' Scrolling: the plain stand-in shows no scrolled view, so these only make the cell the active one.
        Public Sub ShowRow(row As Integer, position As VerticalPosition)
        End Sub

        ''' <summary>
        ''' Both bodies are empty, so neither the active cell nor any view changes here, while
        ''' SpreadGrid scrolls the view so the row or cell shows at the given position.
        ''' </summary>
        Public Sub ShowCell(row As Integer, column As Integer, vertical As VerticalPosition, horizontal As HorizontalPosition)
        End Sub

        ' Fitting sizes to the texts needs drawing, which the plain stand-in does not do: the kept sizes stay.
        Public Sub AutoFitColumns(Optional columns As IEnumerable(Of Integer) = Nothing)
        End Sub

        Public Sub AutoFitRows(Optional rows As IEnumerable(Of Integer) = Nothing)
        End Sub

        ' Ends the cell edit; the plain stand-in edits values directly, so nothing is pending.
        Public Function CommitCellEdit(Optional exitEditMode As Boolean = True) As Boolean
            Return True
        End Function

        ' Ends the row edit; the plain stand-in writes values at once, so nothing is pending.
        Public Function CommitRowEdit(Optional exitEditMode As Boolean = True) As Boolean
            Return True
        End Function

        ' Re-reads the shown values from the bound items; values are read on demand here, so nothing is cached.
        Public Sub RefreshCellValue()
        End Sub

        Public Property EditModePermanent As Boolean
        ' The grid layout document: setting it puts the layout's columns in place of the grid's columns.
        Public Property DocumentUri As Uri
            Get
                Return _documentUri
            End Get
            Set(value As Uri)
                _documentUri = value
                If value IsNot Nothing Then SpreadGridLayoutDocument.Load(Me, value)
            End Set
        End Property
        Private _documentUri As Uri

        ' Pastes a block of values at row/column. The stand-in reads the data as text: rows on lines, cells split by tabs
        ' (the grid's own drag formats are not made here, since the plain grid starts no drags).
        Public Sub SetClipSpecial(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer, data As Object,
                                  pasteOptions As ClipboardPasteOptions, options As ClipboardOptions, flag As Boolean)
            Dim text = TryCast(data, String)
            If text Is Nothing Then Return
            Dim lines = text.Replace(vbCrLf, vbLf).Split(ChrW(10))
            For i = 0 To Math.Min(rowCount, lines.Length) - 1
                Dim vals = lines(i).Split(ControlChars.Tab)
                For j = 0 To Math.Min(columnCount, vals.Length) - 1
                    If row + i < _rows.Count AndAlso column + j < _columns.Count Then _cells(row + i, column + j).Value = vals(j)
                Next
            Next
        End Sub

        ' Runs every column's CellValidator on its cells and returns the failures.
        Public Function ValidateAll() As SpreadValidationError()
            Dim errors As New List(Of SpreadValidationError)
            For c = 0 To _columns.Count - 1
                Dim v = _columns(c).CellValidator
                If v Is Nothing Then Continue For
                For r = 0 To _rows.Count - 1
                    Dim cell = _cells(r, c)
                    Dim value = cell.Value
                    If v.IgnoreBlank AndAlso (value Is Nothing OrElse value.ToString() = "") Then Continue For
                    Dim av As New CellActualValue(Me, cell)
                    If Not v.IsValid(av, r, c, av) Then errors.Add(New SpreadValidationError(r, c, v.ErrorMessage))
                Next
            Next
            Return errors.ToArray()
        End Function

        ' Clears rows, columns, cells and settings back to an empty grid.
        Public Sub Reset()
            ItemsSource = Nothing
            _rows.ClearRows()
            _columns.SetCount(0)
            _selected.Clear()
            FilterDescriptions.Clear()
            SortDescriptions.Clear()
            GroupDescriptions.Clear()
            _activeRow = 0
            _activeColumn = 0
        End Sub

        Public Sub OpenExcel(fileName As String, Optional settings As ExcelOpenSettings = Nothing)
            Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                ExcelIO.Open(Me, fs, settings)
            End Using
        End Sub

        Public Sub OpenExcel(stream As System.IO.Stream, Optional settings As ExcelOpenSettings = Nothing)
            ExcelIO.Open(Me, stream, settings)
        End Sub

        Public Sub SaveExcel(fileName As String, Optional settings As ExcelSaveSettings = Nothing)
            ExcelIO.Save(Me, fileName, settings)
        End Sub

        Public Sub SavePdf(fileName As String, Optional settings As PrintSettings = Nothing)
            Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
                SavePdf(fs, settings)
            End Using
        End Sub

        Public Sub SavePdf(stream As System.IO.Stream, Optional settings As PrintSettings = Nothing)
            PdfOut.Save(Me, stream, settings)
        End Sub

        Public Event RowCollectionChanged As EventHandler(Of SpreadCollectionChangedEventArgs)
        Public Event CellValueChanged As EventHandler(Of CellValueChangedEventArgs)
        ''' <summary>
        ''' No code in this class raises the edit, cell enter and leave, editor, drag and row edit
        ''' events, as this control has no editing or input; in SpreadGrid they follow user edits
        ''' and moves.
        ''' </summary>
        Public Event CellEditEnded As EventHandler(Of SpreadCellEditEndedEventArgs)
        Public Event CellEditEnding As EventHandler(Of SpreadCellEditEndingEventArgs)
        Public Event CellBeginEdit As EventHandler(Of SpreadCellBeginEditEventArgs)
        Public Event CellEnter As EventHandler(Of SpreadCellEnterEventArgs)
        Public Event CellLeave As EventHandler(Of SpreadCellLeaveEventArgs)
        Public Event EditElementShowing As EventHandler(Of EditElementShowingEventArgs)
        Public Event SelectionChanged As EventHandler
        Public Event InitializingNewItem As EventHandler(Of InitializingNewItemEventArgs)
        Public Event DragEnded As EventHandler(Of DragEventArgs)
        Public Event Sorted As EventHandler
        Public Event RowEditEnding As EventHandler(Of SpreadRowEditEndingEventArgs)

    End Class

End Namespace
