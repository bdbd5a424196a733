' Decides which 積上単価表 condition item applies to a design document, using the same "[改行]"-separated
' condition list and the M900 parameter block read from each item. Two functions auto-confirm an
' item by 発注者 or by 労務費一括割増 and cut the caller's ListClass list down to that one entry with ID -1.
' They index that list by the condition item's position, so it must hold one entry per item in the
' same order, which is the shape 発注者リスト名 produces. The other functions return a string: a
' quantity, a list name or a list line when exactly one candidate matches, and an empty string
' when none or several do. Each function logs exceptions to the event log and the file log and
' returns False or an empty string instead of throwing.
Imports H2.Tankahyo
Partial Public Class H2_SP_Yobidashi

    ''' <summary>
    ''' 自動積上_積上単価表判定_自動確定初期値_大阪
    ''' </summary>
    ''' <param name="str条件項目リスト"></param>
    ''' <param name="str条件_発注者"></param>
    ''' <returns>true:自動確定 false:一覧表示</returns>
    ''' <remarks></remarks>
    Private Function 自動積上_積上単価表判定_自動確定初期値_大阪(ByVal str条件項目リスト As String, ByVal str条件_発注者 As String, ByVal str労務一括割増 As String, ByRef lst As List(Of ListClass)) As Boolean
        Try
            'm_daikibo_disp start_M900の「自動確定初期値」を判定して、設計書データにあればtrue／なければfalse
            '「自動確定初期値」=「土木工事共通仕様書　積上単価表」
            Dim intKouMok As Integer = 0
            Dim str明細数量による確定 As String = String.Empty

            ' intKouMok counts condition items, so a match at the n-th "[改行]"-separated item
            ' selects lst(n).
            For Each str条件項目 As String In Split(str条件項目リスト, "[改行]")
                ' Each item is delimited by the "[タブ]" marker. Its M900 block holds the parameters
                ' checked below, and the "説明範囲の文字=" text is removed before any key is read.
                Dim strM900 As String = skData.PrmGet(str条件項目, "M900", "[タブ]")
                strM900 = skData.skReplace(strM900, "説明範囲の文字=", "")
                Dim strM900_自動確定初期値 As String = skData.PrmGet(strM900, "自動確定初期値")
                Dim strM900_単位 As String = skData.PrmGet(strM900, "単位")


                Dim ListClass1 As New ListClass
                ListClass1.ID = intKouMok
                ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "単位=" & strM900_単位)
                ' This is a substring test: 自動確定初期値 only has to contain the trimmed 発注者, so a
                ' value naming several 発注者 confirms for any of them. The first matching item wins
                ' and later items are not examined.
                If strM900_自動確定初期値.Contains(str条件_発注者.Trim) Then
                    Dim lstBuf As New List(Of ListClass)
                    ' lst is passed ByRef, so assigning the one-entry lstBuf changes which list
                    ' the caller's variable refers to. ID -1 marks the entry as auto-confirmed.
                    lstBuf.Add(lst(intKouMok))
                    lstBuf(0).ID = -1 '自動確定あり 
                    lst = lstBuf
                    Return True
                Else
                    ListClass1.ID = intKouMok
                End If

                ' The 労務費一括割増 check runs only when the condition list has more than one item; with
                ' a single item only 自動確定初期値 can confirm.
                If Split(str条件項目リスト, "[改行]").Count > 1 Then
                    '大阪の場合 パラメーター「労務費一括割増」を見る
                    Dim strM900_労務費一括割増 As String = skData.PrmGet(strM900, "労務費一括割増")
                    If Not String.IsNullOrWhiteSpace(strM900_労務費一括割増) Then
                        ' Narrowing turns full-width digits into half-width so they can be
                        ' compared with the parameter value.
                        strM900_労務費一括割増 = StrConv(strM900_労務費一括割増, VbStrConv.Narrow)
                        For Each strWari As String In Split(strM900_労務費一括割増, "[_]")
                            '労務数値を[_]で分解し、パラメーターの労務数値と一致した段階で確定とする
                            If IsNumeric(strWari) AndAlso IsNumeric(str労務一括割増) AndAlso strWari = str労務一括割増 Then
                                Dim lstBuf As New List(Of ListClass)
                                lstBuf.Add(lst(intKouMok))
                                lstBuf(0).ID = -1 '自動確定あり 
                                lst = lstBuf
                                Return True
                            End If
                        Next
                    End If
                End If
                intKouMok += 1
            Next

            ' No item matched: lst is left unchanged, which the caller reads as "show the list".
            Return False

        Catch ex As Exception
            ' Any exception, for example lst holding fewer entries than the condition list, is
            ' logged as a warning and treated as no auto-confirmation.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 自動積上_積上単価表判定_リスト名
    ''' </summary>
    ''' <param name="str条件項目リスト">条件項目リスト</param>
    ''' <param name="str条件_発注者">発注者のこと</param>
    ''' <returns>true:正常 false:エラー</returns>
    ''' <remarks></remarks>
    Private Function 自動積上_積上単価表判定_発注者リスト名(ByVal str条件項目リスト As String, ByVal str条件_発注者 As String, ByVal str労務一括割増 As String, ByRef lst As List(Of ListClass)) As Boolean
        ' Appends one ListClass per condition item to lst without clearing it first. ID is the
        ' item's position, and Biko gathers whichever of リスト名オリジナル, リスト名, 明細数量による確定, 絞込文字 and 単位
        ' are available.
        Try
            '横浜・川崎の場合 先頭の数字を消したい
            Dim intKouMok As Integer = 0
            ' The flag is set only for these three 発注者. It stays True only if every display name
            ' built below starts with a number followed by spaces, and in that case the numbers
            ' are stripped from the entries after the loop.
            Dim bln横浜川崎 As Boolean = False
            If (str条件_発注者 = "横浜市") OrElse (str条件_発注者 = "川崎市") OrElse (str条件_発注者 = "神奈川県") Then
                bln横浜川崎 = True
            End If
            For Each str条件項目 As String In Split(str条件項目リスト, "[改行]")
                Dim ListClass1 As New ListClass
                Dim strM900_発注者リスト名 As String = Nothing

                ' The raw リスト名 chooses the mode for the three keys below. If it contains the "[,]"
                ' marker and M900 holds the key, the value is read from each "[,]" segment of M900
                ' and the pieces are joined with spaces.
                strM900_発注者リスト名 = skData.PrmGet(str条件項目, "リスト名", "[タブ]")
                ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "リスト名オリジナル=" & skData.KeywordHenkanToWord(strM900_発注者リスト名))
                ListClass1.ID = intKouMok

                Dim strM900 As String = skData.skReplace(skData.PrmGet(str条件項目, "M900", "[タブ]"), "説明範囲の文字=", "")
                Dim strM900_自動確定初期値 As String = ""
                Dim strM900_発注者リスト名_Biko As String = Nothing

                'リスト名
                If strM900_発注者リスト名.Contains("[,]") AndAlso strM900.Contains("発注者リスト名") Then
                    '複合設定
                    strM900_発注者リスト名_Biko = String.Empty
                    ' Each segment supplies its 発注者-specific value, and a segment without one
                    ' falls back to the generic value from the whole M900. With two segments where
                    ' only the first has 発注者リスト名_横浜市=A and M900 has 発注者リスト名=B, the result is "A
                    ' B".
                    For Each str条件 As String In Split(strM900, "[,]")
                        strM900_自動確定初期値 = skData.PrmGet(str条件, "発注者リスト名_" & str条件_発注者.Trim)
                        If String.IsNullOrWhiteSpace(strM900_自動確定初期値) Then
                            strM900_自動確定初期値 = skData.PrmGet(strM900, "発注者リスト名")
                        End If
                        strM900_発注者リスト名_Biko = strM900_発注者リスト名_Biko & " " & strM900_自動確定初期値
                    Next
                    strM900_発注者リスト名_Biko = strM900_発注者リスト名_Biko.Trim
                Else
                    ' In single mode the 発注者-specific key takes priority and the generic key is
                    ' the fallback.
                    strM900_発注者リスト名_Biko = skData.PrmGet(strM900, "発注者リスト名_" & str条件_発注者.Trim)
                    If String.IsNullOrWhiteSpace(strM900_発注者リスト名_Biko) Then
                        strM900_発注者リスト名_Biko = skData.PrmGet(strM900, "発注者リスト名")
                    End If
                End If
                '明細数量による確定
                Dim strM900_明細数量による確定_Biko As String = Nothing
                ' Same segment-and-fallback scheme as the list name, applied to 明細数量による確定.
                If strM900_発注者リスト名.Contains("[,]") AndAlso strM900.Contains("明細数量による確定") Then
                    strM900_明細数量による確定_Biko = String.Empty
                    For Each str明細数量による確定 As String In Split(strM900, "[,]")
                        strM900_自動確定初期値 = skData.PrmGet(str明細数量による確定, "明細数量による確定_" & str条件_発注者.Trim)
                        If String.IsNullOrWhiteSpace(strM900_自動確定初期値) Then
                            strM900_自動確定初期値 = skData.PrmGet(strM900, "明細数量による確定")
                        End If
                        strM900_明細数量による確定_Biko = strM900_明細数量による確定_Biko & " " & strM900_自動確定初期値
                    Next
                    strM900_明細数量による確定_Biko = strM900_明細数量による確定_Biko.Trim
                Else
                    ' In this branch both keys are read with the "[タブ]" separator.
                    strM900_明細数量による確定_Biko = skData.PrmGet(strM900, "明細数量による確定_" & str条件_発注者, "[タブ]").Trim
                    If String.IsNullOrWhiteSpace(strM900_明細数量による確定_Biko) Then
                        strM900_明細数量による確定_Biko = skData.PrmGet(strM900, "明細数量による確定", "[タブ]").Trim
                    End If
                End If
                '
                '絞込文字
                '
                Dim strM900_絞込文字_Biko As String = Nothing
                ' Same scheme again, for 絞込文字.
                If strM900_発注者リスト名.Contains("[,]") AndAlso strM900.Contains("絞込文字") Then
                    strM900_絞込文字_Biko = String.Empty
                    For Each str絞込文字 As String In Split(strM900, "[,]")
                        strM900_自動確定初期値 = skData.PrmGet(str絞込文字, "絞込文字_" & str条件_発注者.Trim)
                        If String.IsNullOrWhiteSpace(strM900_自動確定初期値) Then
                            strM900_自動確定初期値 = skData.PrmGet(strM900, "絞込文字")
                        End If
                        strM900_絞込文字_Biko = strM900_絞込文字_Biko & " " & strM900_自動確定初期値
                    Next
                    strM900_絞込文字_Biko = strM900_絞込文字_Biko.Trim
                Else
                    strM900_絞込文字_Biko = skData.PrmGet(strM900, "絞込文字_" & str条件_発注者).Trim
                    If String.IsNullOrWhiteSpace(strM900_絞込文字_Biko) Then
                        strM900_絞込文字_Biko = skData.PrmGet(strM900, "絞込文字", "[タブ]").Trim
                    End If
                End If

                ' strリスト名 is the keyword-converted original list name. It is stored as リスト名 only
                ' when a 発注者リスト名 value exists, and in that case that value, not the item text,
                ' becomes the display name.
                Dim strリスト名 As String = strM900_発注者リスト名.Trim
                strリスト名 = skData.KeywordHenkanToWord(strリスト名)
                Dim strリスト名表示 As String = str条件項目
                If Not String.IsNullOrWhiteSpace(strM900_発注者リスト名_Biko) AndAlso Not String.IsNullOrWhiteSpace(strM900_発注者リスト名_Biko) Then
                    ' The 発注者 name plus underscore is removed from the display. With 発注者 "横浜市",
                    ' "横浜市_舗装" becomes "舗装".
                    strリスト名表示 = skData.skReplace(strM900_発注者リスト名_Biko, str条件_発注者.Trim & "_", "")
                    ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "リスト名=" & skData.KeywordHenkanToWord(strリスト名))
                Else
                    ' Without a 発注者リスト名 value, the item's own リスト名 is shown with its "[,]" markers
                    ' turned into spaces.
                    strリスト名表示 = skData.PrmGet(str条件項目, "リスト名", "[タブ]")
                    '複数行は改行のままになっている場合があるので、置換する
                    If Split(strリスト名表示, "[,]").Count > 1 Then
                        strリスト名表示 = skData.skReplace(strリスト名表示, "[,]", " ")
                    End If
                End If

                '明細数量による確定
                If Not String.IsNullOrWhiteSpace(strM900_明細数量による確定_Biko) Then
                    ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "明細数量による確定=" & skData.KeywordHenkanToWord(strM900_明細数量による確定_Biko))
                End If
                If Not String.IsNullOrWhiteSpace(strM900_絞込文字_Biko) Then
                    ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "絞込文字=" & skData.KeywordHenkanToWord(strM900_絞込文字_Biko))
                End If
                ' 単位 is taken from the item itself first. Only for display names starting with "#"
                ' is the M900 単位 used, and that value is stored without keyword conversion.
                If Not String.IsNullOrWhiteSpace(skData.PrmGet(str条件項目, "単位")) Then
                    ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "単位=" & skData.KeywordHenkanToWord(skData.PrmGet(str条件項目, "単位")))
                ElseIf strリスト名表示.StartsWith("#") AndAlso Not String.IsNullOrWhiteSpace(strM900) Then
                    '自動確定で「単位」を取得
                    Dim strM900_単位 As String = Nothing
                    strM900_単位 = skData.PrmGet(strM900, "単位")
                    If Not String.IsNullOrWhiteSpace(strM900_単位) Then
                        ListClass1.Biko = skData.PrmSet(ListClass1.Biko, "単位=" & strM900_単位)
                    End If
                End If
                If bln横浜川崎 Then
                    If Not Text.RegularExpressions.Regex.IsMatch(strリスト名表示.Trim, "^([0-9０-９]{1,})([ \u3000]+)(?![ \u3000]+)") Then
                        '横浜・川崎の場合 先頭の数字を消したい　自由入力であることが条件
                        bln横浜川崎 = False
                    End If
                End If
                ' When the raw item begins with "*" and is longer than one character, the first
                ' character of the display name is dropped.
                If str条件項目.Length > 1 AndAlso str条件項目.Substring(0, 1) = "*" Then
                    strリスト名表示 = strリスト名表示.Substring(1)
                End If
                ' Name always mirrors Disp.
                ListClass1.Disp = strリスト名表示
                ListClass1.Name = ListClass1.Disp

                intKouMok += 1
                lst.Add(ListClass1)
            Next
            ' Runs only when every display name passed the pattern and lst has at least two
            ' entries, so a lone entry keeps its number. It applies to every entry in lst,
            ' including any that were there before the call.
            If bln横浜川崎 Then
                If lst.Count > 1 Then
                    For IntLoop As Integer = 0 To lst.Count - 1
                        Dim strWork = lst(IntLoop).Disp.Trim
                        lst(IntLoop).Disp = strWork.Substring(strWork.Split(New Char() {" "c, "　"c})(0).Length).Trim
                        lst(IntLoop).Name = lst(IntLoop).Disp
                    Next
                End If
            End If
            ' True only means the list was built; it says nothing about auto-confirmation.
            Return True
        Catch ex As Exception
            ' On an exception, lst may already hold the entries added before the failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same auto-confirmation as the 大阪 variant, with two differences. 労務費一括割増 is compared as a
    ''' number, and lst is emptied and refilled in place rather than replaced, so every reference to
    ''' the caller's list sees the single confirmed entry.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_自動確定初期値_労務費一括割増(ByVal str条件項目リスト As String, ByVal str条件_発注者 As String, ByVal str労務一括割増 As String, ByRef lst As List(Of ListClass)) As Boolean

        Try
            'm_daikibo_disp start_M900の「自動確定初期値」を判定して、設計書データにあればtrue／なければfalse
            '「自動確定初期値」=「土木工事共通仕様書　積上単価表」
            Dim intKouMok As Integer = 0
            Dim str明細数量による確定 As String = String.Empty
            Dim dbl労務一括割増 As Decimal = -1
            ' A 労務一括割増 that cannot be parsed becomes -1, and any negative value switches off the
            ' 労務費一括割増 check below; 自動確定初期値 still applies.
            If Not Decimal.TryParse(str労務一括割増, dbl労務一括割増) Then
                dbl労務一括割増 = -1
            End If
            Dim ListClass_Dionation_auto As ListClass

            For Each str条件項目 As String In Split(str条件項目リスト, "[改行]")
                Dim strM900 As String = skData.PrmGet(str条件項目, "M900", "[タブ]")
                strM900 = skData.skReplace(strM900, "説明範囲の文字=", "")
                Dim strM900_自動確定初期値 As String = skData.PrmGet(strM900, "自動確定初期値")
                Dim strM900_単位 As String = skData.PrmGet(strM900, "単位")

                If strM900_自動確定初期値.Contains(str条件_発注者.Trim) Then
                    ' The entry is held in a local before lst.Clear, because clearing removes it
                    ' from the list.
                    ListClass_Dionation_auto = lst(intKouMok) 'add 20240122
                    ListClass_Dionation_auto.ID = -1 '自動確定あり 
                    lst.Clear()

                    lst.Add(ListClass_Dionation_auto)
                    Return True
                End If

                ' As in the 大阪 variant, only lists with more than one item are checked, and only
                ' when dbl労務一括割増 is zero or more.
                If Split(str条件項目リスト, "[改行]").Count > 1 Then '大阪の場合 パラメーター「労務費一括割増」を見る
                    If dbl労務一括割増 >= 0 Then
                        Dim strM900_労務費一括割増 As String = skData.PrmGet(strM900, "労務費一括割増")
                        If Not String.IsNullOrWhiteSpace(strM900_労務費一括割増) Then
                            strM900_労務費一括割増 = StrConv(strM900_労務費一括割増, VbStrConv.Narrow)
                            For Each strWari As String In Split(strM900_労務費一括割増, "[_]")
                                '労務数値を[_]で分解し、パラメーターの労務数値と一致した段階で確定とする
                                If IsNumeric(strWari) AndAlso dbl労務一括割増 = CDec(strWari) Then
                                    ListClass_Dionation_auto = lst(intKouMok)
                                    ListClass_Dionation_auto.ID = -1 '自動確定あり 
                                    lst.Clear()
                                    lst.Add(ListClass_Dionation_auto)
                                    Return True
                                End If
                            Next
                        End If
                    End If
                End If
                intKouMok += 1
            Next

            ' No item matched: lst keeps its entries and the caller shows the list.
            Return False

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 自動積上_積上単価表判定_明細数量による確定
    ''' </summary>
    ''' <param name="str条件_発注者">発注者のこと</param>
    ''' <param name="str明細数量による確定">増減項目</param>
    ''' <returns>数量</returns>
    ''' <remarks></remarks>
    Private Function 自動積上_積上単価表判定_明細数量による確定(ByVal str条件_発注者 As String, ByVal str明細数量による確定 As String, ByVal strM900_表題 As String) As String
        Try
            ' dic積上PDF明細一覧 is filled from the 表題's pdf明細一覧 parameter, and the loop below walks its
            ' entries.
            Dim dic積上PDF明細一覧 As New Dictionary(Of String, Object)
            Dim cDic As New SkClasses.Common.Dictionary

            cDic.dicserializeReverce(0, dic積上PDF明細一覧, skData.PrmGet(strM900_表題, "pdf明細一覧"))

            ' Here the generic 明細数量による確定 key comes first and the 発注者-specific one is the fallback.
            ' With neither, the result is empty.
            If Not String.IsNullOrWhiteSpace(skData.PrmGet(str明細数量による確定, "明細数量による確定")) Then
                str明細数量による確定 = skData.PrmGet(str明細数量による確定, "明細数量による確定")
            ElseIf Not String.IsNullOrWhiteSpace(skData.PrmGet(str明細数量による確定, "明細数量による確定_" & str条件_発注者)) Then
                str明細数量による確定 = skData.PrmGet(str明細数量による確定, "明細数量による確定_" & str条件_発注者)
            Else
                Return ""
            End If
            ' Replacing "@" with "[:]" lets 単位 list several units, which are split on "[:]" later.
            ' 単位 and 明細無確定 are read with a space as separator.
            str明細数量による確定 = skData.skReplace(str明細数量による確定, "@", "[:]")
            Dim str単位 As String = skData.PrmGet(str明細数量による確定, "単位", " ")
            Dim str明細無確定 As String = skData.PrmGet(str明細数量による確定, "明細無確定", " ")
            ' These two steps take the 単位 entry out of the rule text, so only the condition part
            ' is passed to 比較条件チェック.
            str明細数量による確定 = skData.PrmSet(str明細数量による確定, "単位=", " ")
            str明細数量による確定 = skData.skReplace(str明細数量による確定, "単位=", "")
            '明細数量による確定がある場合は判定する
            Dim cViewModel As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim int一致件数 As Integer = 0
            Dim strPdf数量 As String = ""
            For Each kvp As KeyValuePair(Of String, Object) In dic積上PDF明細一覧
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    Dim str積上PDF名称 As String = cDic.ValueGet(kvp.Value, "名称", "")
                    Dim str積上PDF規格 As String = cDic.ValueGet(kvp.Value, "規格", "")
                    Dim str積上PDF単位 As String = cDic.ValueGet(kvp.Value, "単位", "")
                    Dim str積上PDFコード As String = cDic.ValueGet(kvp.Value, "コード", "")
                    Dim str積上PDF数量 As String = cDic.ValueGet(kvp.Value, "数量", "")
                    '数量が何に対する数値か不明だが、比較条件チェックだけでなく、単位チェックも行う
                    Dim bln比較一致 As Boolean = cViewModel.比較条件チェック(str積上PDF名称, str積上PDF規格, "", str積上PDFコード, str明細数量による確定)
                    ' The unit check runs when the condition matched or the rule is empty. When
                    ' units are listed, its result replaces the condition result, so with an empty
                    ' rule the unit alone decides.
                    If bln比較一致 OrElse String.IsNullOrWhiteSpace(str明細数量による確定) Then
                        If Not String.IsNullOrWhiteSpace(str単位) Then
                            bln比較一致 = False
                            For Each strTanni As String In Split(str単位, "[:]")
                                ' Both units are narrowed, lowercased and trimmed, so a PDF unit
                                ' "Ｍ２" matches a listed unit "m2".
                                If StrConv(StrConv(str積上PDF単位, VbStrConv.Narrow), VbStrConv.Lowercase).Trim = StrConv(StrConv(strTanni, VbStrConv.Narrow), VbStrConv.Lowercase).Trim Then
                                    bln比較一致 = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If bln比較一致 Then
                        ' A second matching entry ends the search with an empty result; only a
                        ' single match yields a quantity.
                        If int一致件数 = 1 Then
                            Return ""
                        Else
                            int一致件数 += 1
                            strPdf数量 = str積上PDF数量
                        End If
                    End If
                End If
            Next
            ' Exactly one match returns its 数量. No match returns 明細無確定 when it is numeric, and
            ' otherwise an empty string.
            If int一致件数 = 1 Then
                Return strPdf数量
            ElseIf int一致件数 = 0 Then
                If IsNumeric(str明細無確定) Then
                    Return str明細無確定
                Else
                    Return ""
                End If
            Else
                Return ""
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' 自動積上_積上単価表判定_表題名称による確定
    ''' </summary>
    ''' <param name="strM900_表題">設計書・表題</param>
    ''' <param name="str条件_発注者">発注者のこと</param>
    ''' <param name="str条件項目リスト">条件項目リスト</param>
    ''' <returns>発注者リスト名</returns>
    ''' <remarks></remarks>
    Private Function 自動積上_積上単価表判定_表題名称による確定(ByVal str条件_発注者 As String, ByVal str条件項目リスト As String, ByVal strM900_表題 As String) As String
        '条件項目リスト「表題名称規格による条件判定」にPDFの「名称」+ " " + 「規格」と一致する場合に「発注者リスト名」を採用 かつ、ヒット数が1つの場合true
        '新資料_積上単価表では「発注者リスト名」とは、「積上対象項目[タブ]発注者リスト名=単価表（個別見積）」のように格納されている
        Dim str発注者リスト名 As String = Nothing
        ' bln1件のみ is True only while exactly one item has matched; a second match resets it and
        ' ends the loop.
        Dim bln1件のみ As Boolean = False
        Try
            Dim str1行 As String()
            Dim strM900 As String
            Dim str表題名称規格による条件判定 As String
            Dim str名称 As String
            Dim str規格 As String
            str1行 = Split(str条件項目リスト, "[改行]")
            str名称 = skData.PrmGet(strM900_表題, "pdf名称")
            str規格 = skData.PrmGet(strM900_表題, "pdf規格")
            ' Both the PDF text and each condition are lowercased and then widened, so matching
            ' ignores case and width: condition "ｱｽﾌｧﾙﾄ" matches 名称 "アスファルト".
            str名称 = StrConv(str名称.ToLower, VbStrConv.Wide)
            str規格 = StrConv(str規格.ToLower, VbStrConv.Wide)
            For Each str条件項目 As String In str1行
                strM900 = skData.PrmGet(str条件項目, "M900", "[タブ]")
                strM900 = skData.skReplace(strM900, "説明範囲の文字=", "")

                ' The 発注者-specific key comes first and the generic key second; items with neither
                ' are skipped.
                str表題名称規格による条件判定 = skData.PrmGet(strM900, "表題名称規格による条件判定_" & str条件_発注者)
                If String.IsNullOrWhiteSpace(str表題名称規格による条件判定) Then
                    str表題名称規格による条件判定 = skData.PrmGet(strM900, "表題名称規格による条件判定")
                End If
                If Not String.IsNullOrWhiteSpace(str表題名称規格による条件判定) Then
                    Dim str表題名称規格による条件判定_ As String = StrConv(str表題名称規格による条件判定.ToLower, VbStrConv.Wide)
                    'm_daikibo_disp start
                    If (str名称 & " " & str規格).Contains(str表題名称規格による条件判定_) Then
                        If bln1件のみ Then
                            bln1件のみ = False
                            str発注者リスト名 = Nothing
                            Exit For 'm_daikibo_disp_eng
                        Else
                            ' The item's リスト名 is recorded, and the loop goes on to confirm that no
                            ' other item also matches.
                            str発注者リスト名 = skData.PrmGet(str条件項目, "リスト名", "[タブ]")
                            bln1件のみ = True
                            '自動確定する場合は1件のみの単価表を改めて再取得するので、ループを抜けない
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try


        ' Returns a name only when exactly one item matched and its リスト名 is not blank.
        If bln1件のみ AndAlso Not String.IsNullOrWhiteSpace(str発注者リスト名) Then
            Return str発注者リスト名
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Matches design-document detail entries against the list lines and returns the one list line
    ''' that matched, or an empty string for no match or for more than one.
    ''' </summary>
    Private Function 自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島(ByVal str一覧のリスト As String, ByVal str一覧の基準 As String, ByVal dicPdf明細一覧 As Dictionary(Of String, Object), ByVal str条件_発注者 As String) As String
        Try
            Dim cDic As New SkClasses.Common.Dictionary
            Dim cViewModel As New H2Classes.ViewModel.ViewModel_Kensaku

            Dim h2spはJYokenを使用条件絞込のために使用するh2spビュアの機能を使用する = New H2_SP_JyokenJIdo
            Dim int一致件数 As Integer = 0
            Dim str文字列比較結果 As String = ""
            Dim str一致するリスト As String = ""
            ' An empty list gives an empty result at once.
            If String.IsNullOrWhiteSpace(str一覧のリスト) Then
                Return ""
            End If
            Dim buflistnew As New List(Of ListClass)
            buflistnew.Clear()
            Dim Str_Region As String
            ' Every PDF entry is compared with every non-blank list line, so the count covers all
            ' pairs. One list line matched by two PDF entries counts twice and gives an empty
            ' result.
            For Each kvp As KeyValuePair(Of String, Object) In dicPdf明細一覧 '面積等の情報はリスト名に含まれないのでコード以外はすべて対象
                Dim strPdf基準 As String = ""
                Dim str指定コード As String = ""
                If TypeOf kvp.Value Is Dictionary(Of String, Object) Then
                    str指定コード = cDic.ValueGet(kvp.Value, "コード", "") 'PDFのコードを検索の指定コードに代入
                    Dim str名称 As String = cDic.ValueGet(kvp.Value, "名称", "")
                    Dim str規格 As String = cDic.ValueGet(kvp.Value, "規格", "")
                    Dim str単位 As String = cDic.ValueGet(kvp.Value, "単位", "")
                    ' The PDF basis is 名称, 規格 and 単位 joined by spaces. Entries that are not
                    ' dictionaries keep an empty code and basis but are still compared.
                    strPdf基準 = str名称 & " " & str規格 & " " & str単位
                End If
                'リストから一致するもの探し、それからおこなう
                For Each strValue As String In Split(str一覧のリスト, "[改行]")
                    If Not String.IsNullOrWhiteSpace(strValue) Then
                        ' Each list line has its own コード and 名称, 規格, 単位, read with the "[:]"
                        ' separator.
                        Dim str標準コード As String = skData.PrmGet(strValue, "コード", "[:]").Trim
                        Dim str積上基準 As String = skData.PrmGet(strValue, "名称", "[:]").Trim & " " & skData.PrmGet(strValue, "規格", "[:]").Trim & " " & skData.PrmGet(strValue, "単位", "[:]").Trim
                        Dim str一覧の基準_一覧判定用 As String = ""
                        Dim str積上基準_一覧判定用 As String = ""
                        str一覧の基準_一覧判定用 = strPdf基準
                        str積上基準_一覧判定用 = str積上基準
                        'ここで条件比較専用のキーワード置換
                        str一覧の基準_一覧判定用 = h2spはJYokenを使用条件絞込のために使用するh2spビュアの機能を使用する.条件比較専用のキーワード置換("", str一覧の基準_一覧判定用)
                        str積上基準_一覧判定用 = h2spはJYokenを使用条件絞込のために使用するh2spビュアの機能を使用する.条件比較専用のキーワード置換("", str積上基準_一覧判定用)

                        str一覧の基準_一覧判定用 = cViewModel.GetHacyuJyokenValue_MojiSeiri(str一覧の基準_一覧判定用)
                        str積上基準_一覧判定用 = cViewModel.GetHacyuJyokenValue_MojiSeiri(str積上基準_一覧判定用)
                        ' A non-blank PDF コード equal to the list line's コード counts as a match
                        ' without any text comparison.
                        If Not String.IsNullOrWhiteSpace(str指定コード) AndAlso str標準コード = str指定コード Then
                            str文字列比較結果 = str標準コード
                        Else
                            ' buflistnew holds every list line's raw "名称 規格 単位" text. It is built
                            ' once, on the first text comparison, and reused for the rest of the
                            ' call.
                            If buflistnew Is Nothing OrElse buflistnew.Count <= 0 Then

                                For Each strValue_自動 As String In Split(str一覧のリスト, "[改行]")
                                    Dim lst1 As New ListClass
                                    Str_Region = skData.PrmGet(strValue_自動, "名称", "[:]").Trim _
                                    & " " & skData.PrmGet(strValue_自動, "規格", "[:]").Trim _
                                    & " " & skData.PrmGet(strValue_自動, "単位", "[:]").Trim
                                    lst1.Disp = Str_Region
                                    buflistnew.Add(lst1)
                                Next strValue_自動
                            End If
                            Dim lst As New ListClass
                            lst.Disp = str積上基準_一覧判定用
                            lst.Name = str積上基準_一覧判定用
                            ' The list line's normalized basis is passed as the candidate and the
                            ' PDF basis as both comparison texts.
                            str文字列比較結果 = h2spはJYokenを使用条件絞込のために使用するh2spビュアの機能を使用する.文字列比較による判定(lst, "", str一覧の基準_一覧判定用, str一覧の基準_一覧判定用, str条件_発注者, buflistnew)

                        End If
                        ' str文字列比較結果 is set for every entry, either by the code match or by
                        ' 文字列比較による判定.
                        If Not String.IsNullOrWhiteSpace(str文字列比較結果) Then
                            ' A second match ends the search with an empty result.
                            If int一致件数 = 1 Then

                                Return ""

                            Else
                                int一致件数 += 1
                                str一致するリスト = strValue
                            End If
                        End If
                    End If
                Next
            Next
            ' Only a unique match returns its full list line.
            If int一致件数 = 1 Then
                Return str一致するリスト

            Else
                Return ""
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 自動積上_条件一覧を開かず指定コードと照合し計上する(広島以外)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function 自動積上_条件一覧を開かず指定コードと照合し計上する(ByVal str一覧のリスト As String, ByVal str一覧の指定コード As String) As String
        Try
            Dim cDic As New SkClasses.Common.Dictionary
            Dim cViewModel As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim int一致件数 As Integer = 0
            Dim str一致するリスト As String = ""
            For Each strValue As String In Split(str一覧のリスト, "[改行]")
                ' Apostrophes are removed from the 指定コード, and both codes are uppercased and
                ' trimmed, so "'ab-01" matches a line whose 標準コード is "AB-01". Blank lines never
                ' match.
                If StrConv(skData.skReplace(str一覧の指定コード, "'", ""), VbStrConv.Uppercase).Trim = StrConv(skData.PrmGet(strValue, "標準コード", "[:]").Trim, VbStrConv.Uppercase) _
                        AndAlso Not String.IsNullOrWhiteSpace(strValue) Then
                    ' A second line with the same code gives an empty result; only a unique code
                    ' returns its line.
                    If int一致件数 = 1 Then '複数意味あるか？
                        Return ""
                    Else
                        int一致件数 += 1
                        str一致するリスト = strValue
                    End If
                End If
            Next
            If int一致件数 = 1 Then
                Return str一致するリスト
            Else
                Return ""
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

End Class
