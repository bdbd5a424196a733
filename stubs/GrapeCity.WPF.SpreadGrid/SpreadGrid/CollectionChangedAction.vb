' Stand-in for GrapeCity SpreadGrid for WPF: CollectionChangedAction (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum CollectionChangedAction
        Add
        Remove
        Replace
        Move
        Reset
    End Enum

End Namespace
