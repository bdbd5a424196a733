' Stand-in for GrapeCity SpreadGrid for WPF: EditCaretPosition (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum EditCaretPosition
        [Default]
        TextStart
        TextEnd
        SelectAll
    End Enum

End Namespace
