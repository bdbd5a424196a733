' Stand-in for FarPoint Spread for Windows Forms: DateTimeCellType, a cell type (settings only).
Namespace FarPoint.Win.Spread.CellType

    Public Class DateTimeCellType
        Implements ICellType

        Public Property UserDefinedFormat As String
        Public Property DropDownButton As Boolean

    End Class

End Namespace
