' Sets up an event log and a daily file log and reads a registry name from ct.ini, which sits
' beside the executable. The constructor creates both loggers and sets the file log path first, so
' the loggers exist before Application_Startup runs. Application_Startup must then be called
' explicitly. It publishes the two loggers in Application.Current.Properties under "eventlog" and
' "filelog", rebuilds the log path and loads Registry_Name. IsStartupComplete becomes True only
' when none of these steps throws.
Imports System.Diagnostics
Imports System.Windows
Imports System.IO

Class GI_App

    Public myEventlog As SkClasses.Common.SkLog.SKEventLog
    Public myFileLog As SkClasses.Common.SkLog.SKFileLog

    Public Registry_Name As String

    Public IsStartupComplete As Boolean
    Public Programkubun As Integer

    Public Sub New()
        Me.myEventlog = New SkClasses.Common.SkLog.SKEventLog

        Me.myFileLog = New SkClasses.Common.SkLog.SKFileLog

        Try
            Dim strEXEName As String

            strEXEName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
            ' The log folder is created if it is missing, so the daily log file has a place under
            ' the temp folder.
            If Not IO.Directory.Exists(Path.GetTempPath & "CalvaNor\" & strEXEName) Then
                My.Computer.FileSystem.CreateDirectory(Path.GetTempPath & "CalvaNor\" & strEXEName)
            End If


            ' One file per day: a six-digit yyMMdd stamp plus the assembly name, under
            ' TEMP\CalvaNor\<assembly name>.
            Me.myFileLog.strLogFile = Path.GetTempPath & "CalvaNor\" & strEXEName & "\" & Date.Now.ToString("yyMMdd") & strEXEName & ".log"

        Catch ex As Exception
            ' A failure here is written to both logs at Warning level with ID 1. The file log path
            ' may not be assigned yet when this runs.
            Me.myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 1)
            Me.myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Public Sub Application_Startup(sender As Object, e As Object)

        Try

            'グローバルプロパティにイベントログを設定
            Application.Current.Properties("eventlog") = Me.myEventlog
            Application.Current.Properties("filelog") = Me.myFileLog

            Dim strEXEName As String

            strEXEName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
            If Not IO.Directory.Exists(Path.GetTempPath & "CalvaNor\" & strEXEName) Then
                My.Computer.FileSystem.CreateDirectory(Path.GetTempPath & "CalvaNor\" & strEXEName)
            End If


            ' The path is rebuilt at startup, so the stamp follows the day Application_Startup
            ' runs, even if the constructor ran on an earlier day.
            Me.myFileLog.strLogFile = Path.GetTempPath & "CalvaNor\" & strEXEName & "\" & Date.Now.ToString("yyMMdd") & strEXEName & ".log"

            ' ct.ini is looked up in the executing assembly's folder, not the current working
            ' directory.
            Dim strConfigFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "ct.ini")
            If (IO.File.Exists(strConfigFile)) Then
                Dim SkFile As SkClasses.Common.SkFile.SkFile
                SkFile = New SkClasses.Common.SkFile.SkFile

                Dim strData, strItemName, strReturnValue As String

                strData = ""

                strItemName = "レジストリ"
                ' Reads key "レジストリ" in section "設定" with an empty default. A blank or whitespace
                ' value, like a missing file, leaves Registry_Name empty.
                strReturnValue = SkFile.IniFile_Get("設定", strItemName, "", strConfigFile)

                If (String.IsNullOrWhiteSpace(strReturnValue)) Then
                    Registry_Name = ""

                Else
                    Registry_Name = strReturnValue

                End If
            Else
                Registry_Name = ""

            End If

            ' This is reached only if nothing above threw. After an exception, the flag keeps its
            ' default False.
            Me.IsStartupComplete = True

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 1)
            Me.myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, 1)

        End Try

    End Sub


End Class
