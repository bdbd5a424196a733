' Stand-in for FarPoint Spread for Windows Forms: PrintType (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum PrintType
        All
        CellRange
        CurrentPage
        PageRange
    End Enum

End Namespace
