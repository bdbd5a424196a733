' Stand-in for GrapeCity SpreadGrid for WPF: ExcelFileFormat (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ExcelFileFormat
        XLS
        XLSX
        Binary
        ExcelXml
    End Enum

End Namespace
