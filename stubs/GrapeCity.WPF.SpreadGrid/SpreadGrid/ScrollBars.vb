' Stand-in for GrapeCity SpreadGrid for WPF: ScrollBars (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ScrollBars
        None
        Horizontal
        Vertical
        Both
    End Enum

End Namespace
