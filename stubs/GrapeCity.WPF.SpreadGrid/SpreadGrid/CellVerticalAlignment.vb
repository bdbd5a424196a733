' Stand-in for GrapeCity SpreadGrid for WPF: CellVerticalAlignment (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellVerticalAlignment
        Top
        Center
        Bottom
    End Enum

End Namespace
