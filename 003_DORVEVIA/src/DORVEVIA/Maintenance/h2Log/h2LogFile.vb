' Appends one line per call to the file named in strLogFile, formatted as time, calling method
' name and message separated by commas. Append returns True on success, or False if writing
' throws.
Imports System.Diagnostics
Imports System.Reflection
Imports System.Text

Namespace DORVEVIA.Maintenance.h2Log
Public Class h2LogFile
    Property strLogFile As String

    Public Function Append(strMessage As String, Optional intType As EventLogEntryType = EventLogEntryType.Error, Optional intLogID As Integer = 0) As Boolean
        Try
            ' StackFrame(1) skips Append's own frame, so the name recorded is that of the method
            ' that called Append.
            IO.File.AppendAllText(Me.strLogFile, Date.Now.ToString("HH:mm:ss") & "," & New StackFrame(1).GetMethod().Name & "," & strMessage & Environment.NewLine, Encoding.UTF8)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
