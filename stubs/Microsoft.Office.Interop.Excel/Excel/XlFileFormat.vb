' Stand-in for Microsoft.Office.Interop.Excel: XlFileFormat (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlExcel5 = 39
        xlExcel9795 = 43
        xlExcel8 = 56
        xlOpenXMLWorkbook = 51
    End Enum

End Namespace
