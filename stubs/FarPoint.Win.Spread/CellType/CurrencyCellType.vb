' Stand-in for FarPoint Spread for Windows Forms: CurrencyCellType, a cell type (settings only).
Namespace FarPoint.Win.Spread.CellType

    Public Class CurrencyCellType
        Implements ICellType

    End Class

End Namespace
