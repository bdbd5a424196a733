' Stand-in for FarPoint Spread for Windows Forms: PrintInfo, a sheet's print settings (plain data; PrintToPdf with
' PdfFileName makes FpSpread.PrintSheet write a PDF).
Namespace FarPoint.Win.Spread

    Public Class PrintInfo

        Public Property PrintToPdf As Boolean
        Public Property PdfFileName As String
        Public Property PdfSecurity As FarPoint.PDF.PdfSecurity
        Public Property ZoomFactor As Single = 1
        Public Property Orientation As PrintOrientation = PrintOrientation.Auto
        Public Property Margin As New PrintMargin()
        Public Property Centering As Centering
        Public Property FirstPageNumber As Integer = 1
        Public Property ShowShadows As Boolean
        Public Property ShowRowHeader As PrintHeader
        Public Property ShowColumnHeader As PrintHeader
        Public Property ShowPrintDialog As Boolean
        Public Property ShowGrid As Boolean
        Public Property ShowColor As Boolean = True
        Public Property ShowBorder As Boolean
        Public Property Opacity As Integer = 255
        Public Property EnhancePreview As Boolean
        Public Property PrintType As PrintType
        Public Property RowStart As Integer
        Public Property RowEnd As Integer
        Public Property ColStart As Integer
        Public Property ColEnd As Integer
        Public Property AbortMessage As String
        Public Property Preview As Boolean

    End Class

End Namespace
