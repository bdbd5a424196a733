' Stand-in for GrapeCity SpreadGrid for WPF: CellButtonVisibility (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CellButtonVisibility
        Visible
        Collapsed
        Hidden
        Always
        Never
        NotShown
        OnMouseOver
        ShowAlways
        ShowForCurrentCell
        HiddenEditing
        VisibleEditing
        WhenNotEmpty
    End Enum

End Namespace
