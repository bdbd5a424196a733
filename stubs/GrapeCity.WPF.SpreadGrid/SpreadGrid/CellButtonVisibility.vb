' Stand-in for GrapeCity SpreadGrid for WPF: CellButtonVisibility (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellButtonVisibility
        Visible
        Collapsed
    End Enum

End Namespace
