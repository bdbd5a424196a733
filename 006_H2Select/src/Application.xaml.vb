''' <summary>
''' WPF application class that adds no members of its own.
''' </summary>
Class Application

End Class
