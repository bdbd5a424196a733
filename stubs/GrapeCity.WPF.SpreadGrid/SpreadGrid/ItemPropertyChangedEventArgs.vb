' Stand-in for GrapeCity SpreadGrid for WPF: ItemPropertyChangedEventArgs, data of a grid event.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ItemPropertyChangedEventArgs
        Inherits EventArgs

        Public Sub New(item As Object, propertyName As String)
            Me.Item = item
            Me.PropertyName = propertyName
        End Sub

        Public Property Item As Object
        Public Property PropertyName As String

    End Class

End Namespace
