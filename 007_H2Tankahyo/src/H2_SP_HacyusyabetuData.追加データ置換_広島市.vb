' Empties the caller's string through ByRef and returns True; if an exception occurs, it logs a
' warning and returns False.
Partial Public Class H2_SP_HacyusyabetuData
    Private Function 追加データ置換_広島市(ByRef strData As String) As Boolean
        Try
            strData = ""

            Return True
        Catch ex As Exception
            ' The message goes to both the event log and the file log, each with ID 1.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class
