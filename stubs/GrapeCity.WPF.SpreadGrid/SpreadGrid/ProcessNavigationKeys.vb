' Stand-in for GrapeCity SpreadGrid for WPF: ProcessNavigationKeys (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ProcessNavigationKeys
        [Default]
        [On]
        Off
    End Enum

End Namespace
