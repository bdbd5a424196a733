' Stand-in for Microsoft.Office.Interop.Excel: XlFixedFormatQuality (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFixedFormatQuality
        xlQualityStandard = 0
        xlQualityMinimum = 1
    End Enum

End Namespace
