' Stand-in for Microsoft.Office.Interop.Excel: XlLineStyle (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDot = -4118
        xlLineStyleNone = -4142
    End Enum

End Namespace
