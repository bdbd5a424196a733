' Stand-in for GrapeCity SpreadGrid for WPF: CellRange, a block of cells (start row/column and counts).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CellRange

        Public Sub New(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Me.Row = row
            Me.Column = column
            Me.RowCount = rowCount
            Me.ColumnCount = columnCount
        End Sub

        Public Sub New(row As Integer, column As Integer)
            Me.New(row, column, 1, 1)
        End Sub

        Public Property Row As Integer
        Public Property Column As Integer
        Public Property RowCount As Integer
        Public Property ColumnCount As Integer

        ' Whole rows when the column is -1, whole columns when the row is -1, else a block of cells.
        Public ReadOnly Property RangeType As CellRangeType
            Get
                If Column < 0 AndAlso Row >= 0 Then Return CellRangeType.Rows
                If Row < 0 AndAlso Column >= 0 Then Return CellRangeType.Columns
                Return CellRangeType.Cells
            End Get
        End Property

        Public Function Contains(row As Integer, column As Integer) As Boolean
            Return row >= Me.Row AndAlso row < Me.Row + RowCount AndAlso column >= Me.Column AndAlso column < Me.Column + ColumnCount
        End Function

    End Class

End Namespace
