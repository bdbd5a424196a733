' Stand-in for Microsoft.Office.Interop.Excel: XlFixedFormatType (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFixedFormatType
        xlTypePDF = 0
        xlTypeXPS = 1
    End Enum

End Namespace
