' Stand-in for FarPoint Spread for Windows Forms: PrintOrientation (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum PrintOrientation
        Auto
        Portrait
        Landscape
    End Enum

End Namespace
