' Stand-in for GrapeCity SpreadGrid for WPF: SelectionMode (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SelectionMode
        [Single]
        MultiRange
        ExtendedMulti
    End Enum

End Namespace
