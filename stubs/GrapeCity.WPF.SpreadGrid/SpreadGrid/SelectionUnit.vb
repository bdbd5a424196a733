' Stand-in for GrapeCity SpreadGrid for WPF: SelectionUnit (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SelectionUnit
        Cell
        Row
        FullRow
        Column
    End Enum

End Namespace
