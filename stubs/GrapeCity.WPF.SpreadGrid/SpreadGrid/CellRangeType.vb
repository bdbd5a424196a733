' Stand-in for GrapeCity SpreadGrid for WPF: CellRangeType (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellRangeType
        Cells
        Rows
        Columns
        RowRange = Rows
    End Enum

End Namespace
