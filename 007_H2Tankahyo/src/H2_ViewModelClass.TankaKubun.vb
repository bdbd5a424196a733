Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' The price kind (単価区分) of a detail row, as lstTankahyouMeisai_Sub (DORVEVIA H2_ViewModelClass) asks for it and
''' no file held it: 直接単価入力 (a price entered), 計算単価 (a price formula such as "明細単価 + 300"), 見積単価 or
''' 標準単価表 (what the base price's own spTanka says, or a learned estimate), "" when none applies.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>The price kind of a row from its price text, its base price (T010 key) and its base code.</summary>
    Public Function CehckTankaKubun_Hantei(ByVal strTanka As String, ByVal strT010Key As String, ByVal strCode As String) As String
        Dim sd As New SkStringData
        Dim str As String = If(strTanka, "").Trim
        If str <> "" Then
            If IsNumeric(str) Then Return "直接単価入力"
            Return "計算単価"
        End If
        If Not String.IsNullOrWhiteSpace(strT010Key) AndAlso H2_SP_Yobidashi.gdicT010.ContainsKey(strT010Key) Then
            Dim strRec As String = H2_SP_Yobidashi.gdicT010(strT010Key)
            Dim sp As String = sd.PrmGet(sd.PrmGet(strRec, "M900", vbTab), "spTanka")
            If sp = "" Then sp = sd.PrmGet(strRec, "spTanka", vbTab)
            If sp = "見積単価" OrElse sp = "標準単価表" Then Return sp
        End If
        If Not String.IsNullOrWhiteSpace(strCode) AndAlso
           (H2_SP_Yobidashi.gdicGakusyu.ContainsKey(strCode & "_見積単価") OrElse H2_SP_Yobidashi.gdicGakusyu.ContainsKey(コード_先頭3バイト削除(strCode) & "_見積単価")) Then
            Return "見積単価"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Settles the row's price kind (when the caller has none yet) and records it in the row's parameters as spTanka;
    ''' an estimate (見積単価) carries no entered price.
    ''' </summary>
    Public Sub CehckTankaKubun(ByVal dic設定 As Dictionary(Of String, Object), ByRef strT010KizonCode As String, ByRef strTanka As String,
                               ByVal strT010Key As String, ByRef strTanka_kubun As String, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                               ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstKisoTanka As List(Of KisoTanka))
        Dim sd As New SkStringData
        If String.IsNullOrWhiteSpace(strTanka_kubun) Then
            strTanka_kubun = CehckTankaKubun_Hantei(strTanka, strT010Key, sd.PrmGet(If(strT010KizonCode, ""), "SPKijyun_Code"))
        End If
        strT010KizonCode = sd.PrmSet(If(strT010KizonCode, ""), "spTanka=" & strTanka_kubun)
        If strTanka_kubun = "見積単価" Then strTanka = ""
    End Sub

End Class
