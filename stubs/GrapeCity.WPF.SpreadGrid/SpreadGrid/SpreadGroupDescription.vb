' Stand-in for GrapeCity SpreadGrid for WPF: SpreadGroupDescription, a grouping of the grid's rows (kept as given).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadGroupDescription

        Public Property ColumnName As String
        Public Property ColumnIndex As Integer = -1
        Public Property PropertyName As String

    End Class

End Namespace
