' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Font (plain state).
Namespace Microsoft.Office.Interop.Excel

    Public Class Font

        Public Property Color As Object
        Public Property ColorIndex As Object
        Public Property Name As Object
        Public Property Size As Object
        Public Property Bold As Object
    End Class

End Namespace
