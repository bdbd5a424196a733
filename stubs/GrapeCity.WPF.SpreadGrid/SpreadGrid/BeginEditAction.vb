' Stand-in for GrapeCity SpreadGrid for WPF: BeginEditAction (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum BeginEditAction
        Programmatic
        Keyboard
        Mouse
    End Enum

End Namespace
