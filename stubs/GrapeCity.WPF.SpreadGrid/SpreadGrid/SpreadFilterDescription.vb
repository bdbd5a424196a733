' Stand-in for GrapeCity SpreadGrid for WPF: SpreadFilterDescription, a row filter of the grid (kept as given).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadFilterDescription

        Public Property ColumnName As String
        Public ReadOnly Property Conditions As New List(Of ConditionBase)
        Public Property PropertyName As String

    End Class

End Namespace
