' Filters and orders the lists the basic settings work with: unit-price kinds by name, unit-price
' names by kind, and detailed unit-price settings by their Order. Each method returns True only
' when something matched, handing results back through a ByRef argument. On any exception it logs
' the message as a warning to both logs and returns False.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports H2Classes.Model
Imports H2.Kihon.Kihon_Model
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Public Class Kihon_DataManager
    ''' <summary>
    ''' Both logs are read from application-wide properties when the instance is made; TryCast gives
    ''' Nothing if an entry holds another type.
    ''' </summary>
    Dim myEventlog As SkEventLog = TryCast(Application.Current.Properties("eventlog"), SkEventLog)
    Dim myFilelog As SkFileLog = TryCast(Application.Current.Properties("filelog"), SkFileLog)

    ''' <summary>
    ''' TankaSyurui_list から データレコードを取得する
    ''' </summary>
    ''' <param name="dr_TankaSyurui"></param>
    ''' <param name="A000"></param>
    ''' <returns></returns>
    Public Function Get_TankaSyurui_A000(lstTankaSyurui As List(Of Row_TankaSyurui), ByRef dr_TankaSyurui As Row_TankaSyurui, A000 As String) As Boolean
        Try
            Dim x = From i In lstTankaSyurui Where i.TankaSyuruiName = A000

            If x.Count = 0 Then
                Return False
            End If

            ' With duplicate names, the first match in list order is returned.
            dr_TankaSyurui = x.First

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function Get_TankaName_L003(lstTankaName As List(Of Row_TankaName), ByRef lst_TankaName As List(Of Row_TankaName), L003 As Integer) As Boolean
        Try
            ' Entries named "設定しない" are skipped even when their kind matches.
            Dim x = From i In lstTankaName Where i.TankaSyuruiNo = L003 And i.TankaName <> "設定しない"

            If x.Count = 0 Then
                Return False
            End If

            ' Matches are appended, so the caller's list must exist and keeps its earlier entries.
            For Each r In x
                lst_TankaName.Add(r)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function GetCollection_TankaSyousaiSettei_OrderBy_Order(cltTankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定), ByRef clt_TankaSyousaiSettei As ObservableCollection(Of row_単価詳細設定)) As Boolean
        Try
            ' The output is replaced before any check, so empty input still yields an empty
            ' collection.
            clt_TankaSyousaiSettei = New ObservableCollection(Of row_単価詳細設定)

            Dim x = From c In cltTankaSyousaiSettei Order By c.Order

            If x.Count = 0 Then
                Return False
            End If

            For Each r In x
                clt_TankaSyousaiSettei.Add(r)
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

End Class
