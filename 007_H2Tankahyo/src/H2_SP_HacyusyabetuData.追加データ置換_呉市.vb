' Hands the caller an empty replacement string through ByRef and returns True, or logs any
' exception and returns False.
Option Strict On

Imports System.Data.Common
Imports Microsoft.Office.Interop.Excel
Imports SkClasses.Common.SkMath
Imports System.Math

Imports GrapeCity.Documents.Excel
Imports SkClasses.WPF
Imports SkClasses
Imports SkClasses.Common

Partial Public Class H2_SP_HacyusyabetuData




    Private Function 追加データ置換_呉市(ByRef strData As String) As Boolean

        Try

            ' Clears the caller's variable, so no replacement text is produced.
            strData = ""

            Return True

        Catch ex As Exception
            ' An exception is logged as a warning with ID 1 to both the event log and the file
            ' log.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function


End Class
