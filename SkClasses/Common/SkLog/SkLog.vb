Imports System.Diagnostics
Imports System.Text

Namespace SkClasses.Common.SkLog

    ''' <summary>Event IDs the programs log under (EventID.Exception where an exception is caught).</summary>
    Public Enum EventID As Integer
        Message = 1
        Exception = 2
        計算 = 3
    End Enum

    ''' <summary>Holder of the event IDs, written EventLogID.EventID.Message by the callers.</summary>
    Public Class EventLogID
        Public Enum EventID As Integer
            Message = SkLog.EventID.Message
            Exception = SkLog.EventID.Exception
            計算 = SkLog.EventID.計算
        End Enum
    End Class

    ''' <summary>States a log entry reports.</summary>
    Public Enum LogStatus As Integer
        Normal = 0
        ErrOccurEvent = 9
    End Enum

    ''' <summary>
    ''' Writes to the Windows event log under the program's name (or strSource). Where the log can't be
    ''' written (no right to create the source, no event log on this system) the entry goes to Trace instead.
    ''' </summary>
    Public Class SKEventLog

        Public Enum EventID As Integer
            Message = SkLog.EventID.Message
            Exception = SkLog.EventID.Exception
            計算 = SkLog.EventID.計算
        End Enum

        ''' <summary>The source entries are written under; the process name when empty.</summary>
        Public Property strSource As String = ""

        Public Function WriteEntry(ByVal strMessage As String,
                                   Optional ByVal intType As EventLogEntryType = EventLogEntryType.Information,
                                   Optional ByVal intEventID As Integer = 0,
                                   Optional ByVal shtCategory As Short? = Nothing,
                                   Optional ByVal strSourceName As String = Nothing,
                                   Optional ByVal strLogName As String = Nothing) As Boolean
            Dim source As String = If(Not String.IsNullOrEmpty(strSourceName), strSourceName,
                                      If(Not String.IsNullOrEmpty(Me.strSource), Me.strSource, Process.GetCurrentProcess.ProcessName))
            Try
                If Not String.IsNullOrEmpty(strLogName) AndAlso Not EventLog.SourceExists(source) Then
                    EventLog.CreateEventSource(source, strLogName)
                End If
                EventLog.WriteEntry(source, If(strMessage, ""), intType, intEventID, If(shtCategory, 0S))
                Return True
            Catch ex As Exception
                Trace.WriteLine(String.Format("{0} {1} {2} {3}: {4}", Date.Now.ToString("yyyy/MM/dd HH:mm:ss"), source, intType, intEventID, strMessage))
                Return False
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Appends lines "HH:mm:ss,type,id,caller,message" to the text file strLogFile (its folder is made when
    ''' missing), in textEncoding (UTF-8 unless set). A failure to write returns False and is not thrown.
    ''' </summary>
    Public Class SKFileLog

        Public Enum MsgNum As Integer
            Normal = 0
            BugCode = 99
        End Enum

        Public Property strLogFile As String = ""
        Public Property textEncoding As Encoding = Encoding.UTF8

        Private Shared ReadOnly _lock As New Object

        Public Function Append(ByVal strMessage As String,
                               Optional ByVal intType As EventLogEntryType = EventLogEntryType.Error,
                               Optional ByVal intLogID As Integer = 0) As Boolean
            Return Write(strMessage, intType, intLogID, New StackFrame(1).GetMethod())
        End Function

        ''' <summary>As Append, with the process's working set (bytes) added to the message.</summary>
        Public Function AppendWithMemoryWorkingSet64(ByVal strMessage As String,
                                                     Optional ByVal intType As EventLogEntryType = EventLogEntryType.Information,
                                                     Optional ByVal intLogID As Integer = 0) As Boolean
            Dim ws As Long
            Using p As Process = Process.GetCurrentProcess
                ws = p.WorkingSet64
            End Using
            Return Write(strMessage & " WorkingSet64=" & ws.ToString("#,0"), intType, intLogID, New StackFrame(1).GetMethod())
        End Function

        ''' <summary>Logs the exception's message, with its stack trace when blnStackTrace is True.</summary>
        Public Function AppendWithException(ByVal ex As Exception, Optional ByVal blnStackTrace As Boolean = False,
                                            Optional ByVal intType As EventLogEntryType = EventLogEntryType.Error,
                                            Optional ByVal intLogID As Object = Nothing) As Boolean
            If ex Is Nothing Then Return False
            Dim msg As String = ex.GetType.Name & ": " & ex.Message
            If blnStackTrace Then msg &= vbCrLf & ex.StackTrace
            Dim id As Integer = If(intLogID Is Nothing OrElse Not IsNumeric(intLogID), 0, CInt(intLogID))
            Return Write(msg, intType, id, New StackFrame(1).GetMethod())
        End Function

        Private Function Write(ByVal strMessage As String, ByVal intType As EventLogEntryType, ByVal intLogID As Integer,
                               ByVal caller As Reflection.MethodBase) As Boolean
            Try
                If String.IsNullOrEmpty(Me.strLogFile) Then Return False
                Dim dir As String = IO.Path.GetDirectoryName(Me.strLogFile)
                If Not String.IsNullOrEmpty(dir) AndAlso Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
                Dim line As String = String.Join(",", Date.Now.ToString("HH:mm:ss"), intType.ToString, intLogID.ToString,
                                                 If(caller Is Nothing, "", caller.Name), strMessage) & Environment.NewLine
                SyncLock _lock
                    IO.File.AppendAllText(Me.strLogFile, line, If(Me.textEncoding, Encoding.UTF8))
                End SyncLock
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

    ''' <summary>Shows a message to the user with the icon of its entry type (Error, Warning, Information).</summary>
    Public Class SKMessageLog

        Public Property strCaption As String = ""

        Public Function Show(ByVal strMessage As String,
                             Optional ByVal intType As EventLogEntryType = EventLogEntryType.Information,
                             Optional ByVal intEventID As Integer = 0) As MessageBoxResult
            Dim icon As MessageBoxImage
            Select Case intType
                Case EventLogEntryType.Error, EventLogEntryType.FailureAudit
                    icon = MessageBoxImage.Error
                Case EventLogEntryType.Warning
                    icon = MessageBoxImage.Warning
                Case Else
                    icon = MessageBoxImage.Information
            End Select
            Dim caption As String = If(String.IsNullOrEmpty(strCaption), Process.GetCurrentProcess.ProcessName, strCaption)
            If intEventID <> 0 Then caption &= " (" & intEventID.ToString & ")"
            Return MessageBox.Show(strMessage, caption, MessageBoxButton.OK, icon)
        End Function

    End Class

End Namespace
