' Stand-in for FarPoint Spread for Windows Forms: CellVerticalAlignment (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
    End Enum

End Namespace
