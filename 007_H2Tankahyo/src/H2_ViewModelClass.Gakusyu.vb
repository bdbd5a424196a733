Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Learned-choice (学習) and base-price list helpers of H2_ViewModelClass that its callers use and no file held.
''' The learned choices live in H2_SP_Yobidashi.gdicGakusyu under the keys the code reads elsewhere:
''' code (T011 choice), code &amp; "_置換", code &amp; "_直接単価入力", code &amp; "_見積単価", title &amp; "_実数入力".
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>Removes the learned entries of the code under the given key suffixes, full code and code without its first 3 bytes.</summary>
    Private Sub Gakusyu_指定コード_削除(ByVal strCode As String, ByVal ParamArray strSuffix() As String)
        If String.IsNullOrWhiteSpace(strCode) Then Exit Sub
        Dim lstCode As New List(Of String) From {strCode}
        If strCode.Length > 3 Then lstCode.Add(コード_先頭3バイト削除(strCode))
        For Each c In lstCode
            For Each s In strSuffix
                If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(c & s) Then H2_SP_Yobidashi.gdicGakusyu.Remove(c & s)
            Next
        Next
    End Sub

    ''' <summary>Forgets the learned T011 (base-price) choice stored under the code itself.</summary>
    Public Sub Gakusyu_T011_指定コード_削除(ByVal strCode As String)
        Gakusyu_指定コード_削除(strCode, "")
    End Sub

    ''' <summary>Forgets the learned direct price input (and the estimate price taken with it) of the code.</summary>
    Public Sub Gakusyu_直接単入力_指定コード_削除(ByVal strCode As String)
        Gakusyu_指定コード_削除(strCode, "_直接単価入力", "_見積単価")
    End Sub

    ''' <summary>Forgets the learned replacement (置換) of the code.</summary>
    Public Sub Gakusyu_置換_指定コード_削除(ByVal strCode As String)
        Gakusyu_指定コード_削除(strCode, "_置換")
    End Sub

    ''' <summary>
    ''' Forgets every learned choice named in the carried-over condition value (its "[,]" parts), and the learned
    ''' replacements of the detail rows whose SPKijyun_Code is among them.
    ''' </summary>
    Public Sub Gakusyu_削除(ByVal strValues As String(), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai))
        If strValues Is Nothing Then Exit Sub
        Dim sd As New SkStringData
        For Each v In strValues
            If String.IsNullOrWhiteSpace(v) Then Continue For
            Dim strKey As String = v.Trim
            If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(strKey) Then H2_SP_Yobidashi.gdicGakusyu.Remove(strKey)
            If lstTankahyoMeisai Is Nothing Then Continue For
            For Each m In lstTankahyoMeisai
                Dim strSP As String = sd.PrmGet(m.M900, "SPKijyun_Code")
                If strSP <> "" AndAlso strSP = strKey Then
                    Gakusyu_置換_指定コード_削除(strSP)
                    Gakusyu_直接単入力_指定コード_削除(strSP)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Records in the learning dictionary whether the choice of a correction combo is a real-number input
    ''' ("実数入力"): key strKey &amp; strHosei &amp; "_実数入力" (the form the recalculation reads), value "True"/"False".
    ''' </summary>
    Public Sub 実数入力判定入力(ByVal dicGakusyu As Dictionary(Of String, String), ByVal strHosei As String, ByVal strKey As String, ByVal strValue As Object)
        If dicGakusyu Is Nothing Then Exit Sub
        Dim strPrefix As String = If(strKey = strHosei, "", strKey)
        Dim k As String = strPrefix & strHosei & "_実数入力"
        Dim strVal As String = If(strValue Is Nothing, "", strValue.ToString)
        dicGakusyu(k) = If(strVal.Contains("実数入力"), "True", "False")
    End Sub

    ''' <summary>
    ''' Fills the dictionary with the base prices that stand for "各種" (various): the T010 rows whose name or spec
    ''' reads 各種, keyed by their code without its first 3 bytes (and the full code), the value being the name.
    ''' </summary>
    Public Sub Set_lstKisoTanka_各種(ByRef dic As Dictionary(Of String, String))
        If dic Is Nothing Then dic = New Dictionary(Of String, String)
        Dim sd As New SkStringData
        For Each kvp In H2_SP_Yobidashi.gdicT010
            Dim str名称 As String = sd.PrmGet(kvp.Value, "A011", vbTab)
            Dim str規格 As String = sd.PrmGet(kvp.Value, "A012", vbTab)
            If Not (str名称.Contains("各種") OrElse str規格.Contains("各種")) Then Continue For
            Dim strCode As String = sd.PrmGet(kvp.Value, "A001", vbTab)
            If String.IsNullOrWhiteSpace(strCode) Then Continue For
            If Not dic.ContainsKey(strCode) Then dic.Add(strCode, str名称)
            Dim strShort As String = コード_先頭3バイト削除(strCode)
            If Not dic.ContainsKey(strShort) Then dic.Add(strShort, str名称)
        Next
    End Sub

    ''' <summary>Base prices of the 工事予定価格算定資料 (H2) mode: the common base-price set-up on T010.</summary>
    Public Function Set_lstKisoTanka_IH(ByRef lstKisoTanka As List(Of KisoTanka), ByRef dicT010 As Dictionary(Of String, String),
                                        ByRef dicHosei As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object)) As Object
        Return Set_lstKisoTanka(lstKisoTanka, dicT010, dic設定)
    End Function

    ''' <summary>Base prices of the CT mode: the common base-price set-up on T010 (the T040 rows are read by the callers).</summary>
    Public Function Set_lstKisoTanka_CT(ByRef lstKisoTanka As List(Of KisoTanka), ByRef dicT010 As Dictionary(Of String, String),
                                        ByRef dicT040 As Dictionary(Of String, String), ByRef dicHosei As Dictionary(Of String, Decimal),
                                        ByVal dic設定 As Dictionary(Of String, Object)) As Object
        Return Set_lstKisoTanka(lstKisoTanka, dicT010, dic設定)
    End Function

End Class
