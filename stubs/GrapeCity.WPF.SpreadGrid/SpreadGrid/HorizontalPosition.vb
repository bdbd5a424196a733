' Stand-in for GrapeCity SpreadGrid for WPF: HorizontalPosition (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum HorizontalPosition
        Left
        Center
        Right
        Nearest
    End Enum

End Namespace
