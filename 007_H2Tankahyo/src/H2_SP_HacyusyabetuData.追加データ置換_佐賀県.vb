' Handles the additional data for Saga Prefecture by emptying the caller's string in place and
' returning True, or False if an exception occurs.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports H2.Tankahyo.H2_SP_HacyusyabetuData
Imports SkClasses.WPF.Calculator
Imports SkClasses.Common.SkCommon
Imports SkClasses.Common.SkLog

Partial Public Class H2_SP_HacyusyabetuData


#Region "Add Dataによる発注者による対応箇所"

    ''' <summary>
    ''' 追加データ処理(佐賀県対応)
    ''' </summary>
    ''' <param name="strData">追加データ</param>
    ''' <returns></returns>
    Private Function 追加データ置換_佐賀県(ByRef strData As String) As Boolean
        Try
            ' Because the parameter is ByRef, the caller's variable is overwritten with an empty
            ' string, whatever it held before.
            strData = ""  '佐賀県(なにもしない)

            Return True
        Catch ex As Exception
            ' Any exception is written as a warning to both the event log and the file log before
            ' returning False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try
    End Function

#End Region

End Class
