' Stand-in for FarPoint Spread for Windows Forms: ExcelSaveFlags, options of FpSpread.SaveExcel (flags).
Namespace FarPoint.Excel

    <Flags>
    Public Enum ExcelSaveFlags
        NoFlagsSet = 0
        SaveCustomColumnHeaders = 1
        SaveAsFiltered = 2
        UseOOXMLFormat = 4
    End Enum

End Namespace
