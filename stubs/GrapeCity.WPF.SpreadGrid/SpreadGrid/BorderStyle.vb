' Stand-in for GrapeCity SpreadGrid for WPF: BorderStyle (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum BorderStyle
        None
        FixedSingle
        Fixed3D
    End Enum

End Namespace
