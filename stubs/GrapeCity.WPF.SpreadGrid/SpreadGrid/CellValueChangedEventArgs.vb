' Stand-in for GrapeCity SpreadGrid for WPF: CellValueChangedEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CellValueChangedEventArgs
        Inherits EventArgs

        Public Sub New(row As Integer, column As Integer)
            Me.CellPosition = New CellPosition(row, column)
            Me.Row = row
            Me.Column = column
        End Sub

        Public Property OldValue As Object
        Public Property NewValue As Object
        Public Property Row As Integer
        Public Property Column As Integer

        Public Property CellPosition As CellPosition

    End Class

End Namespace
