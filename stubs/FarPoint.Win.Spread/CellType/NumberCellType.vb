' Stand-in for FarPoint Spread for Windows Forms: NumberCellType, a cell type (settings only).
Namespace FarPoint.Win.Spread.CellType

    Public Class NumberCellType
        Implements ICellType

    End Class

End Namespace
