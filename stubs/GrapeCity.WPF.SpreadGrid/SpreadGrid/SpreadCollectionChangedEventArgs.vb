' Stand-in for GrapeCity SpreadGrid for WPF: SpreadCollectionChangedEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadCollectionChangedEventArgs
        Inherits EventArgs

        Public Sub New(action As System.Collections.Specialized.NotifyCollectionChangedAction)
            Me.Action = action
        End Sub

        Public Sub New(action As System.Collections.Specialized.NotifyCollectionChangedAction, newStartingIndex As Integer, oldStartingIndex As Integer, count As Integer)
            Me.Action = action
            Me.NewStartingIndex = newStartingIndex
            Me.OldStartingIndex = oldStartingIndex
            Me.Count = count
        End Sub

        Public Property Action As System.Collections.Specialized.NotifyCollectionChangedAction
        Public Property NewStartingIndex As Integer = -1
        Public Property OldStartingIndex As Integer = -1
        Public Property Count As Integer

    End Class

End Namespace
