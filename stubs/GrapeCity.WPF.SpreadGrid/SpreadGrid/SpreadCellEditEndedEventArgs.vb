' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCellEditEndedEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCellEditEndedEventArgs
        Inherits EventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property EditAction As SpreadEditAction

    End Class

End Namespace
