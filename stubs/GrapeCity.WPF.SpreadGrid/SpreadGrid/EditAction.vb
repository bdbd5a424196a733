' Stand-in for GrapeCity SpreadGrid for WPF: EditAction (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum EditAction
        None
        Key
        ShowEditor
        Mouse
    End Enum

End Namespace
