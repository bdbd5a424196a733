' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCellBeginEditEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCellBeginEditEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property BeginEditAction As SpreadBeginEditAction
        Public Property EditCaretPosition As EditCaretPosition
        Public Property ProcessNavigationKeys As ProcessNavigationKeys

    End Class

End Namespace
