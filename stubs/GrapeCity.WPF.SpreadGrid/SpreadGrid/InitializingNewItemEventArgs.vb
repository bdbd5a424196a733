' Stand-in for GrapeCity SpreadGrid for WPF: InitializingNewItemEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class InitializingNewItemEventArgs
        Inherits EventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property NewItem As Object

    End Class

End Namespace
