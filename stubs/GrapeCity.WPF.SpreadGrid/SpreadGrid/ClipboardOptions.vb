' Stand-in for GrapeCity SpreadGrid for WPF: ClipboardOptions (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ClipboardOptions
        None
    End Enum

End Namespace
