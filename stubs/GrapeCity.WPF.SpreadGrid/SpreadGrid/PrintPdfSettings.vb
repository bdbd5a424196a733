' Stand-in for GrapeCity SpreadGrid for WPF: PrintPdfSettings, page settings for GcSpreadGrid.SavePdf (plain data).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class PrintPdfSettings
        Inherits PrintSettings

    End Class

End Namespace
