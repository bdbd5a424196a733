' Stand-in for FarPoint Spread for Windows Forms: ICellType, what every cell type is.
Namespace FarPoint.Win.Spread.CellType

    Public Interface ICellType

    End Interface

End Namespace
