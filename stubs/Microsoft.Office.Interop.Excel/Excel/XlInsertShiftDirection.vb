' Stand-in for Microsoft.Office.Interop.Excel: XlInsertShiftDirection (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

End Namespace
