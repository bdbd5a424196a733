' Stand-in for Microsoft.Office.Interop.Excel: XlBuiltInDialog (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlBuiltInDialog
        xlDialogPrint = 8
    End Enum

End Namespace
