' Stand-in for GrapeCity SpreadGrid for WPF: SpreadUpdateSourceTrigger (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum SpreadUpdateSourceTrigger
        [Default]
        PropertyChanged
        LostFocus
        Explicit
        Immediate
    End Enum

End Namespace
