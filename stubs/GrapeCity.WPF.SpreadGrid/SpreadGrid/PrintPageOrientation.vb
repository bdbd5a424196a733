' Stand-in for GrapeCity SpreadGrid for WPF: PrintPageOrientation (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum PrintPageOrientation
        Auto
        Portrait
        Landscape
    End Enum

End Namespace
