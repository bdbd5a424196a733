' Stand-in for FarPoint Spread for Windows Forms: ExcelOpenFlags, options of FpSpread.OpenExcel (flags).
Namespace FarPoint.Excel

    <Flags>
    Public Enum ExcelOpenFlags
        NoFlagsSet = 0
        DataOnly = 1
    End Enum

End Namespace
