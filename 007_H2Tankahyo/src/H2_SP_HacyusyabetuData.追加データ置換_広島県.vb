' Empties the caller's string for this variant of the additional-data replacement step and returns
' True, returning False only if an exception occurs.
Option Explicit On

Imports System.Data.SqlClient
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports H2.Kihon.kihonClass
Imports H2.Sekisan.sekisanClass

Partial Public Class H2_SP_HacyusyabetuData

#Region "追加データ置換"
    ''' <summary>
    ''' Because strData is ByRef, the caller's own variable becomes empty, so its previous text is
    ''' discarded rather than replaced.
    ''' </summary>
    Private Function 追加データ置換_広島県(ByRef strData As String) As Boolean
        Try

            '**************************************************
            '暫定：
            ' ”広島県の”追加データ置換処理は
            ' 設定されていないが、過去データで対応しているため、
            ' 今後は置換処理が行われないように..
            '**************************************************
            strData = ""

            Return True

        Catch ex As Exception
            ' A failure is logged as a warning to both logs before False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region

End Class
