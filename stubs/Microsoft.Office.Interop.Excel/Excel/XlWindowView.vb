' Stand-in for Microsoft.Office.Interop.Excel: XlWindowView (enumeration; Excel's values).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlWindowView
        xlNormalView = 1
        xlPageBreakPreview = 2
        xlPageLayoutView = 3
    End Enum

End Namespace
