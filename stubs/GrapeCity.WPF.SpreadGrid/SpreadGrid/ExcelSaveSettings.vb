' Stand-in for GrapeCity SpreadGrid for WPF: ExcelSaveSettings, options of GcSpreadGrid.SaveExcel (plain data).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ExcelSaveSettings

        Public Property FileFormat As ExcelFileFormat = ExcelFileFormat.XLSX
        Public Property SheetName As String
        Public Property Password As String
        Public Property SaveColumnHeaders As Boolean
        Public Property SaveRowHeaders As Boolean

    End Class

End Namespace
