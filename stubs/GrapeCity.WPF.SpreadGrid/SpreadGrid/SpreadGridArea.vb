' Stand-in for GrapeCity SpreadGrid for WPF: SpreadGridArea, a header area of the grid (column header, row header or
' corner) with its own rows, columns and cells.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadGridArea

        Private _inner As GcSpreadGrid
        Private ReadOnly _rowCount As Integer
        Private ReadOnly _columnCount As Integer

        Friend Sub New(rowCount As Integer, columnCount As Integer)
            _rowCount = rowCount
            _columnCount = columnCount
        End Sub

        ' The area's cells are kept in a grid of their own, made on first use (a grid has header areas itself).
        Private ReadOnly Property _grid As GcSpreadGrid
            Get
                If _inner Is Nothing Then
                    _inner = New GcSpreadGrid()
                    _inner.RowCount = _rowCount
                    _inner.ColumnCount = _columnCount
                End If
                Return _inner
            End Get
        End Property

        Public Property IsVisible As Boolean = True
        Public Property AutoText As HeaderAutoText = HeaderAutoText.Numbers

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _grid.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return _grid.Columns
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return _grid.Cells
            End Get
        End Property

        Public Property RowCount As Integer
            Get
                Return _grid.RowCount
            End Get
            Set(value As Integer)
                _grid.RowCount = value
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return _grid.ColumnCount
            End Get
            Set(value As Integer)
                _grid.ColumnCount = value
            End Set
        End Property

        ' Header cells of this area; the column header follows the grid's column count (and the row header its row count).
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                If row >= _grid.RowCount Then _grid.RowCount = row + 1
                If column >= _grid.ColumnCount Then _grid.ColumnCount = column + 1
                Return _grid.Cells(row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, columnName As String) As Cell
            Get
                Return _grid.Cells(row, columnName)
            End Get
        End Property

    End Class

End Namespace
