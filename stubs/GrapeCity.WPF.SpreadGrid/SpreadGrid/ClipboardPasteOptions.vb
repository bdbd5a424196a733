' Stand-in for GrapeCity SpreadGrid for WPF: ClipboardPasteOptions (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ClipboardPasteOptions
        None
        All
        AllColumns
        ExcludeRowHeader
        NoColumnHeaders
        Values
    End Enum

End Namespace
