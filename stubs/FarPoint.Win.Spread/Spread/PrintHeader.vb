' Stand-in for FarPoint Spread for Windows Forms: PrintHeader (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum PrintHeader
        UseSpreadDefault
        Show
        Hide
    End Enum

End Namespace
