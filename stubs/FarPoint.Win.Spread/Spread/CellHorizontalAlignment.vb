' Stand-in for FarPoint Spread for Windows Forms: CellHorizontalAlignment (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum

End Namespace
