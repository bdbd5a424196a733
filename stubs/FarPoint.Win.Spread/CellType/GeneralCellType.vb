' Stand-in for FarPoint Spread for Windows Forms: GeneralCellType, a cell type (settings only).
Namespace FarPoint.Win.Spread.CellType

    Public Class GeneralCellType
        Implements ICellType

        Public Property WordWrap As Boolean
        Public Property FormatString As String

    End Class

End Namespace
