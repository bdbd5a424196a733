' Stand-in for GrapeCity SpreadGrid for WPF: SpreadEditAction (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadEditAction
        Commit
        Cancel
    End Enum

End Namespace
