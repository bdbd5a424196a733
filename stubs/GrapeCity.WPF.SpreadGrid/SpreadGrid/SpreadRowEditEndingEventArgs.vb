' Stand-in for GrapeCity SpreadGrid for WPF: SpreadRowEditEndingEventArgs, data of the RowEditEnding event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadRowEditEndingEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(row As Integer)
            Me.Row = row
        End Sub

        Public Property Row As Integer
        Public Property EditAction As SpreadEditAction

    End Class

End Namespace
