' Stand-in for GrapeCity SpreadGrid for WPF: SpreadSortDescription, a sort key of the grid (kept as given).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadSortDescription

        Public Property ColumnName As String
        Public Property PropertyName As String
        Public Property Direction As System.ComponentModel.ListSortDirection

    End Class

End Namespace
