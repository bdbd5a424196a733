' Turns tab-separated composition records into Tankahyou_Meisai detail rows, and turns edited rows
' back into a text block. 構成データ準備_All passes each record's 構成 string to 構成データ準備. That method walks
' fixed slot positions and hands each one to 構成データ準備_sub, threading one growing list through every
' call. Set_Csv追加構成 then works on such a list. Caught errors go to the event log and the file log
' taken from application properties, and are shown in a message box.
Imports System.Windows
Imports H2Classes.Model
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Processing
Imports SkClasses.WPF.Gakusyu
Public Class ViewModel_Hosyu_Kosei
    ''' <summary>
    ''' Shared objects are read from Application.Current.Properties by key; TryCast leaves a field
    ''' Nothing when the key is absent or holds another type.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)

#Region "構成"

    Public Function 構成データ準備_All(lstSP_KoseiClass As List(Of SP_KoseiClass)) As List(Of Tankahyou_Meisai)
        Try
            Dim lstTankahyou_Meisai As New List(Of Tankahyou_Meisai)
            For Each rec As SP_KoseiClass In lstSP_KoseiClass
                ' The same list is passed in and reassigned on each pass, so rows from all records
                ' build up in input order.
                lstTankahyou_Meisai = 構成データ準備(rec.構成, lstTankahyou_Meisai)
            Next
            Return lstTankahyou_Meisai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Function 構成データ準備(strRec_str構成 As String, lstTankahyou_Meisai As List(Of Tankahyou_Meisai)) As List(Of Tankahyou_Meisai)
        Try
            ' Element 0 holds the composition number, elements 1 to 33 hold codes, and elements 34
            ' to 66 hold the matching names, as indexed by 構成データ準備_sub.
            Dim strRec_str構成Array As String() = Split(strRec_str構成, vbTab)

            Dim intCnt_0 As Integer = 0
            ' Groups 0 to 2 each have ten slots (indices 1 to 30), while group 3 has only three
            ' (indices 31 to 33).
            For intCnt_0 = 0 To 2
                For intCnt_1 As Integer = 1 To 10
                    lstTankahyou_Meisai = 構成データ準備_sub(strRec_str構成Array, lstTankahyou_Meisai, intCnt_0, intCnt_1)
                Next
            Next
            intCnt_0 = 3
            For intCnt_1 As Integer = 1 To 3
                lstTankahyou_Meisai = 構成データ準備_sub(strRec_str構成Array, lstTankahyou_Meisai, intCnt_0, intCnt_1)
            Next
            Return lstTankahyou_Meisai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.ToString)
            Return Nothing
        End Try
    End Function

    Private Function 構成データ準備_sub(strRec_str構成Array As String(), lstTankahyou_Meisai As List(Of Tankahyou_Meisai), intCnt_0 As Integer, intCnt_1 As Integer) As List(Of Tankahyou_Meisai)
        Try
            ' The slot index is group*10+number, so group 1, number 4 gives index 14; a blank or
            ' whitespace slot adds no row.
            If String.IsNullOrWhiteSpace(strRec_str構成Array((intCnt_0 * 10) + intCnt_1)) Then Return lstTankahyou_Meisai
            Dim oneTankahyou_Meisai As New Tankahyou_Meisai
            ' The category code is the group's letter plus the number, so group 1, number 4
            ' becomes R4.
            Dim strData As String = Split("K,R,Z,S", ",")(intCnt_0) & intCnt_1.ToString
            oneTankahyou_Meisai.構成番号 = CInt(strRec_str構成Array(0))
            oneTankahyou_Meisai.機労材区分 = strData
            oneTankahyou_Meisai.A001 = strRec_str構成Array((intCnt_0 * 10) + intCnt_1)
            ' The name sits 33 positions after its code, so the code at index 14 takes its name
            ' from index 47.
            oneTankahyou_Meisai.名称 = strRec_str構成Array((33 + (intCnt_0 * 10) + intCnt_1))
            oneTankahyou_Meisai.備考 = ""
            oneTankahyou_Meisai.出現条件 = ""
            oneTankahyou_Meisai.単価補正値 = ""
            lstTankahyou_Meisai.Add(oneTankahyou_Meisai)
            Return lstTankahyou_Meisai
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.ToString)
            ' On failure, for example an array too short for the index, the list comes back
            ' unchanged so the caller's loop goes on to the next slot.
            Return lstTankahyou_Meisai
        End Try
    End Function

    ''' <summary>
    ''' Writes one line per row that has a list definition or a price correction, and returns the
    ''' text through str追加構成; rows with both blank are skipped. For example, number 5, K2, blank
    ''' definition and correction 1.1 give 構成番号=5;機労材区分=K2;一覧定義=;単価補正値=1.1. Returns False only when
    ''' an exception is caught.
    ''' </summary>
    Public Function Set_Csv追加構成(_lstTankahyou_Meisai As List(Of Tankahyou_Meisai), ByRef str追加構成 As String) As Boolean
        Try
            str追加構成 = ""
            For Each r As Tankahyou_Meisai In _lstTankahyou_Meisai
                If String.IsNullOrWhiteSpace(r.一覧定義) = False Or String.IsNullOrWhiteSpace(r.単価補正値) = False Then
                    ' CRLF goes before every line except the first, so the text has no leading or
                    ' trailing separator.
                    If String.IsNullOrWhiteSpace(str追加構成) = False Then str追加構成 &= vbCrLf
                    str追加構成 &= "構成番号=" & r.構成番号
                    str追加構成 &= ";機労材区分=" & r.機労材区分
                    str追加構成 &= ";一覧定義=" & r.一覧定義
                    str追加構成 &= ";単価補正値=" & r.単価補正値
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

#End Region

End Class
