' Stand-in for GrapeCity SpreadGrid for WPF: PaperSize, a paper size for printing (plain data).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class PaperSize

        Public Property PaperName As String
        Public Property Kind As System.Drawing.Printing.PaperKind
        Public Property Width As Double
        Public Property Height As Double

    End Class

End Namespace
