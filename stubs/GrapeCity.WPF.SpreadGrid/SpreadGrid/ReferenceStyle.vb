' Stand-in for GrapeCity SpreadGrid for WPF: ReferenceStyle (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

End Namespace
