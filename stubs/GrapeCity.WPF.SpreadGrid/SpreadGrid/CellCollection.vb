' Stand-in for GrapeCity SpreadGrid for WPF: CellCollection, the grid's cells by row and column.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CellCollection

        Private ReadOnly _owner As GcSpreadGrid

        Friend Sub New(owner As GcSpreadGrid)
            _owner = owner
        End Sub

        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return _owner.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As RowCollection
            Get
                Return _owner.Rows
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Dim r = _owner.Rows(row)
                Dim c = _owner.Columns(column)
                Dim cell As Cell = Nothing
                If Not r.CellMap.TryGetValue(c, cell) Then
                    cell = New Cell(r, c)
                    r.CellMap(c) = cell
                End If
                Return cell
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, columnName As String) As Cell
            Get
                Dim c = _owner.Columns(columnName)
                If c Is Nothing Then Throw New ArgumentException(columnName)
                Return Item(row, c.Index)
            End Get
        End Property

        Default Public ReadOnly Property Item(position As CellPosition) As Cell
            Get
                Return Item(position.Row, position.Column)
            End Get
        End Property

    End Class

End Namespace
