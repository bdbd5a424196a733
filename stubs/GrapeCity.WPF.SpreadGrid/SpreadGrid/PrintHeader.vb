' Stand-in for GrapeCity SpreadGrid for WPF: PrintHeader (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum PrintHeader
        Show
        Hide
        UseSpreadDefault
    End Enum

End Namespace
