' Stand-in for FarPoint Spread for Windows Forms: TextCellType, a cell type (settings only).
Namespace FarPoint.Win.Spread.CellType

    Public Class TextCellType
        Implements ICellType

        Public Property Multiline As Boolean
        Public Property WordWrap As Boolean
        Public Property MaxLength As Integer = 255

    End Class

End Namespace
