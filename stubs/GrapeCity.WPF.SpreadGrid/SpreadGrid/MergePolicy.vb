' Stand-in for GrapeCity SpreadGrid for WPF: MergePolicy (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum MergePolicy
        None
        Always
        Restricted
    End Enum

End Namespace
