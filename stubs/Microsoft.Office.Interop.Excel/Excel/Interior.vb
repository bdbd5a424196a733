' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Interior (plain state).
Namespace Microsoft.Office.Interop.Excel

    Public Class Interior

        Public Property Color As Object
        Public Property ColorIndex As Object

    End Class

End Namespace
