' Stand-in for FarPoint Spread for Windows Forms: Cells, a sheet's cells by row and column (or a block of them).
Namespace FarPoint.Win.Spread

    Public Class Cells

        Private ReadOnly _sheet As SheetView

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return _sheet.GetCell(row, column)
            End Get
        End Property

        ' A block of cells: setting a property sets it on every cell of the block.
        Default Public ReadOnly Property Item(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Get
                Return New Cell(_sheet, row, column) With {.Block = New Integer() {row2, column2}}
            End Get
        End Property

    End Class

End Namespace
