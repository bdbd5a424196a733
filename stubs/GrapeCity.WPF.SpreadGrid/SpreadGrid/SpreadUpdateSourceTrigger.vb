' Stand-in for GrapeCity SpreadGrid for WPF: SpreadUpdateSourceTrigger (enumeration).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadUpdateSourceTrigger
        Default
        PropertyChanged
        LostFocus
        Explicit
    End Enum

End Namespace
