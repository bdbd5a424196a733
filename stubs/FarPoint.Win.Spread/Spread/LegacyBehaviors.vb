' Stand-in for FarPoint Spread for Windows Forms: LegacyBehaviors (enumeration; members as the project's code names them).
Namespace FarPoint.Win.Spread

    Public Enum LegacyBehaviors
        None
        All
    End Enum

End Namespace
