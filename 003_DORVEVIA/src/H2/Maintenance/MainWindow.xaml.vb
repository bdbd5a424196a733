' When loaded, the window creates an XML document and a Contact1 element, then calls Save on the
' document.
Namespace H2.Maintenance
Public Class MainWindow

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim xmlDoc As New XDocument()
        Dim contact As New XElement("Contact1")
        contact.Add()
        xmlDoc.Save("")
    End Sub

End Class
End Namespace
