' Stand-in for GrapeCity SpreadGrid for WPF: SelectionPolicy (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SelectionPolicy
        [Single]
        Range
        MultiRange
    End Enum

End Namespace
