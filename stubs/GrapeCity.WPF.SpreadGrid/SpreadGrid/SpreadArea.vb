' Stand-in for GrapeCity SpreadGrid for WPF: SpreadArea (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadArea
        None
        Cell
        Cells
        ColumnHeader
        RowHeader
        TopLeft
    End Enum

End Namespace
