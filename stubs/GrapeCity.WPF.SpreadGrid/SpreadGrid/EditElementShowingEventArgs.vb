' Stand-in for GrapeCity SpreadGrid for WPF: EditElementShowingEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class EditElementShowingEventArgs
        Inherits EventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property EditElement As FrameworkElement

    End Class

End Namespace
