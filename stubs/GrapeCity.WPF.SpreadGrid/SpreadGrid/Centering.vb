' Stand-in for GrapeCity SpreadGrid for WPF: Centering (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum Centering
        None
        Horizontal
        Vertical
        Both
    End Enum

End Namespace
