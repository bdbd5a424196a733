' Supplies this class's replacement text for the added data, which is always an empty string, and
' returns True on success.
Option Explicit On

Imports SkClasses.Common.NumericExtensions
Imports SkClasses.Common.StringExtensions

''' <summary>
''' 工事データクラス(追加データ:発注者、出来形管理書)
''' クラス内のソースコードは、工事データクラスの一部です。
''' </summary>
''' <remarks></remarks>
Partial Public Class H2_SP_HacyusyabetuData

    ''' <summary>
    ''' 追加データ(建設物価調査会)の置換
    ''' </summary>
    ''' <returns>True:正常,False:異常</returns>
    ''' <remarks></remarks>
    Private Function 追加データ置換_建設物価調査会(ByRef strData As String) As Boolean
        Try

            ' Overwrites the caller's ByRef string, whatever it held before.
            strData = ""

            Return True

        Catch ex As Exception
            ' Writes the exception message as a warning with event ID 1 to both the event log and
            ' the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing) : myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

End Class
