' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCellBeginEditEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCellBeginEditEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(cellPosition As CellPosition)
            Me.CellPosition = cellPosition
        End Sub

        Public Property CellPosition As CellPosition

        Public Property BeginEditAction As BeginEditAction
        Public Property EditCaretPosition As Integer
        Public Property ProcessNavigationKeys As Boolean

    End Class

End Namespace
