' Stand-in for GrapeCity SpreadGrid for WPF: PrintSettings, the grid's page settings (plain data).
Namespace GrapeCity.Windows.SpreadGrid

    ''' <summary>
    ''' This stub's PDF output reads only PageOrientation, and only Landscape changes anything,
    ''' while the real grid lays out printing by these settings.
    ''' </summary>
    Public Class PrintSettings

        Public Property Centering As Centering
        Public Property StartPage As Integer = 1
        Public Property EndPage As Integer = -1
        Public Property FirstPageNumber As Integer = 1
        Public Property PageOrientation As PrintPageOrientation
        Public Property PaperSize As PaperSize
        Public Property ZoomFactor As Double = 1
        Public Property Margin As Thickness
        Public Property ShowColumnHeader As PrintHeader
        Public Property ShowRowHeader As PrintHeader
        Public Property ShowGridLine As Boolean
        Public Property Header As String
        Public Property FitPagesTall As Integer
        Public Property FitPagesWide As Integer
        Public Property HeaderMargin As Double
        Public Property FooterMargin As Double
        Public Property OutlineColor As Color
        Public Property OutlineThickness As Thickness
        Public Property PrintArea As Integer
        Public Property PrintColumnHeader As PrintHeader
        Public Property PrintRowHeader As PrintHeader
        Public Property Footer As String

    End Class

End Namespace
