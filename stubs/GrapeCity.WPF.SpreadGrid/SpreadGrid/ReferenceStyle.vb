' Stand-in for GrapeCity SpreadGrid for WPF: ReferenceStyle (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

End Namespace
