' Stand-in for GrapeCity SpreadGrid for WPF: CellValidator, the base of a cell's value validation.
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class CellValidator

    End Class

End Namespace
