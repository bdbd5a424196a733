' Stand-in for GrapeCity SpreadGrid for WPF: ClipboardCopyOptions (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ClipboardCopyOptions
        None
        Value
        Style
        All
    End Enum

End Namespace
