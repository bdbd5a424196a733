' Stand-in for GrapeCity SpreadGrid for WPF: SpreadBeginEditAction (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadBeginEditAction
        Programmatic
        Key
        ShowEditor
        Mouse
    End Enum

End Namespace
