' Stand-in for GrapeCity SpreadGrid for WPF: DragMode (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum DragMode
        None
        NoDragging
        Move
        Both
        AllConditions
    End Enum

End Namespace
