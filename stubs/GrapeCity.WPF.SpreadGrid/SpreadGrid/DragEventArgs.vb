' Stand-in for GrapeCity SpreadGrid for WPF: DragEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DragEventArgs
        Inherits RoutedEventArgs

        Public Property Data As IDataObject

        Public Function GetPosition(relativeTo As IInputElement) As Point
            Return New Point()
        End Function

    End Class

End Namespace
