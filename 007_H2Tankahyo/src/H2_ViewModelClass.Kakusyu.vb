Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' The "各種" (various) choice of a condition row that the condition window (H2_JyokeSentaku.AtaiGotFocus.vb) applies and
''' no file held: the base price the choice names (its third "[,]" field, a code) replaces every detail row that stands for
''' a 各種 base price (Set_lstKisoTanka_各種), through Chikan_Jiko_Sub.
''' </summary>
Partial Public Class H2_ViewModelClass

    Public Sub 各種選択(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                     ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstKisoTanka As List(Of KisoTanka), ByVal intIndex As Integer,
                     ByVal str選択条件 As String, ByVal strMode As String, ByVal str選択条件_元 As String, ByRef resultMode As String,
                     ByVal dic設定 As Dictionary(Of String, Object), ByVal intTabIndex As Integer)
        resultMode = ""
        If lstTankahyoMeisai Is Nothing Then Exit Sub
        Dim parts() As String = Split(If(str選択条件, ""), "[,]")
        If parts.Length < 3 OrElse String.IsNullOrWhiteSpace(parts(2)) Then Exit Sub
        Dim strCode As String = parts(2).Trim
        Dim dic各種 As New Dictionary(Of String, String)
        Set_lstKisoTanka_各種(dic各種)
        Dim strTitle As String = ""
        If lstJyokenMeisai IsNot Nothing AndAlso intIndex >= 0 AndAlso intIndex < lstJyokenMeisai.Count Then strTitle = lstJyokenMeisai(intIndex).タイトル
        For i As Integer = 0 To lstTankahyoMeisai.Count - 1
            Dim strA001 As String = If(lstTankahyoMeisai(i).A001, "")
            If Not (dic各種.ContainsKey(strA001) OrElse dic各種.ContainsKey(コード_先頭3バイト削除(strA001))) Then Continue For
            Dim strRow As String = ""
            Chikan_Jiko_Sub(i, lstTankahyoMeisai, lstJyoken, lstKisoTanka, strRow, dic設定, lstJyokenMeisai, strCode, "", "各種", strTitle)
            If strRow <> "" Then resultMode = strRow
        Next
    End Sub

End Class
