' Stand-in for GrapeCity SpreadGrid for WPF: VerticalPosition (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum VerticalPosition
        Top
        Center
        Bottom
        Nearest
    End Enum

End Namespace
