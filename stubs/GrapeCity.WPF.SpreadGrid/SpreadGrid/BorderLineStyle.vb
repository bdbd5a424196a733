' Stand-in for GrapeCity SpreadGrid for WPF: BorderLineStyle (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum BorderLineStyle
        None
        Thin
        Medium
        Thick
        Dashed
        Dotted
        Dot
        DoubleDash
        [Double]
        Hair
        DashDotDot
        Solid
    End Enum

End Namespace
