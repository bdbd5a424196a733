' Builds the extra data text from the settings dictionary into the ByRef string and returns True,
' or logs any exception as a warning and returns False.
Partial Public Class H2_SP_HacyusyabetuData

    ''' <summary>
    ''' 追加データ置換（標準）
    ''' </summary>
    Public Function 追加データ置換_標準(ByRef strData As String,
                            ByVal dic設定 As System.Collections.Generic.Dictionary(Of String, Object)) As Boolean
        Try
            ' Cleared first, so a turned-off flag leaves an empty string.
            strData = ""
            ' A missing key throws and returns False; the appended record starts with a line
            ' break.
            If dic設定("鉄筋工補正自動設定機能使用フラグ").contains("する") = True Then
                strData = strData + vbCrLf + "B0K00231-810010-00[,]t[,]D096050510000000000000[,]t[,]鉄筋工"
            End If

            Return True
        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

End Class
