' Plain data holder for one file's name, path, description, state, date-typed version and size.
Namespace DORVEVIA.Maintenance
Friend Class H2_ListAccdb_Data
    Public Property FileName As String
    Public Property FilePath As String
    Public Property description As String
    Public Property state As String
    Public Property version As Date
    Public Property FileSize As Long
End Class
End Namespace
