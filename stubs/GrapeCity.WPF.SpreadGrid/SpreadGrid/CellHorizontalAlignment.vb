' Stand-in for GrapeCity SpreadGrid for WPF: CellHorizontalAlignment (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
        Stretch
    End Enum

End Namespace
