' Matches orderer line items against standard line items for unit-price tables, and builds the
' keyed parameter strings those comparisons use. Yomikomi_積上_Meisai and Yomikomi_SekoP_Meisai_明細一覧
' pull the order's PDF item list out of the header string under T040_0 and M900.
' Yomikomi_SekoP_Meisai_明細一覧 also strips the category heading rows and records their ratios.
' Yomikomi_SekoP_Meisai then builds one entry per SP code from the Tankahyou_Meisai rows and
' merges PDF items into it, reading the list under DicPdf明細一覧, the key Yomikomi_SekoP_Meisai_明細一覧
' writes. GetChikanKoho decides whether an order item needs a replacement code, normalizing both
' sides through GetHacyuJyokenValue_MojiSeiri_名称_規格 so its substring tests compare like forms.
' Every method logs exceptions to the event log and the file log, then returns a fallback value
' instead of throwing.
Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' Normalizes text with MojiSeiri_Itigenka and then deletes every "×", so GetChikanKoho's
    ''' substring tests and GetChikanKoho_Code's dictionary keys all work on one form. Returns ""
    ''' when either step throws, which callers cannot tell apart from text that normalizes to empty.
    ''' </summary>
    Public Function GetHacyuJyokenValue_MojiSeiri_名称_規格(str文字列) As String
        Try
            str文字列 = New H2Classes.ViewModel.ViewModel_Kensaku().MojiSeiri_Itigenka(str文字列)

            str文字列 = skData.skReplace(str文字列, "×", "")

            Return str文字列

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Picks the display name of option int条件番号 from lstCombo, using it as a zero-based index. For
    ''' the 掘削 table with orderer 岡山市 or blank and title 施工数量, only option 2 is accepted and it is
    ''' remapped to index 0. Any other number in that case shows a message and yields "".
    ''' </summary>
    Private Function GetHacyuJyokenValue_Check(strHacyusya As String, strTnkahyoMei As String, int条件番号 As Integer,
                                               lstCombo As List(Of ListClass), str選択値 As String, SentakuJyokenTitle As String) As String

        Try
            Select Case strTnkahyoMei
                Case "掘削"
                    Select Case strHacyusya
                        Case "岡山市", ""
                            If SentakuJyokenTitle = "施工数量" Then
                                If int条件番号 = 2 Then
                                    int条件番号 = 0
                                Else
                                    System.Windows.MessageBox.Show("この単価表の条件は正しく判定できません。　条件タイトル：" & SentakuJyokenTitle & " 発注者指定条件：" & str選択値)
                                    Return ""
                                End If
                            End If
                        Case Else
                    End Select

                Case Else
            End Select

            ' An index past the end gives the same message and "". With three options, 3 > 2
            ' fails, and an empty list fails for every index from 0 up. A negative index is not
            ' caught here; it falls to the Catch and returns "" without a message.
            If int条件番号 > lstCombo.Count - 1 Then
                System.Windows.MessageBox.Show("この単価表の条件は正しく判定できません。　条件タイトル：" & SentakuJyokenTitle & " 発注者指定条件：" & str選択値)
                Return ""
            End If

            Return lstCombo(int条件番号).Name

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' 基準と合致する行を取得し、単価表の照合キーを取得する
    ''' </summary>
    ''' <param name="dic置換用リスト">置換用リスト</param>
    ''' <param name="lst基準データ">基準データ</param>
    ''' <param name="str基準_名称">照合行の名称</param>
    ''' <param name="str基準_規格">照合行の規格</param>
    ''' <param name="str発注者_名称">発注者請求書名称</param>
    ''' <param name="str発注者_規格">発注者請求書規格</param>
    Public Function GetChikanKoho(dic置換用リスト As Dictionary(Of String, String), lst基準データ As List(Of H2Classes.Model.MeisaiChikanClass),
                                 ByVal str基準_名称 As String, ByVal str基準_規格 As String,
                                 ByVal str発注者_名称 As String, ByVal str発注者_規格 As String) As String


        Try
            ' The standard name and spec are joined with ";" and normalized once, so every row's
            ' keywords are tested against the same string.
            Dim str基準_名称_規格 As String = GetHacyuJyokenValue_MojiSeiri_名称_規格(str基準_名称 & ";" & str基準_規格)
            Dim strTmp As String = ""

            ' Rows are tried in list order and the first whose keywords all appear wins, so the
            ' order of lst基準データ decides between overlapping rows. For example, keywords "A；B"
            ' match only when both A and B occur as substrings of the joined standard text.
            For Each mcdata As H2Classes.Model.MeisaiChikanClass In lst基準データ
                Dim strSplit照合リスト照合キーワード() As String = Split(GetHacyuJyokenValue_MojiSeiri_名称_規格(mcdata.照合キーワード), "；")
                Dim intFlg As Integer = 0
                For Each str照合キーワード In strSplit照合リスト照合キーワード
                    If str基準_名称_規格.Contains(str照合キーワード) = False Then
                        intFlg = 1
                        Exit For
                    End If
                Next

                ' intFlg still at 0 means no keyword was missing. The raw keyword string is kept
                ' and normalized again below.
                If intFlg = 0 Then
                    strTmp = mcdata.照合キーワード
                    Exit For
                End If
            Next

            ' A matching row whose 照合キーワード is empty also leaves strTmp blank, and is reported here
            ' as not found.
            If strTmp = "" Then
                System.Windows.MessageBox.Show("基準の機械・材料・労務の明細をリストからみつけられませんでした ⇒" & str基準_名称_規格)
                Return "エラー"
            End If

            strTmp = GetHacyuJyokenValue_MojiSeiri_名称_規格(strTmp)

            Dim strSplit照合リスト() As String = Split(strTmp, "；")
            ' The orderer side is joined with a tab, and this same normalized string is the lookup
            ' key passed to GetChikanKoho_Code.
            Dim str発注者_名称_規格 = GetHacyuJyokenValue_MojiSeiri_名称_規格(str発注者_名称 & vbTab & str発注者_規格)
            ' Only the first keyword missing from the client's text is acted on; the loop
            ' exits either way. The result is the replacement code when one is found, otherwise
            ' "置換なし", "エラー" when no standard row
            ' matched, and "" on an exception.
            For Each strSplit照合キーワード In strSplit照合リスト
                If str発注者_名称_規格.Contains(strSplit照合キーワード) = False Then
                    ' The dictionary key is the whole normalized orderer text, not the missing
                    ' keyword. A blank or whitespace-only code counts as not found.
                    If Trim(GetChikanKoho_Code(str発注者_名称_規格, dic置換用リスト)) <> "" Then
                        Return GetChikanKoho_Code(str発注者_名称_規格, dic置換用リスト)
                    Else
                        System.Windows.MessageBox.Show("基準の規格以外の明細が計上されていますが、自動で置き換えることができませんでした。" & vbNewLine &
                                                        "お手数ですが、「置換ボタン」をクリックして、手動で明細の置き換えを行ってください。" & vbNewLine &
                                                        "基準の規格:" & str基準_名称 & vbTab & str基準_規格 & vbNewLine &
                                                        "発注書規格:" & str発注者_名称 & vbTab & str発注者_規格)
                        ' After the message the loop stops, so the method falls through to "置換なし"
                        ' even though a keyword was missing.
                        Exit For
                    End If
                End If
            Next

            Return "置換なし"

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Looks up a replacement code by the normalized form of str名称_規格. Normalization is applied
    ''' here again, so dictionary keys are found only if they are already in that normalized form.
    ''' Gives "" when the key is absent or on error.
    ''' </summary>
    Private Function GetChikanKoho_Code(ByVal str名称_規格 As String, ByVal Dic置換用リスト As Dictionary(Of String, String)) As String
        Try
            If Dic置換用リスト.ContainsKey(GetHacyuJyokenValue_MojiSeiri_名称_規格(str名称_規格)) Then
                Return Dic置換用リスト(GetHacyuJyokenValue_MojiSeiri_名称_規格(str名称_規格))
            Else
                Return ""
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Meisai.dbをよみこみ、施工パターン明細を取得する
    ''' </summary>
    Public Function Yomikomi_SekoP_Meisai(ByRef Dic施工P明細 As Dictionary(Of String, String), ByVal lstTankahyo As List(Of Tankahyou_Meisai), ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        Try
            ' The ByRef dictionary is emptied first, so it holds only entries built in this call.
            ' A duplicate SPkubun among the rows makes Add throw, and the method then returns
            ' False.
            Dic施工P明細.Clear()

            For Each tp As Tankahyou_Meisai In lstTankahyo

                '基準明細を取得する
                Dim SP基準明細 = tp.M900
                Dim SPkubun = skData.PrmGet(SP基準明細, "SPkubun")

                If SPkubun.Trim = "" OrElse SPkubun.StartsWith("XXr") Then
                    'SPが空白もしくはXXrから始まる場合は非表示の行となる
                    Continue For
                End If

                ' When the flag setting is anything but "0" after trimming, codes containing Xr
                ' (such as "KXr") are also dropped. A missing flag key throws, and the method
                ' returns False.
                If dic設定("その他行等非表示機能使用フラグ").ToString.Trim <> "0" AndAlso SPkubun.Contains("Xr") Then
                    Continue For
                End If

                Dim strKey = SPkubun
                Dim SP基準名 = skData.PrmGet(SP基準明細, "SPKijyun_Meisyo")
                Dim SP基準コード = skData.PrmGet(SP基準明細, "SPKijyun_Code")
                Dim SP基準名称規格 = tp.名称 & " " & tp.規格
                Dim SP基準名称 = tp.名称
                Dim SP基準規格 = tp.規格


                Dim SP基準単位 = skData.PrmGet(SP基準明細, "SPKijyun_単位")
                Dim SP基準構成比 = skData.PrmGet(SP基準明細, "SPr")

                Dim 発注付加単位 = tp.単位
                Dim コード = tp.コード
                Dim 単価 = tp.単価
                Dim 対応コード = skData.PrmGet(SP基準明細, "対応コード")

                ' Each entry is a ";"-separated list of name=value pairs keyed by SPkubun.
                ' A6_A7_A8 joins three fields plus three spaces. Later steps overwrite CT_基準構成比
                ' through PrmSet and append the 発注 pairs.
                Dic施工P明細.Add(strKey,
                    "A6_A7_A8=" & tp.区分 & tp.ユーザー & tp.タイプ & "   " &
                    ";CT_基準名=" & SP基準名 &
                    ";CT_基準構成比=" & SP基準構成比 &
                    ";CT_基準単位=" & SP基準単位 &
                    ";CT=" & SP基準名称規格 &
                    ";CT_A001=" & tp.A001 &
                    ";CT_A014=" & 発注付加単位 &
                    ";CT_A004=" & コード &
                    ";CT_A011=" & SP基準名称 &
                    ";CT_A012=" & SP基準規格 &
                    ";CT_C012=" & 単価 &
                    ";CT_対応コード=" & 対応コード &
                    ";CT_基準コード=" & SP基準コード)
            Next

            Dim skdico As New SkClasses.Common.Dictionary
            ' Without a DicPdf明細一覧 setting the list stays empty, the second loop does nothing, and
            ' only the entries built above are returned.
            Dim dicPdf明細一覧 As New Dictionary(Of String, Object)
            If dic設定.ContainsKey("DicPdf明細一覧") Then dicPdf明細一覧 = dic設定("DicPdf明細一覧")
            ' Running total of composition ratios per category name. It is used to give each Xr
            ' row what remains of its category's header ratio.
            Dim dic区分別構成費 As New Dictionary(Of String, Decimal)
            For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧
                If TypeOf kvp.Value IsNot Dictionary(Of String, Object) Then Continue For
                Dim strKey = kvp.Key
                Dim strPdf明細区分 As String = skdico.ValueGet(dicPdf明細一覧(strKey), "SP区分", "")
                Dim str発注Pdf名称 As String = skdico.ValueGet(dicPdf明細一覧(strKey), "名称", "")
                Dim str発注Pdf規格 As String = skdico.ValueGet(dicPdf明細一覧(strKey), "規格", "")
                Dim str発注構成比 As String = skdico.ValueGet(dicPdf明細一覧(strKey), "基準構成比", "")
                Dim str発注数量 As String = skdico.ValueGet(dicPdf明細一覧(strKey), "数量", "")


                ' A ratio that is not numeric once % is removed becomes "0", so it adds nothing to
                ' the category total.
                If IsNumeric(skData.skReplace(str発注構成比, "%", "")) = False Then str発注構成比 = "0"

                ' A plain "S" item whose name lacks その他 is treated as S1.
                If strPdf明細区分 = "S" AndAlso str発注Pdf名称.Contains("その他") = False Then
                    strPdf明細区分 = "S1"
                End If

                ' A code whose second character is 9 is folded into its category's Xr entry: "K9"
                ' and "K95" both become "KXr".
                If strPdf明細区分.Length > 1 Then
                    If strPdf明細区分.Substring(1, 1) = "9" Then
                        strPdf明細区分 = strPdf明細区分.Substring(0, 1) & "Xr"
                    End If
                End If

                Dim str区分構成比 = ""
                ' Only codes that got an entry in the first loop are merged. Other PDF items are
                ' left out of the result.
                If strPdf明細区分 Is Nothing = False AndAlso Dic施工P明細.ContainsKey(strPdf明細区分) = True Then

                    ' The first letter selects the category label. Letters other than K, R, Z and
                    ' S leave the label empty.
                    Select Case strPdf明細区分.Substring(0, 1)
                        Case "K"
                            str区分構成比 = "機械"
                        Case "R"
                            str区分構成比 = "労務"
                        Case "Z"
                            str区分構成比 = "材料"
                        Case "S"
                            str区分構成比 = "市場単価"

                    End Select


                    '基準構成比の置き換え行われている場合、区分別構成比を新しい基準構成比から減じる
                    If strPdf明細区分.Length = 3 AndAlso strPdf明細区分.Substring(1, 2) = "Xr" Then
                        '基準構成比は区分構成比から基準構成比を減じたもの
                        str発注構成比 = skData.skReplace(skData.PrmGet(H2_SP_Yobidashi.gstrM900_表題, str区分構成比 & "構成比"), "%", "")

                        ' The Xr entry gets the header's category ratio minus what earlier rows of
                        ' that category added. With a header 機械構成比 of 40%, and K1 at 15% and K2 at
                        ' 10% already summed, KXr gets 15%. Rows met later in the loop are not
                        ' subtracted, and a non-numeric header ratio leaves 0.
                        Dim 構成比 As Decimal = 0
                        If IsNumeric(str発注構成比) = True Then

                            構成比 = CDec(str発注構成比) - skdico.ValueGet(dic区分別構成費, str区分構成比, 0)

                        End If
                        Dic施工P明細(strPdf明細区分) = skData.PrmSet(Dic施工P明細(strPdf明細区分), "CT_基準構成比=" & 構成比.ToString & "%")
                    Else

                        Dim decTmp As Decimal = skdico.ValueGet(dic区分別構成費, str区分構成比, 0)
                        ' Non-Xr items add their ratio, with % stripped, to their category's
                        ' running total.
                        skdico.ValueSet(dic区分別構成費, str区分構成比, decTmp + CDec(skData.skReplace(str発注構成比, "%", "")))
                    End If

                    ' Appends the orderer name and spec twice: once joined by a tab, as
                    ' GetChikanKoho joins them, and once as separate pairs. A second PDF item with
                    ' the same code appends its pairs to the same entry again.
                    Dic施工P明細(strPdf明細区分) &= ";発注=" & str発注Pdf名称 & vbTab & str発注Pdf規格 &
                                                ";発注_名称=" & str発注Pdf名称 &
                                                ";発注_規格=" & str発注Pdf規格
                ElseIf strPdf明細区分 IsNot Nothing Then
                    Select Case strPdf明細区分.Trim
                        Case ""
                            Continue For
                    End Select

                End If

            Next


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' T040.dbをよみこみ、照合用明細を取得する
    ''' </summary>
    Public Function Yomikomi_積上_Meisai(ByRef dic積上施明細 As Dictionary(Of String, String), ByVal dicT040 As Dictionary(Of String, Object), ByVal dic設定 As Dictionary(Of String, Object)) As Boolean

        Try


            Dim skdico As New SkClasses.Common.Dictionary

            ' dic積上施明細 is cleared but dic設定 is not. The three Add calls throw if モード, 表題M900 or
            ' 明細番号 is already present, and the method then returns False.
            dic積上施明細.Clear()
            dic設定.Add("モード", skdico.ValueGet(dicT040, "モード", ""))
            dic設定.Add("表題M900", skdico.ValueGet(dicT040, "表題M900", ""))
            dic設定.Add("明細番号", skdico.ValueGet(dicT040, "明細番号", ""))

            Dim dicP明細一覧 As New Dictionary(Of String, Object)
            ' The PDF item list is read from the pdf明細一覧 parameter inside the header string copied
            ' just above.
            Dim strP明細一覧 = skData.PrmGet(dic設定("表題M900"), "pdf明細一覧")
            skdico.dicserializeReverce(0, dicP明細一覧, strP明細一覧)

            '明細一覧が入っている一覧を取得する
            If String.IsNullOrWhiteSpace(dic設定("明細番号")) = False Then
                ' 明細番号 is a path of numbers joined by "_", and each numeric piece descends one
                ' level into 明細_n and then into its 明細一覧. For "1_3", the list ends as the 明細一覧 of
                ' 明細_3 inside the 明細一覧 of 明細_1. Non-numeric or absent steps are skipped, keeping
                ' the current level. A level without 明細一覧 yields an empty list.
                Dim strSplit() As String = Split(dic設定("明細番号"), "_")

                For Each strNum In strSplit
                    If IsNumeric(strNum) = True Then
                        If dicP明細一覧.ContainsKey("明細_" & strNum) AndAlso TypeOf dicP明細一覧("明細_" & strNum) Is Dictionary(Of String, Object) Then
                            dicP明細一覧 = dicP明細一覧("明細_" & strNum)
                            dicP明細一覧 = skdico.ValueGet(dicP明細一覧, "明細一覧", New Dictionary(Of String, Object))
                        End If
                    End If
                Next

                If TypeOf dicP明細一覧 Is Dictionary(Of String, Object) Then
                    ' Add throws if pdf明細一覧 is already in dic設定, which makes the method return
                    ' False.
                    dic設定.Add("pdf明細一覧", dicP明細一覧)
                End If
            End If

            ' T040_0 is the header, not a detail row. Only string values under keys starting with
            ' T040 become CT_ parameter strings, stored under the same key.
            For Each meisai As KeyValuePair(Of String, Object) In dicT040
                If meisai.Key.Trim = "T040_0" Then Continue For
                If TypeOf meisai.Value Is String = False Then Continue For
                If String.IsNullOrWhiteSpace(meisai.Key) Then Continue For
                If meisai.Key.StartsWith("T040") Then

                    Dim strM900 As String = skData.PrmGet(meisai.Value.ToString, "M900", vbTab)
                    Dim strA001 As String = skData.PrmGet(meisai.Value.ToString, "A001", vbTab)
                    Dim strA004 As String = skData.PrmGet(meisai.Value.ToString, "A004", vbTab)
                    Dim strA011 As String = skData.PrmGet(meisai.Value.ToString, "A011", vbTab)
                    Dim strA012 As String = skData.PrmGet(meisai.Value.ToString, "A012", vbTab)
                    Dim strA014 As String = skData.PrmGet(meisai.Value.ToString, "A014", vbTab)
                    Dim strC011 As String = skData.PrmGet(meisai.Value.ToString, "C011", vbTab)
                    Dim strC010 As String = skData.PrmGet(meisai.Value.ToString, "C010", vbTab)

                    dic積上施明細.Add(meisai.Key,
                             "CT_A001=" & strA001 & ";" &
                             "CT_A004=" & strA004 & ";" &
                             "CT_A011=" & strA011 & ";" &
                             "CT_A012=" & strA012 & ";" &
                             "CT_A014=" & strA014 & ";" &
                             "CT_C011=" & strC011 & ";" &
                             "CT_C010=" & strC010)
                End If
            Next

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Moves the ratios of the 【機械】【労務】【材料】【市場】 heading rows out of T040_0's pdf明細一覧 into a
    ''' pdf区分別構成比 summary and separate ratio parameters on M900. It writes M900 back into dicT040,
    ''' which the caller sees since the dictionary is a reference. The pruned list is stored under
    ''' DicPdf明細一覧 for Yomikomi_SekoP_Meisai. A missing T040_0 throws, and any error returns a new
    ''' empty dictionary rather than dic設定.
    ''' </summary>
    Public Function Yomikomi_SekoP_Meisai_明細一覧(dicT040 As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object)) As Dictionary(Of String, Object)

        Try
            Dim strP明細一覧 = skData.PrmGet(skData.PrmGet(dicT040("T040_0"), "M900", vbTab), "pdf明細一覧")
            ' A blank list returns dic設定 unchanged, without any DicPdf明細一覧 entry.
            If String.IsNullOrWhiteSpace(strP明細一覧) = True Then

                Return dic設定

            Else
                Dim skdico As New SkClasses.Common.Dictionary
                Dim dicP明細一覧 As New Dictionary(Of String, Object)
                Dim strM900 As String = skData.PrmGet(dicT040("T040_0"), "M900", vbTab)
                skdico.dicserializeReverce(0, dicP明細一覧, strP明細一覧)

                '機械・労務・材料の名が含まれているものを明細一覧から除去する


                Dim dicP明細一覧_copy As New Dictionary(Of String, Object)
                ' The loop enumerates this copy, so entries can be removed from dicP明細一覧 without
                ' breaking the enumeration.
                skdico.dicCopy(dicP明細一覧_copy, dicP明細一覧)

                ' Each summary part starts at 0.00%. When a heading row is found, " 0.00%" is cut
                ' out and that row's 基準構成比 plus a space is appended, so a 12.50% heading leaves
                ' the label, the remaining spaces and "12.50% ".
                Dim str機械構成比 As String = "機械構成比:       0.00%"
                Dim str労務構成比 As String = "労務構成比:       0.00%"
                Dim str材料構成比 As String = "材料構成比:       0.00%"
                Dim str市場単価構成比 As String = "市場単価構成比:   0.00%"
                Dim blnChk As Boolean = False
                For Each str区分 As String In Split("【機械】,【労務】,【材料】,【市場】", ",")

                    For Each measai In dicP明細一覧_copy
                        If TypeOf measai.Value IsNot Dictionary(Of String, Object) Then Continue For
                        ' A row counts as a heading only when its whole trimmed 名称 equals the
                        ' bracketed category. Names that merely contain it stay in the list.
                        If measai.Value.containskey("名称") = True AndAlso str区分.Trim = measai.Value("名称").trim Then
                            Select Case measai.Value("名称").Trim
                                Case "【機械】"
                                    dicP明細一覧.Remove(measai.Key)
                                    str機械構成比 = skData.skReplace(str機械構成比, " 0.00%", "") & measai.Value("基準構成比") & " "
                                    blnChk = True
                                Case "【労務】"
                                    dicP明細一覧.Remove(measai.Key)
                                    str労務構成比 = skData.skReplace(str労務構成比, " 0.00%", "") & measai.Value("基準構成比") & " "
                                    blnChk = True
                                Case "【材料】"
                                    dicP明細一覧.Remove(measai.Key)
                                    str材料構成比 = skData.skReplace(str材料構成比, " 0.00%", "") & measai.Value("基準構成比") & " "
                                    blnChk = True
                                Case "【市場】"
                                    dicP明細一覧.Remove(measai.Key)
                                    str市場単価構成比 = skData.skReplace(str市場単価構成比, " 0.00%", "") & measai.Value("基準構成比") & " "
                                    blnChk = True
                            End Select

                        End If
                    Next

                Next

                ' The summary and the re-serialized, pruned list are written into M900 and back
                ' into T040_0 only when a heading was removed.
                If blnChk = True Then
                    strM900 = skData.PrmSet(strM900, "pdf区分別構成比 =" & str機械構成比 & str労務構成比 & str材料構成比 & str市場単価構成比)
                    skdico.dicserialize(0, dicP明細一覧, strP明細一覧)
                    strM900 = skData.PrmSet(strM900, "Pdf明細一覧=" & strP明細一覧)
                    dicT040("T040_0") = skData.PrmSet(dicT040("T040_0"), "M900=" & strM900, vbTab)
                End If

                If String.IsNullOrWhiteSpace(skData.PrmGet(strM900, "pdf区分別構成比")) = False Then
                    ' Splitting the summary on "%" gives five pieces when each of the four ratios
                    ' ends in "%", the last piece being the trailing space. Each "label:value"
                    ' piece, after a full-width colon is made half-width, is set on M900 as
                    ' label=value, such as 機械構成比 with its figure.
                    Dim strSplit() As String = Split(skData.PrmGet(strM900, "pdf区分別構成比"), "%")
                    If strSplit.Count = 5 Then
                        For Each str As String In strSplit
                            str = skData.skReplace(str, "：", ":")
                            Dim strSplit2() As String = Split(str, ":")
                            If strSplit2.Count = 2 Then
                                strM900 = skData.PrmSet(strM900,
                                                    Split(str, ":")(0).Trim & "=" & Split(str, ":")(1)).Trim
                            End If
                        Next
                        dicT040("T040_0") = skData.PrmSet(dicT040("T040_0"), "M900=" & strM900, vbTab)

                    End If

                End If
                ' The pruned list is stored even when no heading was found, so
                ' Yomikomi_SekoP_Meisai always gets a list in this branch.
                skdico.ValueSet(dic設定, "DicPdf明細一覧", dicP明細一覧)
                Return dic設定

            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return New Dictionary(Of String, Object)
        End Try

    End Function


End Class
