' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Border, one border line.
Namespace Microsoft.Office.Interop.Excel

    Public Class Border

        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property Color As Object

    End Class

End Namespace
