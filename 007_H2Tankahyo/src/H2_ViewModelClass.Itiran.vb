Option Strict Off
Option Explicit On

Imports SkClasses.Common.SkStringMath

''' <summary>
''' The base-price pick list (条件一覧) and condition-learning helpers of H2_ViewModelClass that
''' H2_ViewModelClass.JyokenItiranDisp/.KisoItiranHyoji/.JyokenMeisaiHyoji/.ShikiKigo, H2_SP_JyokenJIdo.条件引継ぎによる自動置換 and H2_ViewModelClass.TankaNyuryoku/.ChokusetsuTanka/.HensuSettei
''' call and no file held. A list entry is a KisoTanka built from a T010 record (A001 code, A011 name, A012 spec,
''' A014 unit, C014 price); a learned choice is held in dicSelectedJoken under the condition's title.
''' </summary>
Partial Public Class H2_ViewModelClass

    ''' <summary>A list entry from a T010 record (tab-separated "Axxx=" parameters) and its key.</summary>
    Private Function 一覧KisoTanka(ByVal strRec As String, ByVal strDicNo As String) As KisoTanka
        Dim sd As New SkStringData
        Dim k As New KisoTanka
        k.A001 = sd.PrmGet(strRec, "A001", vbTab)
        k.コード = コード_先頭3バイト削除(k.A001)
        k.名称 = sd.KeywordHenkanToWord(sd.PrmGet(strRec, "A011", vbTab))
        k.規格 = sd.KeywordHenkanToWord(sd.PrmGet(strRec, "A012", vbTab))
        k.単位 = sd.KeywordHenkanToWord(sd.PrmGet(strRec, "A014", vbTab))
        Dim str単価 As String = sd.PrmGet(strRec, "C014", vbTab)
        If IsNumeric(str単価) Then
            k.基準単価 = CDec(str単価)
            k.比較単価 = CDec(str単価)
        End If
        k.M900 = sd.PrmGet(strRec, "M900", vbTab)
        k.dicNo = strDicNo
        Return k
    End Function

    ''' <summary>
    ''' The chosen base price (T010 key dicNo) as the tab-separated value the callers read back:
    ''' コード, 名称, 規格, 単位, 比較単価 and dicNo. "" when dicNo names no T010 record.
    ''' </summary>
    Public Function JyokenItiran_Disp_Sub(ByVal strDicNo As String) As String
        If String.IsNullOrWhiteSpace(strDicNo) OrElse Not H2_SP_Yobidashi.gdicT010.ContainsKey(strDicNo) Then Return ""
        Dim k = 一覧KisoTanka(H2_SP_Yobidashi.gdicT010(strDicNo), strDicNo)
        Dim sd As New SkStringData
        Dim s As String = ""
        s = sd.PrmSet(s, "コード=" & k.A001, vbTab)
        s = sd.PrmSet(s, "名称=" & k.名称, vbTab)
        s = sd.PrmSet(s, "規格=" & k.規格, vbTab)
        s = sd.PrmSet(s, "単位=" & k.単位, vbTab)
        s = sd.PrmSet(s, "比較単価=" & k.比較単価.ToString, vbTab)
        s = sd.PrmSet(s, "dicNo=" & strDicNo, vbTab)
        Return s
    End Function

    ''' <summary>
    ''' Adds the base price of a T010 record to the pick list (once per key), numbering it with the list's row count.
    ''' </summary>
    Public Sub JyokenItiran_Disp_AddList(ByVal strRec As String, ByVal strDicNo As String, ByRef intRowCount As Integer,
                                         ByVal recTankahyoMeisai As Tankahyou_Meisai, ByVal dic設定 As Dictionary(Of String, Object),
                                         ByVal strCode As String, ByRef lstKisotankaItiran As List(Of KisoTanka), ByVal strYOBIDASI_val As String,
                                         ByVal str条件種別 As String, ByVal dicM901_設定 As Dictionary(Of String, String))
        If String.IsNullOrWhiteSpace(strRec) Then Exit Sub
        If lstKisotankaItiran Is Nothing Then lstKisotankaItiran = New List(Of KisoTanka)
        If lstKisotankaItiran.Any(Function(x) x.dicNo = strDicNo) Then Exit Sub
        Dim k = 一覧KisoTanka(strRec, strDicNo)
        intRowCount += 1
        k.行 = intRowCount
        lstKisotankaItiran.Add(k)
    End Sub

    ''' <summary>
    ''' Adds the registered prices (gdic登録単価, T040 records) whose code is the given code (the code entered in the
    ''' legend, 凡例の表示) to the pick list.
    ''' </summary>
    Public Sub List登録単価追加(ByVal strRecKey As String, ByRef intRowCount As Integer, ByVal recTankahyoMeisai As Tankahyou_Meisai,
                             ByVal dic設定 As Dictionary(Of String, Object), ByVal strCode As String, ByRef lstKisotankaItiran As List(Of KisoTanka),
                             ByVal strYOBIDASI_val As String, ByVal str条件種別 As String, ByVal dicM901_設定 As Dictionary(Of String, String),
                             ByVal lstKisoTanka As List(Of KisoTanka))
        If String.IsNullOrWhiteSpace(strCode) OrElse H2_SP_Yobidashi.gdic登録単価 Is Nothing Then Exit Sub
        Dim sd As New SkStringData
        For Each kvp In H2_SP_Yobidashi.gdic登録単価
            Dim strA001 As String = sd.PrmGet(kvp.Value, "A001", vbTab)
            If strA001 = "" Then Continue For
            If strA001 = strCode OrElse コード_先頭3バイト削除(strA001) = コード_先頭3バイト削除(strCode) Then
                JyokenItiran_Disp_AddList(kvp.Value, kvp.Key, intRowCount, recTankahyoMeisai, dic設定, strCode, lstKisotankaItiran, strYOBIDASI_val, str条件種別, dicM901_設定)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the pick-list entries that the order document's detail list (dic設定 "DicPdf明細一覧", entries with a
    ''' "コード") names: their name gets a leading ★. Nothing changes without that list.
    ''' </summary>
    Public Sub Pdf明細一覧チェック(ByVal dic設定 As Dictionary(Of String, Object), ByVal lstKisotankaItiran As List(Of KisoTanka), ByVal lstKisoTanka As List(Of KisoTanka))
        If dic設定 Is Nothing OrElse Not dic設定.ContainsKey("DicPdf明細一覧") OrElse lstKisotankaItiran Is Nothing Then Exit Sub
        Dim dicPdf = TryCast(dic設定("DicPdf明細一覧"), Dictionary(Of String, Object))
        If dicPdf Is Nothing OrElse dicPdf.Count = 0 Then Exit Sub
        Dim lstCode As New List(Of String)
        For Each kvp In dicPdf
            Dim d = TryCast(kvp.Value, Dictionary(Of String, Object))
            If d IsNot Nothing AndAlso d.ContainsKey("コード") AndAlso d("コード") IsNot Nothing Then lstCode.Add(d("コード").ToString)
        Next
        For Each k In lstKisotankaItiran
            If String.IsNullOrWhiteSpace(k.コード) Then Continue For
            If lstCode.Contains(k.コード) AndAlso Not If(k.名称, "").StartsWith("★") Then k.名称 = "★" & k.名称
        Next
    End Sub

    ''' <summary>The recorded (learned) choice for the condition title: dicSelectedJoken first, then the learning dictionary; "" when none.</summary>
    Public Function GetSentakuJyokenGakusyuValue(ByVal intGyo As Integer, ByVal strTitle As String, ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer,
                                                 ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                                 ByVal dicSelectedJoken As Dictionary(Of String, String)) As String
        If String.IsNullOrWhiteSpace(strTitle) Then Return ""
        If dicSelectedJoken IsNot Nothing AndAlso dicSelectedJoken.ContainsKey(strTitle) Then Return dicSelectedJoken(strTitle)
        If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(strTitle) Then Return H2_SP_Yobidashi.gdicGakusyu(strTitle)
        Return ""
    End Function

    ''' <summary>Records the choice made for the condition title, for the next time the list is shown.</summary>
    Public Sub SentakuJyokenGakusyu(ByVal intGyo As Integer, ByVal strTitle As String, ByVal strValue As String, ByVal strJyoken As String(),
                                    ByVal intMaxRow_Jyoken As Integer, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                    ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dicSelectedJoken As Dictionary(Of String, String))
        If String.IsNullOrWhiteSpace(strTitle) Then Exit Sub
        If dicSelectedJoken Is Nothing Then dicSelectedJoken = New Dictionary(Of String, String)
        dicSelectedJoken(strTitle) = If(strValue, "")
    End Sub

    ''' <summary>
    ''' The history of choices before the current row, as the carried-over conditions are keyed: the chosen values of
    ''' rows 0 .. intCurrentGyo-1 joined by "[,]", then the current title. intCount gets the number of rows used.
    ''' </summary>
    Public Function GetSentakuJokenRireki(ByRef intCount As Integer, ByVal intCurrentGyo As Integer, ByVal strTitle As String, ByVal strJyoken As String(),
                                          ByVal intMaxRow_Jyoken As Integer, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                          ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As String
        Dim lst As New List(Of String)
        intCount = 0
        If lstJyokenMeisai IsNot Nothing Then
            For i As Integer = 0 To Math.Min(intCurrentGyo, lstJyokenMeisai.Count) - 1
                lst.Add(Split(Split(If(lstJyokenMeisai(i).選択条件, ""), "[,]")(0), "[_]")(0))
                intCount += 1
            Next
        End If
        lst.Add(If(strTitle, ""))
        Return String.Join("[,]", lst)
    End Function

    ''' <summary>
    ''' A base price chosen from the list (dicNo in strdicNo) for the condition str摘要名称: it is recorded as the
    ''' condition's learned choice and the table is recalculated with it.
    ''' </summary>
    Public Sub KisoItiranHyoji_Sub(ByVal strItiranMode As String, ByVal strdicNo As String, ByVal str摘要名称 As String, ByVal strジャンル As String,
                                   ByVal strHacyusya As String, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                                   ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                   ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                                   ByVal lstKisoTanka As List(Of KisoTanka), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                   ByVal IsEnableItiranSentakuGakysyu As Boolean, ByVal strJyoken As String(), ByVal intMaxRow_Jyoken As Integer,
                                   ByRef dicSelectedJoken As Dictionary(Of String, String), ByRef dicHosei As Dictionary(Of String, Decimal),
                                   ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                                   ByRef dicAtaiTiku As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object),
                                   ByVal dic発注者別_基準単価 As Dictionary(Of String, String))
        If String.IsNullOrWhiteSpace(strdicNo) Then Exit Sub
        If IsEnableItiranSentakuGakysyu Then SentakuJyokenGakusyu(0, str摘要名称, strdicNo, strJyoken, intMaxRow_Jyoken, lstJyoken, lstJyokenMeisai, dicSelectedJoken)
        Saikensan_sub(strItiranMode, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTnkahyoHensu, lstKisoTanka,
                      lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicHosei, dicShiki_Hosei_Moji,
                      dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価)
    End Sub

    ''' <summary>
    ''' Adds a star (★) entry to the star dictionary for a base price the order document names: key = the code
    ''' without its first 3 bytes, value = the display name. Only in 選択条件 mode with the star display on (the caller checks).
    ''' </summary>
    Public Sub JyokenItiran_Disp_AddList_hoshi(ByVal dic設定 As Dictionary(Of String, Object), ByVal strKisoCode As String, ByVal strCode5 As String,
                                               ByVal str選択コン基準コード As String, ByVal strName As String, ByVal strNo As String,
                                               ByVal str県コード As String, ByVal strOption As String, ByVal str表示名 As String,
                                               ByVal strタイトル As String, ByRef dicHoshi As Object)
        If dicHoshi Is Nothing Then Exit Sub
        Dim strKey As String = コード_先頭3バイト削除(If(strCode5, ""))
        If strKey = "" Then Exit Sub
        If Not dicHoshi.ContainsKey(strKey) Then dicHoshi.Add(strKey, "★" & If(str表示名, ""))
    End Sub

    ''' <summary>
    ''' Replaces detail row intGyo with the base price of the given code (KisoKensaku): code, name, spec, unit and price
    ''' of the row and of its T040 record, and learns the replacement under SPKijyun_Code &amp; "_置換".
    ''' resultMode gets "置換" when the row was replaced, "" otherwise.
    ''' </summary>
    Public Sub Chikan_Jiko_Sub(ByVal intGyo As Integer, ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass),
                               ByVal lstKisoTanka As List(Of KisoTanka), ByRef resultMode As String, ByVal dic設定 As Dictionary(Of String, Object),
                               ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal strShiteiCode As String, ByVal strShiteiA004 As String,
                               ByVal strMode As String, ByVal strタイトル As String)
        resultMode = ""
        If lstTankahyoMeisai Is Nothing OrElse intGyo < 0 OrElse intGyo >= lstTankahyoMeisai.Count Then Exit Sub
        If String.IsNullOrWhiteSpace(strShiteiCode) Then Exit Sub
        Dim k As KisoTanka = KisoKensaku(strShiteiCode, lstKisoTanka, "", dic設定).FirstOrDefault
        If k Is Nothing Then Exit Sub
        Dim sd As New SkStringData
        Dim m = lstTankahyoMeisai(intGyo)
        m.A001 = k.A001
        m.名称 = k.名称
        m.規格 = k.規格
        m.単位 = k.単位
        If k.基準単価 <> 0 Then m.単価 = k.基準単価
        m.dicNo = k.dicNo
        Dim strKey As String = "T040_" & (intGyo + 1).ToString
        If H2_SP_Yobidashi.gdicT040.ContainsKey(strKey) Then
            Dim strRec As String = H2_SP_Yobidashi.gdicT040(strKey)
            strRec = sd.PrmSet(strRec, "A001=" & k.A001, vbTab)
            strRec = sd.PrmSet(strRec, "A011=" & sd.KeywordHenkanToKey(k.名称), vbTab)
            strRec = sd.PrmSet(strRec, "A012=" & sd.KeywordHenkanToKey(k.規格), vbTab)
            strRec = sd.PrmSet(strRec, "A014=" & sd.KeywordHenkanToKey(k.単位), vbTab)
            H2_SP_Yobidashi.gdicT040(strKey) = strRec
        End If
        Dim strSP As String = sd.PrmGet(m.M900, "SPKijyun_Code")
        If strSP <> "" Then
            H2_SP_Yobidashi.gdicGakusyu(コード_先頭3バイト削除(strSP) & "_置換") = "M900_名称編集=" & k.名称 & ";M900_規格編集=" & k.規格 & ";M900_単位編集=" & k.単位
        End If
        resultMode = "置換"
    End Sub

    ''' <summary>
    ''' The code check of the code-entry box: the base prices the favourites' code search (Kiniri_ViewModel.コード検索)
    ''' finds for the code; the single hit, or Nothing with the reason in strMsg.
    ''' </summary>
    Public Shared Function コード入力チェック(ByVal strCode As String, ByVal dic設定 As Dictionary(Of String, Object), ByRef strMsg As String) As H2Classes.Model.KensakuTaisyoMeisai_Model
        strMsg = ""
        If String.IsNullOrWhiteSpace(strCode) Then
            strMsg = "コードが入力されていません。"
            Return Nothing
        End If
        Dim lst = New H2.Kiniri.Kiniri_ViewModel().コード検索(strCode, dic設定)
        If lst Is Nothing OrElse lst.Count = 0 Then
            strMsg = "コード" & strCode & "が見つかりません。"
            Return Nothing
        End If
        If lst.Count > 1 Then
            strMsg = "コード" & strCode & "に該当する単価が複数あります。"
            Return Nothing
        End If
        Return lst(0)
    End Function

    ''' <summary>
    ''' Re-evaluates the rows' list-definition choice (詳細な指定) after a condition changed: a row whose condition is
    ''' no longer chosen loses the detail chosen for it.
    ''' </summary>
    Public Sub 判定式を評価して条件の一覧定義選択を再評価(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal dic設定 As Dictionary(Of String, Object))
        If lstJyokenMeisai Is Nothing Then Exit Sub
        For Each jm In lstJyokenMeisai
            If String.IsNullOrWhiteSpace(jm.選択条件) AndAlso Not String.IsNullOrWhiteSpace(jm.詳細な指定) Then jm.詳細な指定 = ""
        Next
    End Sub

End Class
