' Stand-in for Microsoft.Office.Interop.Excel: Constants (enumeration; Excel's values for the members the code names).
Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlLeft = -4131
        xlTop = -4160
        xlNone = -4142
        xlCenter = -4108
        xlRight = -4152
        xlBottom = -4107
    End Enum

End Namespace
