Namespace H2Classes.Model
    Partial Public Class DataManager_Hyoujyun
        ''' <summary>
        ''' The 処分費 (disposal cost) unit prices: the T116 details whose hierarchy (T114, parent L002 = L001) is named
        ''' with 処分費 (M010), as one table of a new DataSet (006 CreateAI用単価情報 writes them to the AI file).
        ''' An empty DataSet when the tables cannot be read.
        ''' </summary>
        Public Function T114_T116_Fill_処分費() As DataSet
            Dim result As New DataSet
            Dim ds As New DataSet_Hyoujyun
            If Not T114_Fill(ds) OrElse Not T116_Fill(ds) Then Return result
            Dim nameCol As String = Col(ds.T114, "M010")
            Dim idCol As String = Col(ds.T114, "L001")
            Dim parentCol As String = Col(ds.T116, "L002")
            Dim ids As New HashSet(Of String)
            For Each r As DataRow In ds.T114.Rows
                If Not r.IsNull(nameCol) AndAlso CStr(r(nameCol)).Contains("処分費") Then ids.Add(CStr(r(idCol)))
            Next
            Dim t As DataTable = ds.T116.Clone
            For Each r As DataRow In ds.T116.Rows
                If Not r.IsNull(parentCol) AndAlso ids.Contains(CStr(r(parentCol))) Then t.ImportRow(r)
            Next
            result.Tables.Add(t)
            Return result
        End Function
    End Class
End Namespace
