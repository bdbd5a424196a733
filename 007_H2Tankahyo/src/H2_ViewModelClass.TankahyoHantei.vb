Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' Unit-price-table tests and small helpers of H2_ViewModelClass that its callers use and no file held. The tables are
''' told apart by their code (gstr単価表コード, e.g. B3K00011-422510-00) as in the code tables of H2_ViewModelClass.HoseiKobetsu
''' (施工量補正) and H2_SP_Data (施工P年度改訂コードリスト_2016, 施工P2017_締固め後密度).
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' True when strCode is one of strTables, compared from the fifth character on as H2_ViewModelClass.Saikeisan and
    ''' Hosei施工量補正_hantei compare table codes (a code carrying the three-character prefix is taken without it).
    ''' </summary>
    Private Function 単価表コード一致(ByVal strCode As String, ByVal ParamArray strTables() As String) As Boolean
        If String.IsNullOrWhiteSpace(strCode) Then Return False
        Dim str As String = strCode.Trim
        If str.Length > 3 AndAlso str.Substring(2, 1) = " " Then str = コード_先頭3バイト削除(str)
        If str.Length <= 4 Then Return False
        For Each t As String In strTables
            If str.Substring(4) = t.Substring(4) Then Return True
        Next
        Return False
    End Function

    ''' <summary>歩車道境界ブロック (B3K00011-422510-00) or 地先境界ブロック (B3K00011-422520-00, see H2_SP_JyokenJIdo.条件追加).</summary>
    Public Function 歩車道境界ブロック_判定(ByVal strCode As String, ByVal strMode As String) As Boolean
        Return 単価表コード一致(strCode, "B3K00011-422510-00", "B3K00011-422520-00")
    End Function

    ''' <summary>The same test for the callers that hand the table's condition rows.</summary>
    Public Function 歩車道境界ブロック_判定(ByVal strCode As String, ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean
        Return 歩車道境界ブロック_判定(strCode, "")
    End Function

    ''' <summary>
    ''' A boundary-block table priced for 大阪府: its block quantity is entered per m ("m当たり…使用量", unit m) instead of
    ''' per piece (H2_SP_JyokenJIdo.条件追加, H2_ViewModelClass.ChokusetsuTanka, H2_JyokeSentaku.MeisaiCheck).
    ''' </summary>
    Public Function 歩車道境界ブロック各種大阪府() As Boolean
        If Not 歩車道境界ブロック_判定(H2_SP_Yobidashi.gstr単価表コード, "各種") Then Return False
        If H2_SP_Yobidashi.gdic設定 Is Nothing OrElse Not H2_SP_Yobidashi.gdic設定.ContainsKey("適用基準単価") Then Return False
        Return CStr(H2_SP_Yobidashi.gdic設定("適用基準単価")).Contains("大阪府")
    End Function

    ''' <summary>
    ''' The 鉄筋コンクリート台付管 table, whose pipes are priced per 本. No code list names it: the table's name tells it
    ''' (strName, or gstr単価表名 when strCode is the current table and strName is blank).
    ''' </summary>
    Public Function 鉄筋コンクリート台付管_判定(ByVal strCode As String, ByVal strName As String) As Boolean
        If String.IsNullOrWhiteSpace(strName) AndAlso Not String.IsNullOrWhiteSpace(strCode) AndAlso strCode = H2_SP_Yobidashi.gstr単価表コード Then
            strName = H2_SP_Yobidashi.gstr単価表名
        End If
        If String.IsNullOrWhiteSpace(strName) Then Return False
        Return strName.Contains("台付管")
    End Function

    ''' <summary>下層路盤 (車道・路肩部 B3K00010-410030-00, 歩道部 B3K00010-410031-00, ＩＣＴ B3K00010-410080-00).</summary>
    Public Function 下層路盤_判定(ByVal strCode As String) As Boolean
        Return 単価表コード一致(strCode, "B3K00010-410030-00", "B3K00010-410031-00", "B3K00010-410080-00")
    End Function

    ''' <summary>暗渠排水管 (B3K00002-222770-00).</summary>
    Public Function 暗渠排水管_判定(ByVal strCode As String, ByVal strMode As String) As Boolean
        Return 単価表コード一致(strCode, "B3K00002-222770-00")
    End Function

    ''' <summary>An asphalt-pavement table with a compacted density (the tables of H2_SP_Data.施工P2017_締固め後密度).</summary>
    Public Function 舗装締固め密度_判定(ByVal strCode As String) As Boolean
        If String.IsNullOrWhiteSpace(strCode) Then Return False
        Dim dic As Dictionary(Of String, String) = New H2_SP_Data().施工P2017_締固め後密度()
        For Each key As String In dic.Keys
            If 単価表コード一致(strCode, Split(key, "_")(0)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The base price (its code without prefix, compared in lower case) is a boundary-block product, priced per
    ''' piece: the products the built-in party tables (H2_SP_HacyusyabetuData) list for 歩車道境界ブロック.
    ''' </summary>
    Public Function 歩車道境界ブロックなど判定(ByVal strKisoCode As String) As Boolean
        If String.IsNullOrWhiteSpace(strKisoCode) Then Return False
        Select Case LCase(strKisoCode.Trim)
            Case LCase("D011050100150000000000") '歩車道境界ブロック　B種
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The codes whose ★ is to be taken off the lists: those recorded under "dic星消去_発注図書明細チェック" in dic設定
    ''' (the starred items the order documents did not confirm, H2_SP_JyokenJIdo.発注図書明細との比較/.指定条件による自動置換, H2_ViewModelClass.ListHoshiHenko).
    ''' </summary>
    Public Sub 星消去(ByVal dic設定 As Dictionary(Of String, Object), ByRef dic星消去 As Dictionary(Of String, String))
        If dic星消去 Is Nothing Then dic星消去 = New Dictionary(Of String, String)
        dic星消去.Clear()
        If dic設定 Is Nothing OrElse Not dic設定.ContainsKey("dic星消去_発注図書明細チェック") Then Return
        Dim src As IDictionary = TryCast(dic設定("dic星消去_発注図書明細チェック"), IDictionary)
        If src Is Nothing Then Return
        For Each de As DictionaryEntry In src
            Dim strKey As String = CStr(de.Key)
            If String.IsNullOrWhiteSpace(strKey) OrElse dic星消去.ContainsKey(strKey) Then Continue For
            dic星消去.Add(strKey, If(de.Value Is Nothing, "", de.Value.ToString))
        Next
    End Sub

    ''' <summary>
    ''' The name of a T040 record (tab-separated): the edited name in its M900 (名称_編集) when set, else its A011, else
    ''' the name of its base price (A001) in lstKisoTanka.
    ''' </summary>
    Public Function get_T040_A011_名称(ByVal strRec As String, ByVal lstKisoTanka As List(Of KisoTanka), ByVal dic設定 As Dictionary(Of String, Object), ByVal strMode As String) As String
        Return get_T040_項目(strRec, lstKisoTanka, "名称_編集", "A011", Function(k) k.名称)
    End Function

    ''' <summary>The spec of a T040 record: 規格_編集 in its M900, else A012, else the base price's 規格.</summary>
    Public Function get_T040_A012_規格(ByVal strRec As String, ByVal lstKisoTanka As List(Of KisoTanka), ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal strMode As String) As String
        Return get_T040_項目(strRec, lstKisoTanka, "規格_編集", "A012", Function(k) k.規格)
    End Function

    ''' <summary>The unit of a T040 record: 単位_編集 in its M900, else A014, else the base price's 単位.</summary>
    Public Function get_T040_A014_単位(ByVal strRec As String, ByVal lstKisoTanka As List(Of KisoTanka), ByVal dic設定 As Dictionary(Of String, Object), ByVal strMode As String) As String
        Return get_T040_項目(strRec, lstKisoTanka, "単位_編集", "A014", Function(k) k.単位)
    End Function

    Private Function get_T040_項目(ByVal strRec As String, ByVal lstKisoTanka As List(Of KisoTanka), ByVal str編集キー As String, ByVal str項目 As String, ByVal fn As Func(Of KisoTanka, String)) As String
        Dim sd As New SkStringData
        Dim strM900 As String = sd.PrmGet(strRec, "M900", vbTab)
        Dim str編集 As String = sd.KeywordHenkanToWord(sd.PrmGet(strM900, str編集キー))
        If Not String.IsNullOrWhiteSpace(str編集) Then Return str編集
        Dim str値 As String = sd.PrmGet(strRec, str項目, vbTab)
        If Not String.IsNullOrWhiteSpace(str値) OrElse lstKisoTanka Is Nothing Then Return str値
        Dim strA001 As String = sd.PrmGet(strRec, "A001", vbTab)
        If String.IsNullOrWhiteSpace(strA001) Then Return str値
        For Each k As KisoTanka In lstKisoTanka
            If k IsNot Nothing AndAlso (k.A001 = strA001 OrElse コード_先頭3バイト削除(strA001) = k.A001) Then Return fn(k)
        Next
        Return str値
    End Function

End Class
