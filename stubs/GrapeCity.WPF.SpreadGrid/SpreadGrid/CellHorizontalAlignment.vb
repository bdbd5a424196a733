' Stand-in for GrapeCity SpreadGrid for WPF: CellHorizontalAlignment (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

End Namespace
