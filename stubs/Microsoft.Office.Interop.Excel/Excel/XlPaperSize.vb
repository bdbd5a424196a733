' Stand-in for Microsoft.Office.Interop.Excel: XlPaperSize (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPaperSize
        xlPaperA3 = 8
        xlPaperA4 = 9
        xlPaperB4 = 12
    End Enum

End Namespace
