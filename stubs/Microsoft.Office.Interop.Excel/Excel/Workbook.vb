' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Workbook, one open workbook
' (plain state only).
Namespace Microsoft.Office.Interop.Excel

    Public Class Workbook
        Inherits _Workbook

        Friend Sub New(app As Application, fileName As String)
            Me.App = app
            Me.FullName = fileName
            Me.Name = If(fileName Is Nothing, "Book1", System.IO.Path.GetFileName(fileName))
            Me.Sheets.Add()
        End Sub

    End Class

End Namespace
