' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): PageSetup, a sheet's page
' settings (plain state).
Namespace Microsoft.Office.Interop.Excel

    Public Class PageSetup

        Public Property PrintArea As String = ""
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        ''' <summary>
        ''' A4 is fixed here, whereas Excel takes its default paper size from the printer and
        ''' locale.
        ''' </summary>
        Public Property PaperSize As XlPaperSize = XlPaperSize.xlPaperA4
        Public Property Zoom As Object = 100
        Public Property FitToPagesWide As Object
        Public Property FitToPagesTall As Object
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property HeaderMargin As Double
        Public Property FooterMargin As Double
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property PrintTitleRows As String = ""
        Public Property CenterFooter As String = ""
        Public Property CenterHeader As String = ""

    End Class

End Namespace
