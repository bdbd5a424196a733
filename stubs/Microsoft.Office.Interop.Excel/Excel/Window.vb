' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Window, one Excel window.
Namespace Microsoft.Office.Interop.Excel

    Public Class Window

        Public Property View As XlWindowView = XlWindowView.xlNormalView
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property Zoom As Object = 100

    End Class

End Namespace
