' Stand-in for GrapeCity SpreadGrid for WPF: CellCommandParameter, the cell a grid command runs on (1-based positions).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CellCommandParameter

        Public Property RowPosition As Integer
        Public Property ColumnPosition As Integer

    End Class

End Namespace
