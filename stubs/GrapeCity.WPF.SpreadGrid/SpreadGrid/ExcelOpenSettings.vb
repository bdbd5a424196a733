' Stand-in for GrapeCity SpreadGrid for WPF: ExcelOpenSettings, options of GcSpreadGrid.OpenExcel (plain data).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ExcelOpenSettings

        Public Property SheetIndex As Integer
        Public Property Password As String

    End Class

End Namespace
