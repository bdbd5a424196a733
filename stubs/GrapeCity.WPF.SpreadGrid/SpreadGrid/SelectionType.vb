' Stand-in for GrapeCity SpreadGrid for WPF: SelectionType (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SelectionType
        Cell
        Row
        Column
        All
    End Enum

End Namespace
