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

End Class
