' Stand-in for GrapeCity SpreadGrid for WPF: PrintHeader (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum PrintHeader
        Show
        Hide
    End Enum

End Namespace
