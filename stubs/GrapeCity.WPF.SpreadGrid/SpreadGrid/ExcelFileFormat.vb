' Stand-in for GrapeCity SpreadGrid for WPF: ExcelFileFormat (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ExcelFileFormat
        XLS
        XLSX
    End Enum

End Namespace
