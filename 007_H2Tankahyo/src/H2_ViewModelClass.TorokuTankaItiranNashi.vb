Option Strict Off
Option Explicit On

''' <summary>
''' 神奈川県 (県土整備局) registered prices after a recalculation (H2_JyokeSentaku.JyokenNext), which no file held: a list row
''' ("…の一覧") whose choice is a registered price ("●…" or "[登録]…", code in 【】) that the order document's detail list
''' (dic設定 "DicPdf明細一覧", entries with "コード") no longer names loses its choice, so the row is asked again.
''' </summary>
Partial Public Class H2_ViewModelClass

    Public Sub 登録単価_神奈川県県土整備局_一覧にない時(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                                ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal intTabIndex As Integer,
                                                ByVal lstKisoTanka As List(Of KisoTanka), ByVal dic設定 As Dictionary(Of String, Object))
        If lstJyokenMeisai Is Nothing OrElse dic設定 Is Nothing OrElse Not dic設定.ContainsKey("DicPdf明細一覧") Then Exit Sub
        Dim dicPdf = TryCast(dic設定("DicPdf明細一覧"), Dictionary(Of String, Object))
        If dicPdf Is Nothing Then Exit Sub
        Dim lstCode As New List(Of String)
        For Each kvp In dicPdf
            Dim d = TryCast(kvp.Value, Dictionary(Of String, Object))
            If d IsNot Nothing AndAlso d.ContainsKey("コード") AndAlso d("コード") IsNot Nothing Then lstCode.Add(d("コード").ToString.Trim)
        Next
        For Each jm In lstJyokenMeisai
            If String.IsNullOrWhiteSpace(jm.タイトル) OrElse Not jm.タイトル.Contains("の一覧") Then Continue For
            Dim strChoice As String = Split(If(jm.選択条件, ""), "[,]")(0)
            If Not (strChoice.StartsWith("●") OrElse strChoice.StartsWith("[登録]")) Then Continue For
            Dim i1 As Integer = strChoice.IndexOf("【"), i2 As Integer = strChoice.IndexOf("】")
            If i1 < 0 OrElse i2 <= i1 Then Continue For
            Dim strCode As String = strChoice.Substring(i1 + 1, i2 - i1 - 1).Trim
            If Not lstCode.Contains(strCode) Then
                jm.選択条件 = ""
                jm.選択番号 = ""
            End If
        Next
    End Sub

End Class
