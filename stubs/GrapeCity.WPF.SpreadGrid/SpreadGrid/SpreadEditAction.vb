' Stand-in for GrapeCity SpreadGrid for WPF: SpreadEditAction (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadEditAction
        None
        Commit
        Cancel
    End Enum

End Namespace
