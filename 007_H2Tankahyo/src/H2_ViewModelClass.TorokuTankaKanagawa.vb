' Reorders a list of display rows so that rows marked with "●" or "[登録]" whose names resolve to
' exactly one search hit come first. The public function builds a keyword from the list title and
' selection condition. It then picks one of three matching paths from the global gstr条件_発注者 text,
' the gblnEH公土研 flag and the "DicPdf明細一覧" entries in the settings. Each path calls 登録単価チェック, which
' wraps ViewModel_Kensaku.検索キーワード解析_検索実行 and falls back to a fixed keyword-substitution table.
' Both functions use 登録単価_神奈川県県土整備局_乳剤チェック to reject pairs that mix "アスコン" and "乳剤" style items.
' Matched rows get ID -2, other scored rows get 90, and the result is the kept rows sorted by ID.
Option Explicit On

Imports System.Collections.Generic
Imports System.Dynamic
Imports System.Linq
Imports H2.Tankahyo.Tankahyou_Meisai
Imports H2Classes
Imports H2Classes.H2Enum
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF

Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' 登録単価一覧（神奈川県県土整備局）
    ''' </summary>
    Public Function 登録単価_神奈川県県土整備局(ByVal strMode As String, ByVal lst As List(Of ListClass),
        ByVal lstTnakahyoMeisai As List(Of Tankahyou_Meisai), ByVal str一覧タイトル As String, ByVal str一覧選択条件 As String, dic設定 As Dictionary(Of String, Object)) As List(Of ListClass)
        ' Quick exit: only rows whose Disp begins with "●" or "[登録]" are ever re-scored, so when
        ' none is present the input list is returned as is, unsorted. A Disp of just "●" (length
        ' 1) does not count as marked here.
        Try
            Dim disp As Boolean = False
            For Each item In lst
                If item.Disp.Length > 1 Then
                    If item.Disp.Substring(0, 1) = "●" OrElse item.Disp.StartsWith("[登録]") Then
                        disp = True
                        Exit For
                    End If
                End If
            Next
            If disp = False Then Return lst
            Dim dic As New SkClasses.Common.Dictionary

            Dim skData As New SkClasses.Common.SkStringMath.SkStringData
            Dim ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku

            Dim dic明細 As New Dictionary(Of String, Object)
            ' Without the "DicPdf明細一覧" entry, dic明細 stays empty. That rules out the first two
            ' paths below, so only the 川崎市/横浜市/gblnEH公土研 path can then keep marked rows.
            If dic設定.ContainsKey("DicPdf明細一覧") Then
                dic明細 = dic設定.Item("DicPdf明細一覧")
            End If

            Dim lstTemp As New List(Of ListClass)

            Dim strKeyWord As String = skData.skReplace(str一覧タイトル, "種類", "")

            ' 一覧テキストの整形

            strKeyWord = ViewModel_Kensaku.MojiSeiri_Itigenka(str一覧タイトル) & " " & ViewModel_Kensaku.MojiSeiri_Itigenka(Split(str一覧選択条件, "[絞込")(0))
            ' Removal order matters: "各種" goes before the single "種", otherwise "各種" would leave a
            ' stray "各".
            strKeyWord = skData.skReplace(strKeyWord, "各種", "")
            strKeyWord = skData.skReplace(strKeyWord, "材料", "")
            strKeyWord = skData.skReplace(strKeyWord, "の一覧", "")
            strKeyWord = skData.skReplace(strKeyWord, "種", "")
            ' Keywords naming either of these two materials get ":アスコン" appended, and that
            ' extended keyword is what every search below receives.
            If strKeyWord.Contains("締固め後密度") Or strKeyWord.Contains("瀝青安定処理材") Then
                '特殊条件
                strKeyWord = strKeyWord & ":アスコン"
            End If
            If strKeyWord Is Nothing Then strKeyWord = ""
            Dim int使用数量 As Integer = 0
            ' First path: 大阪府 with detail entries and the flag off. In 詳細列 mode the list is
            ' returned untouched and unsorted.
            If gstr条件_発注者.Contains("大阪府") AndAlso dic明細.Count > 0 AndAlso gblnEH公土研 = False Then

                If strMode = "詳細列" Then
                    Return lst
                End If

                For Each item In dic明細
                    If TypeOf item.Value Is Dictionary(Of String, Object) Then
                        Dim strSP区分 As String = Nothing
                        Dim dicTemp As Dictionary(Of String, Object) = CType(item.Value, Dictionary(Of String, Object))

                        If dicTemp.ContainsKey("SP区分") Then

                            ' Only detail entries whose non-blank "SP区分" appears inside the title
                            ' take part. When several entries qualify, the same rows are tested
                            ' again for each one.
                            strSP区分 = dicTemp("SP区分")
                            If String.IsNullOrWhiteSpace(strSP区分) = False Then
                                If str一覧タイトル.Contains(strSP区分) Then
                                    Dim lstkeydata As New List(Of KensakuTaisyoMeisai_Model)
                                    Dim lstkekka As New List(Of KensakuTaisyoMeisai_Model)
                                    Dim Data明細 As New KensakuTaisyoMeisai_Model
                                    ' Data明細 is one shared instance: its 名称 is overwritten per row
                                    ' and lstkeydata is cleared first, so each search sees exactly
                                    ' one candidate.
                                    For Each item_List In lst
                                        lstkeydata.Clear()
                                        If item_List.Disp.StartsWith("●") OrElse item_List.Disp.StartsWith("[登録]") Then
                                            ' The name used for matching is the normalized,
                                            ' narrowed Disp, cut before its last "[".
                                            Data明細.名称 = StrConv(ViewModel_Kensaku.MojiSeiri_Itigenka(item_List.Disp), VbStrConv.Narrow)
                                            If Data明細.名称.LastIndexOf("[") > -1 Then Data明細.名称 = Data明細.名称.Substring(0, Data明細.名称.LastIndexOf("["))
                                            lstkeydata.Add(Data明細)

                                            ' A unique hit marks the row -2 and keeps it. A row
                                            ' already at -2 from an earlier detail entry is kept
                                            ' even if this entry misses. Marked rows that never
                                            ' reach -2 are absent from the result, because the
                                            ' final loop appends only unmarked rows.
                                            If (登録単価チェック(strKeyWord, dic設定, lstkeydata).Count = 1) Then
                                                item_List.ID = -2
                                                If lstTemp.Contains(item_List) = False Then lstTemp.Add(item_List)
                                            ElseIf item_List.ID = -2 Then
                                                If lstTemp.Contains(item_List) = False Then lstTemp.Add(item_List)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                Next

            ElseIf gstr条件_発注者.Contains("川崎市") = False AndAlso gstr条件_発注者.Contains("横浜市") = False AndAlso gblnEH公土研 = False AndAlso dic明細.Count > 0 Then
                ' Second path: any 発注者 other than 川崎市 or 横浜市 (大阪府 never gets here, having met the
                ' first path's conditions), flag off, detail entries present. Each detail entry's
                ' "コード" is compared with the code between "【" and "】" in marked rows.
                For Each item In dic明細
                    If item.Value.GetType().Name = "Dictionary`2" AndAlso item.Value.containskey("標準コード") = True Then
                        Dim strTemp As String = item.Value("標準コード")
                        If strTemp IsNot Nothing AndAlso strTemp.Length > 1 AndAlso strTemp.Substring(0, 1) = "Z" Then
                            int使用数量 = int使用数量 + 1
                        End If
                        Dim srtコード As String = item.Value("コード")
                        Dim strCode As String = ""
                        For Each item_List In lst
                            ' "【" must sit after position 0 and before "】"; for example,
                            ' "●【A12】名称" yields strCode "A12".
                            If item_List.Disp.IndexOf("【") > 0 AndAlso item_List.Disp.IndexOf("【") < item_List.Disp.IndexOf("】") Then
                                strCode = item_List.Disp.Substring(item_List.Disp.IndexOf("【") + 1, item_List.Disp.IndexOf("】") - item_List.Disp.IndexOf("【") - 1)
                                If strCode = srtコード Then
                                    If item_List.Disp.Substring(0, 1) = "●" OrElse item_List.Disp.StartsWith("[登録]") Then
                                        ' Once a marked row carries the entry's code, every marked
                                        ' row with that same code, including the row itself, is
                                        ' scored here.
                                        For Each item_List2 In lst
                                            If item_List2.Disp.StartsWith("●") OrElse item_List2.Disp.StartsWith("[登録]") Then
                                                If item_List2.Disp.IndexOf("【") > 0 AndAlso item_List2.Disp.IndexOf("【") < item_List2.Disp.IndexOf("】") Then
                                                    If strCode = item_List2.Disp.Substring(item_List2.Disp.IndexOf("【") + 1, item_List2.Disp.IndexOf("】") - item_List2.Disp.IndexOf("【") - 1) Then
                                                        Dim pdf参照単価 As String
                                                        Dim strKubun As String = ""
                                                        Dim int一致順 As Integer = -1
                                                        Dim int明細順 As Integer = -1
                                                        ' strKubun is the title text before the first "_"; a
                                                        ' title without "_" uses the whole title.
                                                        strKubun = Split(str一覧タイトル, "_")(0)
                                                        ' A key "明細_3" gives int明細順 2, a zero-based
                                                        ' position; a non-numeric key leaves -1.
                                                        If IsNumeric(skData.skReplace(item.Key, "明細_", "")) = True Then
                                                            int明細順 = CInt(skData.skReplace(item.Key, "明細_", "")) - 1
                                                        End If
                                                        Dim int明細順計算 As Integer = -1
                                                        ' Walks the detail rows counting only those whose
                                                        ' M900 "SPkubun" lacks "Xr", so "Xr" rows do not
                                                        ' shift positions. The counter starts at -1, so the
                                                        ' first counted row gets position 0.
                                                        For Each itemT040_meisai In lstTnakahyoMeisai
                                                            If skData.PrmGet(itemT040_meisai.M900, "SPkubun").Contains("Xr") = False Then
                                                                int明細順計算 = int明細順計算 + 1
                                                            End If
                                                            ' 区分が一覧の種類と合って、順が一致する場合、処理 または　乳剤チェック
                                                            If int明細順計算 = int明細順 Then
                                                                If skData.PrmGet(itemT040_meisai.M900, "SPkubun") = strKubun Then
                                                                    If 登録単価_神奈川県県土整備局_乳剤チェック(item_List2.Disp, strKeyWord) Then
                                                                        item_List2.ID = -2
                                                                    End If
                                                                End If
                                                                Exit For
                                                            End If
                                                        Next
                                                        ' Rows not yet marked fall back to a name search,
                                                        ' but only in 詳細列 mode or when there are no detail
                                                        ' rows; otherwise they get 90.
                                                        If item_List2.ID > -2 Then
                                                            If (strMode = "詳細列" And lstTnakahyoMeisai IsNot Nothing) OrElse lstTnakahyoMeisai.Count = 0 Then
                                                                Dim lstkeydata As New List(Of KensakuTaisyoMeisai_Model)
                                                                Dim lstkekka As New List(Of KensakuTaisyoMeisai_Model)
                                                                Dim Data明細 As New KensakuTaisyoMeisai_Model
                                                                Data明細.名称 = StrConv(ViewModel_Kensaku.MojiSeiri_Itigenka(item_List2.Disp), VbStrConv.Narrow)
                                                                ' The searched name is the text after the last "】"
                                                                ' and before the last "[" of the normalized Disp.
                                                                If Data明細.名称.LastIndexOf("】") > -1 AndAlso Data明細.名称.Length > Data明細.名称.LastIndexOf("】") Then Data明細.名称 = Data明細.名称.Substring(Data明細.名称.LastIndexOf("】") + 1)
                                                                If Data明細.名称.LastIndexOf("[") > -1 Then Data明細.名称 = Data明細.名称.Substring(0, Data明細.名称.LastIndexOf("["))
                                                                lstkeydata.Add(Data明細)
                                                                lstkekka = 登録単価チェック(strKeyWord, dic設定, lstkeydata)
                                                                ' A blank keyword never marks a row, even when the
                                                                ' search returns one hit.
                                                                If String.IsNullOrWhiteSpace(strKeyWord) = False AndAlso lstkekka.Count = 1 Then
                                                                    item_List2.ID = -2
                                                                Else
                                                                    item_List2.ID = 90
                                                                End If
                                                            Else
                                                                item_List2.ID = 90
                                                            End If
                                                        End If
                                                        ' pdf参照単価 is read from the global gdicT040("T040_0")
                                                        ' entry: its "M900" value is taken with tab as
                                                        ' separator, and "pdf参照単価" is then read from that
                                                        ' text.
                                                        pdf参照単価 = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf参照単価")
                                                        ' A row is kept in 詳細列 mode, when it is marked -2,
                                                        ' or when pdf参照単価 is non-blank. The Contains test
                                                        ' stops a row being added twice when several detail
                                                        ' entries share a code.
                                                        If strMode = "詳細列" OrElse item_List2.ID < 0 OrElse (String.IsNullOrWhiteSpace(pdf参照単価) = False Or gstr条件_発注者.Contains("川崎市")) Then
                                                            If lstTemp.Contains(item_List2) = False Then lstTemp.Add(item_List2)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next


            ElseIf gstr条件_発注者.Contains("川崎市") OrElse gstr条件_発注者.Contains("横浜市") OrElse gblnEH公土研 = True Then

                ' Third path: 川崎市, 横浜市 or the gblnEH公土研 flag. Every marked row is scored directly,
                ' with no detail entries needed, once it passes the pdf参照単価 filter below.
                For Each item_List In lst
                    Dim lstkeydata As New List(Of KensakuTaisyoMeisai_Model)
                    Dim lstkekka As New List(Of KensakuTaisyoMeisai_Model)
                    If item_List.Disp.StartsWith("●") OrElse item_List.Disp.StartsWith("[登録]") Then
                        Dim pdf参照単価 As String
                        pdf参照単価 = skData.PrmGet(skData.PrmGet(gdicT040("T040_0"), "M900", vbTab), "pdf参照単価")
                        If gstr条件_発注者.Contains("川崎市") OrElse gstr条件_発注者.Contains("横浜市") OrElse gblnEH公土研 = True Then
                            If String.IsNullOrWhiteSpace(pdf参照単価) Then
                                ' pdf参照単価がない場合、一覧に表示しない。
                                Continue For
                            End If


                            Dim strDisp As String = item_List.Disp

                            ' strDisp becomes the text between the first "【" and the next "】";
                            ' rows without both brackets compare with an empty code.
                            If strDisp.IndexOf("【") > -1 AndAlso strDisp.IndexOf("】") > -1 Then
                                strDisp = strDisp.Substring(strDisp.IndexOf("【") + 1)
                                strDisp = strDisp.Substring(0, strDisp.IndexOf("】"))
                            Else
                                strDisp = ""
                            End If

                            ' pdf参照単価 holds "|"-separated records. Attribute names come from the
                            ' first record and are used to read the values out of each record.
                            Dim strP単価項目 As String() = skData.ParameterCenter属性名配列(Split(pdf参照単価, "|")(0))

                            Dim boolP単価一致 As Boolean = False
                            For Each item単価 In Split(pdf参照単価, "|")
                                Dim strP単価 As String() = skData.ParameterCenter値取出(item単価, strP単価項目)
                                ' A record matches when it yields at least two values, its first
                                ' value contains a tab, and the second tab field of its second
                                ' value equals the row's code. A row with no matching record is
                                ' skipped and so is absent from the result.
                                If strP単価.Count > 1 AndAlso Split(strP単価(0), vbTab).Count > 1 AndAlso Split(strP単価(1), vbTab)(1) = strDisp Then
                                    boolP単価一致 = True
                                End If
                            Next
                            If boolP単価一致 = False Then
                                Continue For
                            End If
                        End If
                        Dim data明細 As New KensakuTaisyoMeisai_Model
                        data明細.名称 = StrConv(ViewModel_Kensaku.MojiSeiri_Itigenka(item_List.Disp), VbStrConv.Narrow)
                        ' Unlike the second path, this cuts after the first "】" and before the
                        ' first "[", and only when both brackets of the pair are present.
                        If data明細.名称.Contains("【") AndAlso data明細.名称.Contains("】") Then data明細.名称 = data明細.名称.Substring(data明細.名称.IndexOf("】") + 1)
                        If data明細.名称.Contains("[") AndAlso data明細.名称.Contains("]") Then data明細.名称 = data明細.名称.Substring(0, data明細.名称.IndexOf("["))
                        ' The normalized keyword is stored back, so later rows start from the
                        ' normalized form.
                        strKeyWord = ViewModel_Kensaku.MojiSeiri_Itigenka(strKeyWord)
                        lstkeydata.Add(data明細)
                        lstkekka = 登録単価チェック(strKeyWord, dic設定, lstkeydata)
                        ' Exactly one hit gives -2, otherwise 90. Both are added here, so in this
                        ' path unmatched rows stay in the list but sort after matched ones.
                        If lstkekka.Count = 1 Then
                            item_List.ID = -2
                        Else
                            item_List.ID = 90

                        End If
                        lstTemp.Add(item_List)
                    End If
                Next
            End If
            ' Unmarked rows are appended after the scored ones and keep their existing IDs.
            For Each item In lst
                If item.Disp.StartsWith("●") = False AndAlso item.Disp.StartsWith("[登録]") = False Then
                    lstTemp.Add(item)
                End If
            Next
            ' OrderBy is stable, so rows with equal IDs keep the order in which they were added,
            ' and -2 rows precede 90 rows.
            lst = lstTemp.OrderBy(Function(a) a.ID).ToList
        Catch ex As Exception
            ' Any exception is written to both the event log and the file log, and the caller then
            ' receives Nothing instead of a list.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
        Return lst
    End Function
    ''' <summary>
    ''' Runs the keyword search over a candidate list (callers pass one row) and returns either a
    ''' single hit or an empty list. dic設定 is passed through dicCopy into a local dictionary, where
    ''' "階層" is cleared and "モード" set to "検索_2" for the search.
    ''' </summary>
    Private Function 登録単価チェック(ByVal strKeyWord As String, ByVal dic設定 As Dictionary(Of String, Object),
                               ByVal lstTankahyoItiran As List(Of KensakuTaisyoMeisai_Model)) As List(Of KensakuTaisyoMeisai_Model)
        Dim skDic As New SkClasses.Common.Dictionary
        Dim ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
        Dim Row_Select_検索キーワード As New Row_Select_検索キーワード
        Dim str警告 As String = ""
        Dim intCount As Integer = 1
        Dim lstKeykekka As New List(Of KensakuTaisyoMeisai_Model)

        Dim dic階層キーワード As New Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of String, Object)
        skDic.dicCopy(dic, dic設定)
        skDic.ValueSet(dic, "階層", "")
        Row_Select_検索キーワード.名称_規格 = strKeyWord
        skDic.ValueSet(dic, "モード", "検索_2")
        lstKeykekka = ViewModel_Kensaku.検索キーワード解析_検索実行(lstTankahyoItiran, Row_Select_検索キーワード, str警告, dic, dic階層キーワード)
        Dim Data明細 As New KensakuTaisyoMeisai_Model

        ' Zero or several hits: the search is retried with substitute keywords. For each
        ' "left_right" pair whose left part occurs in the original keyword, the right part alone
        ' is searched.
        If lstKeykekka.Count <> 1 Then
            ' 同じ単価が複数ある場合
            intCount = 0
            Dim strTempKeyWord As String = strKeyWord
            lstKeykekka.Clear()
            For Each item特殊 In Split("以上_アスコン[,]管_管[,]水路_側溝[,]銘板_名板[,]車止_材料費[,]固化剤_固化材[,]ふとんかご_じゃかご[,]ふとんかご_ふとんかご[,]詰石_詰石[,]シ－ト_吸出防止材[,]溶接金網_溶接金網", "[,]")
                strKeyWord = strTempKeyWord
                If String.IsNullOrWhiteSpace(item特殊) = False AndAlso Split(item特殊, "_").Count = 2 Then
                    Dim keyword2 As String = Split(item特殊, "_")(0)
                    Dim keyword3 As String = Split(item特殊, "_")(1)
                    If strKeyWord.Contains(keyword2) Then
                        strKeyWord = keyword3
                        Row_Select_検索キーワード.名称_規格 = strKeyWord
                        skDic.ValueSet(dic, "モード", "検索_2")
                        lstKeykekka = ViewModel_Kensaku.検索キーワード解析_検索実行(lstTankahyoItiran, Row_Select_検索キーワード, str警告, dic, dic階層キーワード)
                        ' Each substitute that yields exactly one hit copies that hit's 名称, ポイント
                        ' and M900 and adds one to intCount.
                        If String.IsNullOrWhiteSpace(strKeyWord) = False AndAlso lstKeykekka.Count = 1 Then
                            Data明細.名称 = lstKeykekka(0).名称
                            Data明細.ポイント = lstKeykekka(0).ポイント
                            Data明細.M900 = lstKeykekka(0).M900

                            intCount = intCount + 1
                        End If
                    End If

                End If
            Next
            lstKeykekka.Clear()
            ' The fallback succeeds only when exactly one pair produced a unique hit. A keyword
            ' containing "ふとんかご" tries both "じゃかご" and "ふとんかご"; if both hit once, intCount is 2
            ' and nothing is returned.
            If intCount = 1 Then
                lstKeykekka.Add(Data明細)
            End If
        End If

        ' A single hit must also pass the 乳剤 check against the keyword. After the fallback loop,
        ' strKeyWord is the original keyword, or "溶接金網" if the last pair applied.
        If lstKeykekka.Count = 1 AndAlso 登録単価_神奈川県県土整備局_乳剤チェック(lstKeykekka(0).名称, strKeyWord) Then
            ' A hit whose name has "乳剤" is dropped when the keyword lacks "乳剤".
            If lstKeykekka(0).名称.Contains("乳剤") And strKeyWord.Contains("乳剤") = False Then
                lstKeykekka.Clear()
            End If
        Else
            lstKeykekka.Clear()
        End If
        Return lstKeykekka
    End Function
    ''' <summary>
    ''' Returns False for name/keyword pairs that fall into the conflicting combinations below, and
    ''' True otherwise.
    ''' </summary>
    Private Function 登録単価_神奈川県県土整備局_乳剤チェック(str名称 As String, strKeyWord As String) As Boolean
        ' Both strings are widened so half-width input, such as "CO" or half-width katakana,
        ' matches the full-width literals below.
        str名称 = StrConv(str名称, VbStrConv.Wide)
        strKeyWord = StrConv(strKeyWord, VbStrConv.Wide)
        ' Collapsing "アスコン乳剤" to "乳剤" makes that name count as 乳剤 only: name "アスコン乳剤" with keyword
        ' "アスコン" returns False.
        str名称 = skData.skReplace(str名称, "アスコン乳剤", "乳剤")
        ' False when one side has "アスコン" and the other "乳剤". Otherwise, if both contain "ＣＯ" after
        ' ToUpper, it is False when only the name has "ブロック". If they do not both contain "ＣＯ", it
        ' is False when the keyword has "詰石" and the name has "ふとんかご" or "じゃかご".
        Return Not ((str名称.Contains("アスコン") AndAlso strKeyWord.Contains("乳剤")) OrElse (str名称.Contains("乳剤") AndAlso strKeyWord.Contains("アスコン"))) _
                            AndAlso If(str名称.ToUpper.Contains("ＣＯ") AndAlso strKeyWord.ToUpper.Contains("ＣＯ"),
                                       Not (str名称.Contains("ブロック") AndAlso strKeyWord.Contains("ブロック") = False),
                                       Not (strKeyWord.Contains("詰石") AndAlso (str名称.Contains("ふとんかご") OrElse str名称.Contains("じゃかご"))))
    End Function
End Class
