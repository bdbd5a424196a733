' Stand-in for GrapeCity SpreadGrid for WPF: CellType, the base of the cell types a column or cell shows.
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class CellType
        Inherits DependencyObject

        Public Property IsReadOnly As Boolean

    End Class

End Namespace
