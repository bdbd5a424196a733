Namespace H2.Kiniri
    ''' <summary>
    ''' The automatic build-up (自動積上) judgements of the larger program that VB6_Innsatu.Show_KiniriView calls
    ''' (modes 自動積上_条件読込, 自動積上_引継判定, 自動経費条件_引継判定); plainest working form. The settings are
    ''' the parameter center's 自動計上設定 in the caller's dictionary, where 引継ぎによる自動計上フラグ "1" (its
    ''' default, see VB6_Innsatu.dic設定親のチェック) allows carrying the build-up over.
    ''' </summary>
    Public Class Kiniri_ViewModel_JidouTumiage
        Private ReadOnly _dic As New SkClasses.Common.Dictionary

        ''' <summary>自動積上_条件読込: gdicPrm("自動計上設定") is made a dictionary, with the carry-over flag defaulting to "1".</summary>
        Public Function JidouTumiage_Jyouken(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim settings = 自動計上設定(gdicPrm)
            If Not settings.ContainsKey("引継ぎによる自動計上フラグ") Then settings.Add("引継ぎによる自動計上フラグ", "1")
            gdicPrm("自動計上設定") = settings
            Return True
        End Function

        ''' <summary>自動積上_引継判定: True when the build-up is carried over (flag "1").</summary>
        Public Function JidouTumiage_Hikitugi(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Return CStr(_dic.ValueGet(自動計上設定(gdicPrm), "引継ぎによる自動計上フラグ", "1")).Trim = "1"
        End Function

        ''' <summary>自動経費条件_引継判定: True when the expense conditions are carried over with the build-up.</summary>
        Public Function JidouKeihiJyoken_Hikitugi(ByRef gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim settings = 自動計上設定(gdicPrm)
            Return CStr(_dic.ValueGet(settings, "引継ぎによる自動経費条件フラグ", _dic.ValueGet(settings, "引継ぎによる自動計上フラグ", "1"))).Trim = "1"
        End Function

        Private Shared Function 自動計上設定(ByVal gdicPrm As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Dim v As Object = Nothing
            If gdicPrm IsNot Nothing AndAlso gdicPrm.TryGetValue("自動計上設定", v) AndAlso TypeOf v Is Dictionary(Of String, Object) Then
                Return CType(v, Dictionary(Of String, Object))
            End If
            Return New Dictionary(Of String, Object)
        End Function
    End Class
End Namespace
