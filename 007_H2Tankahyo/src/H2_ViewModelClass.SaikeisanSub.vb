Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Helpers of H2_ViewModelClass for recalculation and the condition rows that their callers use and no file held.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' The package items of a T040 table by SP category (M900 SPkubun, e.g. "Z1"): for each, its base code, name, spec,
    ''' unit (M900 SPKijyun_単位, else A014) and price (C011) as a "[;]"-parameter string. The recalculation takes it
    ''' before and after the conditions are applied and compares the two (dicSPKubunTankaCodeCompare).
    ''' </summary>
    Public Function GetSPKubunToA001(ByVal dicT040 As Dictionary(Of String, String), ByVal lstKisoTanka As List(Of KisoTanka),
                                     ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal dic設定 As Dictionary(Of String, Object)) As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)
        If dicT040 Is Nothing Then Return dic
        Dim sd As New SkStringData
        For Each kvp As KeyValuePair(Of String, String) In dicT040
            If kvp.Key = "T040_0" Then Continue For
            Dim strM900 As String = sd.PrmGet(kvp.Value, "M900", vbTab)
            Dim strSPkubun As String = sd.PrmGet(strM900, "SPkubun")
            If String.IsNullOrWhiteSpace(strSPkubun) OrElse dic.ContainsKey(strSPkubun) Then Continue For
            Dim str単位 As String = sd.PrmGet(strM900, "SPKijyun_単位")
            If String.IsNullOrWhiteSpace(str単位) Then str単位 = sd.KeywordHenkanToKey(sd.PrmGet(kvp.Value, "A014", vbTab))
            Dim strVal As String = ""
            strVal = sd.PrmSet(strVal, "A001=" & sd.PrmGet(kvp.Value, "A001", vbTab), "[;]")
            strVal = sd.PrmSet(strVal, "名称=" & sd.PrmGet(kvp.Value, "A011", vbTab), "[;]")
            strVal = sd.PrmSet(strVal, "規格=" & sd.PrmGet(kvp.Value, "A012", vbTab), "[;]")
            strVal = sd.PrmSet(strVal, "単位=" & str単位, "[;]")
            strVal = sd.PrmSet(strVal, "単価=" & sd.PrmGet(kvp.Value, "C011", vbTab), "[;]")
            dic.Add(strSPkubun, strVal)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' True when both tables hold the same base code and price for every SP category. Otherwise False, with one line per
    ''' changed, added or dropped category in str変更情報 ("Z1:旧コード(旧単価)→新コード(新単価)").
    ''' </summary>
    Public Function dicSPKubunTankaCodeCompare(ByVal dicOld As Dictionary(Of String, String), ByVal dicNew As Dictionary(Of String, String), ByRef str変更情報 As String) As Boolean
        Dim sd As New SkStringData
        Dim lst As New List(Of String)
        If dicOld Is Nothing Then dicOld = New Dictionary(Of String, String)
        If dicNew Is Nothing Then dicNew = New Dictionary(Of String, String)
        Dim fmt = Function(v As String) If(v Is Nothing, "", sd.PrmGet(v, "A001", "[;]") & "(" & sd.PrmGet(v, "単価", "[;]") & ")")
        For Each key As String In dicOld.Keys.Union(dicNew.Keys)
            Dim strOld As String = If(dicOld.ContainsKey(key), dicOld(key), Nothing)
            Dim strNew As String = If(dicNew.ContainsKey(key), dicNew(key), Nothing)
            If strOld IsNot Nothing AndAlso strNew IsNot Nothing AndAlso
               sd.PrmGet(strOld, "A001", "[;]") = sd.PrmGet(strNew, "A001", "[;]") AndAlso
               sd.PrmGet(strOld, "単価", "[;]") = sd.PrmGet(strNew, "単価", "[;]") Then Continue For
            lst.Add(key & ":" & fmt(strOld) & "→" & fmt(strNew))
        Next
        str変更情報 = String.Join(vbCrLf, lst)
        Return lst.Count = 0
    End Function

    ''' <summary>The text shown between name and spec (規格間の表示文字 of the settings, taken from the parameter center); "" when unset.</summary>
    Public Function Get規格間表示文字列(ByVal dic設定 As Dictionary(Of String, Object)) As String
        If dic設定 Is Nothing OrElse Not dic設定.ContainsKey("規格間の表示文字") OrElse dic設定("規格間の表示文字") Is Nothing Then Return ""
        Return CStr(dic設定("規格間の表示文字"))
    End Function

    ''' <summary>
    ''' Resets the conditions from row intGyo on, so that they are chosen again: row intGyo loses its choice, the rows
    ''' after it are emptied and hidden, and the current conditions (strJyoken) from intGyo on are cleared.
    ''' </summary>
    Public Sub 条件初期化(ByVal intGyo As Integer, ByVal strJyoken As String(), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai))
        If strJyoken IsNot Nothing Then
            For i As Integer = Math.Max(intGyo, 0) To strJyoken.Length - 1
                strJyoken(i) = ""
            Next
        End If
        If lstJyokenMeisai Is Nothing Then Return
        For i As Integer = Math.Max(intGyo, 0) To lstJyokenMeisai.Count - 1
            lstJyokenMeisai(i).選択条件 = ""
            lstJyokenMeisai(i).詳細な指定 = ""
            lstJyokenMeisai(i).選択番号 = ""
            If i > intGyo Then
                lstJyokenMeisai(i).CbxDisp = "Collapsed"
                lstJyokenMeisai(i).タイトル = ""
                lstJyokenMeisai(i).備考 = ""
            End If
        Next
    End Sub

    ''' <summary>
    ''' For recalculation: the detail price (C011) the existing table holds for the item strSPkubun (a T040 record whose M900
    ''' SPkubun is strSPkubun, as getT040_SPKubun finds it); Nothing when no record has it or its price is no number.
    ''' </summary>
    Public Function Get明細単価FromT040(ByVal strSPkubun As String, ByVal dicT040 As Dictionary(Of String, String)) As Decimal?
        If dicT040 Is Nothing OrElse String.IsNullOrWhiteSpace(strSPkubun) Then Return Nothing
        Dim sd As New SkStringData
        For Each kvp As KeyValuePair(Of String, String) In dicT040
            If kvp.Key = "T040_0" Then Continue For
            If sd.PrmGet(sd.PrmGet(kvp.Value, "M900", vbTab), "SPkubun") <> strSPkubun Then Continue For
            Dim strC011 As String = sd.PrmGet(kvp.Value, "C011", vbTab)
            If IsNumeric(strC011) Then Return CDec(strC011)
            Return Nothing
        Next
        Return Nothing
    End Function

    ''' <summary>The M900 without the manual edits of name, spec, code and unit (their keys left blank, as H2_ViewModelClass.MitsumoriChikan does).</summary>
    Private Function 編集キー削除(ByVal strM900 As String) As String
        Dim sd As New SkStringData
        For Each strKey As String In {"名称_編集", "規格_編集", "ｺｰﾄﾞ_編集", "単位_編集"}
            If strM900 IsNot Nothing AndAlso strM900.Contains(strKey) Then strM900 = sd.PrmSet(strM900, strKey & "=")
        Next
        Return strM900
    End Function

    ''' <summary>
    ''' Takes the manual name/spec/code/unit edits off one detail row: from its M900 and from the T040 record of the same
    ''' item (M900 SPkubun) in gdicT040.
    ''' </summary>
    Public Sub T040_編集_削除_sub(ByVal Meisai As Tankahyou_Meisai)
        If Meisai Is Nothing Then Return
        Dim sd As New SkStringData
        Meisai.M900 = 編集キー削除(Meisai.M900)
        Dim strSPkubun As String = sd.PrmGet(Meisai.M900, "SPkubun")
        If String.IsNullOrWhiteSpace(strSPkubun) OrElse H2_SP_Yobidashi.gdicT040 Is Nothing Then Return
        For Each strKey As String In H2_SP_Yobidashi.gdicT040.Keys.ToList
            Dim strRec As String = H2_SP_Yobidashi.gdicT040(strKey)
            Dim strM900 As String = sd.PrmGet(strRec, "M900", vbTab)
            If sd.PrmGet(strM900, "SPkubun") <> strSPkubun Then Continue For
            H2_SP_Yobidashi.gdicT040(strKey) = sd.PrmSet(strRec, "M900=" & 編集キー削除(strM900), vbTab)
        Next
    End Sub

    ''' <summary>Takes the manual edits off every detail row (T040_編集_削除_sub).</summary>
    Public Sub T040_編集_削除(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai))
        If lstTankahyoMeisai Is Nothing Then Return
        For Each Meisai As Tankahyou_Meisai In lstTankahyoMeisai
            T040_編集_削除_sub(Meisai)
        Next
    End Sub

End Class
