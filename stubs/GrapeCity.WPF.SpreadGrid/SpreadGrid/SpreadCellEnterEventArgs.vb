' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCellEnterEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCellEnterEventArgs
        Inherits EventArgs

        Public Sub New(row As Integer, column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub

        Public Property Row As Integer
        Public Property Column As Integer

    End Class

End Namespace
