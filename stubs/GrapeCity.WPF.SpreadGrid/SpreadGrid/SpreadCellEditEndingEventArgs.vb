' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCellEditEndingEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCellEditEndingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property EditAction As SpreadEditAction
        Public Property EditElement As FrameworkElement

    End Class

End Namespace
