' Stand-in for GrapeCity SpreadGrid for WPF: HeaderAutoText (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum HeaderAutoText
        None
        Numbers
        Letters
        Blank
    End Enum

End Namespace
