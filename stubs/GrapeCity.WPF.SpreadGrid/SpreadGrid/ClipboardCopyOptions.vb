' Stand-in for GrapeCity SpreadGrid for WPF: ClipboardCopyOptions (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ClipboardCopyOptions
        None
        All
        AllColumns
        ExcludeRowHeader
        NoColumnHeaders
        Value
        Style
    End Enum

End Namespace
