' Stand-in for GrapeCity SpreadGrid for WPF: SelectionType (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SelectionType
        [New]
        Add
        Cell
        Row
        Column
        DotOnActiveCell
        Replace
        RowRange
        Normal
        All
    End Enum

End Namespace
