' Gives the view model its shared state, taking loggers, a global variable object and four
' datasets from the WPF application's Properties store when an instance is created. Those entries
' must therefore be stored before construction. The partial class's methods report failures
' through the two loggers and signal them by returning False.
Option Explicit On

Imports H2Classes.Model
Imports SkClasses.Common

Partial Public Class Innsatu_ViewModel
    ''' <summary>
    ''' TryCast yields Nothing when the entry is absent or of another type, instead of throwing.
    ''' </summary>
    Private myEventlog As SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkLog.SKEventLog)
    Private myFilelog As SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkLog.SKFileLog)
    Private Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)

    Private _dsSagyo As DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Private _dsSekkeisyo As DataSet_Sekkeisyo = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
    Private _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)

    Private _ViewModel_Innsatu1 As New H2Classes.ViewModel.ViewModel_Innsatu()

    ''' <summary>
    ''' Returns True once a DataManager has been constructed, and logs and returns False only if
    ''' that construction throws.
    ''' </summary>
    Public Function DataTable_BackUp() As Boolean
        Try
            Dim dataManager As New SkClasses.Model.DataManager()
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Matches DataTable_BackUp: success means the DataManager constructor did not throw.
    ''' </summary>
    Public Function DataTable_Restore() As Boolean
        Try
            Dim dataManager As New SkClasses.Model.DataManager()
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class
