' Stand-in for GrapeCity SpreadGrid for WPF: DataField, where a column takes its cell values from.
Namespace GrapeCity.Windows.SpreadGrid

    Public MustInherit Class DataField

    End Class

End Namespace
