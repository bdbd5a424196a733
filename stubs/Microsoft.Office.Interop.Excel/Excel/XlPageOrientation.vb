' Stand-in for Microsoft.Office.Interop.Excel: XlPageOrientation (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

End Namespace
