' Loads an image source through H2Classes.WPF.Design.ResourceManager. It logs any exception to the
' event log and file log kept in Application.Current.Properties.
Imports System.Windows
Imports System.Windows.Media
Imports System.Diagnostics
Imports SkClasses.Common.SkLog

Public Class ResourceManager

    ''' <summary>
    ''' Both logs are read once, when an instance is constructed. TryCast yields Nothing if the
    ''' property is absent or of another type.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

    Public Function CreateBitmapSource(ByVal strResourceName As String) As ImageSource
        Try
            Dim myLowStrRes As String = strResourceName.ToLower()

            Dim myResourceManager As New H2Classes.WPF.Design.ResourceManager

            Return myResourceManager.CreateBitmapSource(strResourceName)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Callers must handle Nothing when loading fails.
            Return Nothing
        End Try
    End Function


End Class
