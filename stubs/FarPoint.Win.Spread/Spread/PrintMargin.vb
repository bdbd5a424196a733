' Stand-in for FarPoint Spread for Windows Forms: PrintMargin, page margins (plain data).
Namespace FarPoint.Win.Spread

    Public Class PrintMargin

        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Header As Integer
        Public Property Footer As Integer

    End Class

End Namespace
