' Stand-in for FarPoint Spread for Windows Forms: Centering (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum Centering
        None
        Horizontal
        Vertical
        Both
    End Enum

End Namespace
