Namespace SkClasses.Model

    ''' <summary>Keeps DataTables aside as XML files (to put them back after a cancelled edit).</summary>
    Public Class DataManager

        ''' <summary>The file a table is kept in: %TEMP%\&lt;name&gt;.xml.</summary>
        Public Function DataTable_XmlFilePath(ByVal strName As String) As String
            Return IO.Path.Combine(IO.Path.GetTempPath, strName & ".xml")
        End Function

        ''' <summary>Writes the table (with its schema) to the XML file named strName.</summary>
        Public Function DataTable_WriteXml_XmlFile(ByVal dt As DataTable, ByVal strName As String) As Boolean
            Try
                dt.WriteXml(DataTable_XmlFilePath(strName), XmlWriteMode.WriteSchema)
                Return True
            Catch ex As IO.IOException
                Return False
            End Try
        End Function

        ''' <summary>Replaces the table's rows with those kept in the XML file named strName; False when there is none.</summary>
        Public Function DataTable_ReadXml_XmlFile(ByVal dt As DataTable, ByVal strName As String) As Boolean
            Dim path As String = DataTable_XmlFilePath(strName)
            If Not IO.File.Exists(path) Then Return False
            Dim kept As DataTable = dt.Clone
            kept.ReadXml(path)
            dt.Clear()
            dt.Merge(kept)
            Return True
        End Function

    End Class

End Namespace
