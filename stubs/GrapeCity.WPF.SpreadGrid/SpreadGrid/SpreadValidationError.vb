' Stand-in for GrapeCity SpreadGrid for WPF: one failed cell validation found by GcSpreadGrid.ValidateAll.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadValidationError

        Public Sub New(rowIndex As Integer, columnIndex As Integer, errorContent As Object)
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
            Me.ErrorContent = errorContent
        End Sub

        Public Property RowIndex As Integer
        Public Property ColumnIndex As Integer
        Public Property ErrorContent As Object

    End Class

End Namespace
