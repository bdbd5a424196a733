' Stand-in for GrapeCity SpreadGrid for WPF: BorderLineStyle (enumeration).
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
        Double
        Hair
    End Enum

End Namespace
