' Stand-in for Microsoft.Office.Interop.Excel: XlDeleteShiftDirection (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum

End Namespace
