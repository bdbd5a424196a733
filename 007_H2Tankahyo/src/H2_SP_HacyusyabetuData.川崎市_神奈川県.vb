' Supplies fixed text for each region to the caller through a ByRef string. Each function
' overwrites the argument and returns True when it finishes. On an exception it writes the message
' as a warning to both myEventlog and myFilelog and returns False. Records are separated by
' vbNewLine and their fields by the literal "[,]".
Option Strict Off
Imports SkClasses.Common.SkLog

Partial Public Class H2_SP_HacyusyabetuData

#Region "岡山県"
    Private Function 追加データ置換_岡山県(ByRef strData As String) As Boolean
        Try
            ' The caller gets an empty string with True, so this region adds no extra data and any
            ' text passed in is discarded.
            strData = ""
            Return True
        Catch ex As Exception
            ' The exception message is logged as a warning with event ID 1 to both logs before
            ' False reports the failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

#Region "川崎市"
    Private Function 基準単価_川崎市(ByRef strData As String) As Boolean
        Try
            ' strData is ByRef and may arrive holding the caller's text, so it is cleared before
            ' the four records are appended.
            strData = ""
            ' Each record has 11 "[,]"-separated fields, and the eighth is empty. A block's
            ' per-piece and per-metre rows differ only in their first, second, fourth and fifth
            ' fields.
            strData = strData & "KZ019100[,]D011050100350000000000[,]地先境界ブロック　Ａ種（１２０×１２０×６００）[,]個[,]395[,]390[,]400[,][,]39[,]4[,]3"
            strData = strData & vbNewLine & "KZ0191001[,]D099000000016000000000[,]地先境界ブロック　Ａ種（１２０×１２０×６００）[,]ｍ[,]651[,]390[,]400[,][,]39[,]4[,]3"
            strData = strData & vbNewLine & "KZ021300[,]D011050100150000000000[,]歩車道境界ブロック　B種（１８０/２０５×２５０×６００）[,]個[,]1130[,]1110[,]1160[,][,]111[,]116[,]3"
            strData = strData & vbNewLine & "KZ0213001[,]D099000000014000000000[,]歩車道境界ブロック　B種（１８０/２０５×２５０×６００）[,]m[,]1870[,]1110[,]1160[,][,]111[,]116[,]3"
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 追加データ置換_川崎市(ByRef strData As String) As Boolean
        Try
            strData = ""
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region

#Region "神奈川県"
    Private Function 基準単価_神奈川県(ByRef strData As String) As Boolean
        Try
            strData = ""
            ' Every record here is prefixed with vbNewLine, so unlike the 川崎市 result this string
            ' starts with an empty line.
            strData = strData & vbNewLine & "KZ019100[,]D011050100350000000000[,]地先境界ブロック　Ａ種（１２０×１２０×６００）[,]個[,]395[,]390[,]400[,][,]39[,]4[,]3"
            strData = strData & vbNewLine & "KZ0191001[,]D099000000016000000000[,]地先境界ブロック　Ａ種（１２０×１２０×６００）[,]ｍ[,]651[,]390[,]400[,][,]39[,]4[,]3"
            strData = strData & vbNewLine & "KZ021300[,]D011050100150000000000[,]歩車道境界ブロック　B種（１８０/２０５×２５０×６００）[,]個[,]1130[,]1110[,]1160[,][,]111[,]116[,]3"
            strData = strData & vbNewLine & "KZ0213001[,]D099000000014000000000[,]歩車道境界ブロック　B種（１８０/２０５×２５０×６００）[,]m[,]1870[,]1110[,]1160[,][,]111[,]116[,]3"

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    Private Function 追加データ置換_神奈川県(ByRef strData As String) As Boolean
        Try
            strData = ""
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region
End Class
