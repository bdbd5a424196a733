' Normalizes the text of selectable conditions so that wording from order documents and combo-box
' entries compares as the same keyword. The rules depend on the selection title, the current
' orderer (H2_SP_Yobidashi.gstr条件_発注者) and the current table code (gstr単価表コード). 条件比較専用のキーワード置換チェック
' runs that normalization on a chosen value, but keeps the raw value when normalizing would make
' two entries of the same combo list identical. It caches that decision in the first entry's Biko.
' GetHacyuJyokenValue_処理済条件削除 removes conditions already handled from multi-line condition text,
' returning strKanryo when nothing is left. Every public method logs any exception and returns an
' empty string.
Imports H2.ViewModel.ViewModel_SimpleTabHyoujiJyouken
Imports H2.ViewModel.ViewModel_Jyouken
Imports H2.ViewModel

Imports SkClasses.Common
Imports H2Classes.ViewModel
Imports H2.ViewModel.ViewModel_MultiTabHyoujiJyouken


Partial Public Class H2_SP_JyokenJIdo

#Region "▲選択条件画面を作る"

    ''' <summary>
    ''' Returns the emission stages named in the text, converted to full width first so that
    ''' half-width digits and commas also match; text that names no stage gives an empty array.
    ''' </summary>
    Private Function 排ガス判定_sub(ByVal str排ガス基準文字列 As String) As String()

        Dim str排ガス基準文字列_全角変換 As String = StrConv(str排ガス基準文字列, VbStrConv.Wide)
        ' Combined spellings are tested before single stages because they contain them: "１，２，３次"
        ' also contains "２，３次" and "３次", so reversing the order would return {2, 3} or {3} instead
        ' of {1, 2, 3}.
        If str排ガス基準文字列_全角変換.Contains("１，２，３次") OrElse
         str排ガス基準文字列_全角変換.Contains("１、２、３次") OrElse
         str排ガス基準文字列_全角変換.Contains("１－３次") OrElse
         str排ガス基準文字列_全角変換.Contains("１～３次") Then
            Return {1, 2, 3}
        ElseIf str排ガス基準文字列_全角変換.Contains("１，２次") OrElse
         str排ガス基準文字列_全角変換.Contains("１、２次") Then
            Return {1, 2}
        ElseIf str排ガス基準文字列_全角変換.Contains("２，３次") OrElse
         str排ガス基準文字列_全角変換.Contains("２、３次") Then
            Return {2, 3}
        ElseIf str排ガス基準文字列_全角変換.Contains("１次") Then
            Return {1}
        ElseIf str排ガス基準文字列_全角変換.Contains("２次") Then
            Return {2}
        ElseIf str排ガス基準文字列_全角変換.Contains("３次") Then
            Return {3}
        End If

        Return {}
    End Function

    ''' <summary>
    ''' 選択条件が関わってくるので個別で処理が必要
    ''' </summary>
    ''' <remarks>条件欄が選択状態になり続ける</remarks>
    Function 条件比較専用のキーワード置換(ByVal SentakuJyokenTitle As String, ByVal strName As String) As String
        Try
            Dim Kensaku As New ViewModel_Kensaku
            ' The name is widened once here so that every full-width literal below matches
            ' half-width input, e.g. "24-8-25(20)" becomes "２４－８－２５（２０）".
            strName = StrConv(strName, VbStrConv.Wide)

            ' Concrete-specification titles: the name is reduced to a bare cement type and
            ' strength series.
            If StrConv(SentakuJyokenTitle, vbWide).Contains("コンク") AndAlso
                StrConv(SentakuJyokenTitle, vbWide).Contains("規格") = True Then

                strName = skData.skReplace(strName, "　", "")

                ' LCase("BB") widened is the full-width lowercase "ｂｂ", and the test is
                ' case-sensitive, so only that form becomes 高炉.
                If strName.Contains(StrConv(LCase("BB"), vbWide)) Then
                    strName = skData.skReplace(strName, StrConv(LCase("BB"), vbWide), "高炉")
                End If

                ' "(高炉)" widens to "（高炉）"; dropping the parentheses makes both spellings end as
                ' plain 高炉.
                If strName.Contains(StrConv(LCase("(高炉)"), vbWide)) Then
                    strName = skData.skReplace(strName, StrConv(LCase("(高炉)"), vbWide), "高炉")
                End If

                If strName.Contains(StrConv(LCase("(普通)"), vbWide)) Then
                    strName = skData.skReplace(strName, StrConv(LCase("(普通)"), vbWide), "普通")
                End If

                'スラグの数値を除外する 20220223
                strName = skData.skReplace(strName, StrConv("24-8-25(20)", vbWide), StrConv("24-8-25", vbWide))
                ' Example: "２４－８－２５（２０）" becomes "２４－８－２５"; other series keep their bracketed
                ' number.
                strName = skData.skReplace(strName, StrConv("18-8-25(20)", vbWide), StrConv("18-8-25", vbWide))

            ElseIf String.IsNullOrWhiteSpace(SentakuJyokenTitle) Then
                ' With no title, only names that look like concrete ("コンク" or the lowercase
                ' full-width "ｃｏ") are touched, and only for the 大阪府 orderer.
                If strName.Contains("コンク") OrElse
                strName.Contains("ｃｏ") Then

                    Select Case H2_SP_Yobidashi.gstr条件_発注者
                        Case "大阪府"
                            'スラグの数値を除外する 20220223
                            strName = skData.skReplace(strName, StrConv("24-8-25(20)", vbWide), StrConv("24-8-25", vbWide))
                            strName = skData.skReplace(strName, StrConv("18-8-25(20)", vbWide), StrConv("18-8-25", vbWide))
                            ' For this orderer the 18-8-20 series is also counted as 18-8-25.
                            strName = skData.skReplace(strName, StrConv("18-8-20", vbWide), StrConv("18-8-25", vbWide))
                    End Select

                End If

            End If

            ' Mechanical weeding names are cut at the first full-width "（" once they use the "ｉ"
            ' spelling; Roman numerals Ⅰ/Ⅱ are first rewritten to "ｉ"/"ｉｉ" so both spellings end
            ' the same.
            If strName.Contains("機械除草") Then
                If strName.Contains("ｉ") Then
                    If strName.Contains("（") Then
                        strName = strName.Substring(0, strName.IndexOf("（"))
                    End If
                ElseIf strName.Contains("Ⅰ") OrElse strName.Contains("Ⅱ") Then
                    strName = skData.skReplace(strName, "Ⅱ", "ｉｉ")
                    strName = skData.skReplace(strName, "Ⅰ", "ｉ")
                    If strName.Contains("（") Then
                        strName = strName.Substring(0, strName.IndexOf("（"))
                    End If
                End If
            End If

            ' The title is not widened here, so it must contain the half-width dot "･" exactly; 製
            ' and 式 become half-width spaces, not empty strings.
            If SentakuJyokenTitle.Contains("規格･仕様") Then
                If strName.Contains("製") Then
                    strName = skData.skReplace(strName, "製", " ")
                End If

                If strName.Contains("式") Then
                    strName = skData.skReplace(strName, "式", " ")
                End If
            End If

            Select Case H2_SP_Yobidashi.gstr条件_発注者
                Case "広島市", "広島県"
                    ' "ＢＴ".ToLower() gives "ｂｔ"; it is expanded only when a tonnage marker "ｔ級" or
                    ' "ｔ積" is also present.
                    If strName.Contains("ＢＴ".ToLower) Then
                        If strName.Contains("ｔ級") OrElse strName.Contains("ｔ積") Then
                            strName = skData.skReplace(strName, "ＢＴ".ToLower(), "ベーストラック")
                        End If
                    End If
            End Select


            ' AndAlso binds tighter than OrElse, so this reads (length > 3 and 施工内容) or (length >
            ' 1 and 施工規模); the length check keeps Substring(Length - 2, 2) in range.
            If strName.Length > 3 AndAlso SentakuJyokenTitle.Contains("施工内容") OrElse
                strName.Length > 1 AndAlso SentakuJyokenTitle.Contains("施工規模") Then

                ' Example: "１０ｍ上" becomes "１０ｍ以上", while a name already ending in "以上" is left
                ' alone; the same applies to 下/以下.
                If strName.Substring(strName.Length - 1, 1) = "上" AndAlso
                  strName.Substring(strName.Length - 2, 2) <> "以上" Then
                    strName = strName.Substring(0, strName.Length - 1) & "以上"
                End If

                If strName.Substring(strName.Length - 1, 1) = "下" AndAlso
                  strName.Substring(strName.Length - 2, 2) <> "以下" Then
                    strName = strName.Substring(0, strName.Length - 1) & "以下"
                End If

                ' A trailing 未 is always completed to 未満, with no check for an existing 未満.
                If strName.Substring(strName.Length - 1, 1) = "未" Then
                    strName = strName.Substring(0, strName.Length - 1) & "未満"
                End If
            End If

            ' Work categories are reduced to 設置, 撤去 or 設置撤去, so "据付・撤去" and "設置撤去" compare equal.
            If strName.Length > 2 AndAlso SentakuJyokenTitle.Contains("作業区分") Then
                strName = skData.skReplace(strName, "設置工", "設置")
                strName = skData.skReplace(strName, "撤去工", "撤去")
                strName = skData.skReplace(strName, "据付・撤去", "設置撤去")
            End If

            ' Rental-correction titles: a name containing "１．０" is replaced whole by 標準, and 標準
            ' then becomes なし, so "１．０" ends as "なし".
            If SentakuJyokenTitle.Contains("賃料") AndAlso SentakuJyokenTitle.Contains("補正") Then
                If strName.Contains("１．０") Then
                    strName = "標準"
                End If

                strName = skData.skReplace(strName, "標準", "なし")
            End If

            ' Small tsu in hiragana, full-width and half-width katakana becomes the large form, so
            ' "クラッシャー" and "クラツシャー" compare equal.
            strName = skData.skReplace(strName, "っ", "つ")
            strName = skData.skReplace(strName, "ッ", "ツ")
            strName = skData.skReplace(strName, "ｯ", "ﾂ")

            '再生砕石、再生クラッシャーラン

            strName = skData.skReplace(strName, "再生砕石", "ｒｃ")


            ' A name that is only a dash skips this step and does not become empty. Otherwise
            ' every "－" and "ー" is removed: "再生クラッシャーラン" → "再生クラツシャーラン" (tsu step above) →
            ' "再生クラツシャラン" → "ｒｃ".
            If (StrConv(strName, VbStrConv.Wide).Trim() <> "－") Then
                strName = skData.skReplace(
                skData.skReplace(
                skData.skReplace(StrConv(strName, VbStrConv.Wide), "－", ""),
                "ー", ""), "再生クラツシャラン", "ｒｃ")

                ' With a crushed-stone title, the remaining crusher-run names shrink to "Ｃ", e.g.
                ' "クラッシャーラン４０" → "Ｃ４０".
                If StrConv(SentakuJyokenTitle, vbWide).Contains("砕石") Then
                    strName = skData.skReplace(
                        skData.skReplace(
                        skData.skReplace(StrConv(strName, VbStrConv.Wide), "－", ""),
                        "ー", ""), "クラツシャラン", "Ｃ")
                End If
            End If

            '鉄筋径


            If SentakuJyokenTitle = "鉄筋材料規格･径" Then
                ' A single range such as "Ｄ１０～Ｄ２５" keeps only its lower end "Ｄ１０"; names with no
                ' "～" or several are unchanged.
                If Split(strName, "～").Count = 2 Then
                    strName = Split(strName, "～")(0)
                End If
            End If

            If SentakuJyokenTitle.Contains("岩質") Then

                ' For rock-type titles only the brackets are dropped and their content stays; the
                ' Kensaku calls below are used for other titles.
                strName = skData.skReplace(strName, "（", "")
                strName = skData.skReplace(strName, "）", "")
            End If

            ' Because AndAlso binds first, haul-distance titles always go through
            ' Kensaku.名称_カッコ内文字削除, while concrete-spec titles go through it only when the name
            ' lacks 各種.
            If SentakuJyokenTitle.Contains("運搬距離") OrElse
        StrConv(SentakuJyokenTitle, vbWide).Contains(StrConv("コンクリート規格", VbStrConv.Wide)) AndAlso
        Not strName.Contains("各種") Then

                strName = Kensaku.名称_カッコ内文字削除(strName, "")
            End If

            If SentakuJyokenTitle.Contains("１日未満補正") Then
                If strName.Contains("（１日未満用）") Then
                    strName = skData.skReplace(strName, "（１日未満用）", "")
                End If
            End If

            ' Substring(4) ignores the first four characters of the table code, so any code whose
            ' remainder equals "0231-812410-00" qualifies; the Length > 3 check keeps Substring(4)
            ' in range.
            If H2_SP_Yobidashi.gstr単価表コード.Length > 3 AndAlso
                H2_SP_Yobidashi.gstr単価表コード.Substring(4) = "B0K00231-812410-00".Substring(4) AndAlso
          SentakuJyokenTitle.Contains("施工区分") Then
                Select Case H2_SP_Yobidashi.gstr条件_発注者
                    Case "広島市", "広島県"

                        strName = Kensaku.名称_カッコ内文字削除(strName, "")
                End Select
            End If

            ' Okurigana is dropped so "込み"/"込" and "付け"/"付" compare equal.
            strName = skData.skReplace(strName, "込み", "込")
            strName = skData.skReplace(strName, "付け", "付")

            If StrConv(SentakuJyokenTitle, vbWide).Contains("バックホウ規格の選択") Then
                If strName.Contains("０．２８ｍ３") Then
                    strName = skData.skReplace(strName, "０．２８ｍ３", "０．２ｍ３")

                End If

                If strName.Contains("０．４５ｍ３") Then
                    strName = skData.skReplace(strName, "０．４５ｍ３", "０．３５ｍ３")
                End If

                ' "０．８０ｍ３" needs its own replacement because it does not contain "０．８ｍ３".
                If strName.Contains("０．８ｍ３") OrElse strName.Contains("０．８０ｍ３") Then
                    strName = skData.skReplace(strName, "０．８ｍ３", "０．６ｍ３")
                    strName = skData.skReplace(strName, "０．８０ｍ３", "０．６ｍ３")
                End If

            End If

            If strName = "全て計上" Then
                strName = "全ての費用"
            End If

            ' Any long-vowel mark still present becomes the full-width hyphen.
            strName = skData.skReplace(strName, "ー", "－")

            '以下失敗については開発中止
            If H2_SP_Yobidashi.gstr単価表コード = "B3K00001-210100-00" OrElse
        H2_SP_Yobidashi.gstr単価表コード = "B3K00001-210020-00" Then
                '20220913
                strName = skData.skReplace(StrConv(strName, VbStrConv.Wide), "小規模（標準）", "標準")
                ' "小規模（標準）" does not match inside "小規模（標準以外）", so the two replacements cannot
                ' interfere; code 210100 is also in the next list and gets both.
                strName = skData.skReplace(StrConv(strName, VbStrConv.Wide), "小規模（標準以外）", "標準以外")
            End If

            If H2_SP_Yobidashi.gstr単価表コード = "B3K00001-210100-00" OrElse
        H2_SP_Yobidashi.gstr単価表コード = "B3K00001-210030-00" OrElse
        H2_SP_Yobidashi.gstr単価表コード = "B3K00001-210410-00" Then
                '20220913
                strName = skData.skReplace(StrConv(strName, VbStrConv.Wide), "上記以外（小規模）", "小規模")

            End If

            '開発用 
            '20220826
            If H2_SP_Yobidashi.gstr単価表コード = "B0K00231-810010-02" AndAlso
        SentakuJyokenTitle.Contains("鉄筋") AndAlso SentakuJyokenTitle.Contains("規格") Then
                ' The whole name is widened and lowercased before "ｄ" is removed, so "Ｄ１３" and
                ' "d13" both become "１３".
                strName = skData.skReplace(StrConv(StrConv(strName, VbStrConv.Wide), VbStrConv.Lowercase), "ｄ", "")
            End If


            ' The title text itself is removed, then the title without "の選択": for title
            ' "バックホウ規格の選択", name "バックホウ規格０．６ｍ３" becomes "０．６ｍ３".
            Dim strReplace As String = SentakuJyokenTitle
            strName = skData.skReplace(strName, strReplace, "")

            strReplace = skData.skReplace(strReplace, "の選択", "")
            strName = skData.skReplace(strName, strReplace, "")
            strName = skData.skReplace(strName, vbCrLf, "")

            Return strName
        Catch ex As Exception
            ' On any exception the message is written to both logs and the function returns an
            ' empty string.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return ""
    End Function
    ''' <summary>
    ''' 選択条件が関わってくるので個別で処理が必要
    ''' </summary>
    ''' <remarks>条件欄が選択状態になり続ける</remarks>
    Private Function 条件比較専用のキーワード置換チェック(ByRef lstCombo As List(Of ListClass),
                                         ByVal SentakuJyokenTitle As String,
                                         ByVal str選択値 As String,
                                         ByVal str発注者_条件 As String,
                                         Optional ByVal strMode As String = "Disp") As String


        Try
            ' The normalized form of the selected value is computed first; every exit below
            ' returns either it or the raw value.
            Dim str置換後選択条件 As String = 条件比較専用のキーワード置換(SentakuJyokenTitle, str選択値)
            ' In the carry-over judgement mode the normalized value is always used, with no
            ' duplicate check.
            If H2_SP_Yobidashi.gstrMode = "自動積上_引継判定" Then
                Return str置換後選択条件
            End If

            ' A decision cached earlier in the first entry's Biko, per mode, is reused: False
            ' means normalizing is safe, True means keep the raw value.
            If lstCombo.Count > 0 Then
                If skData.PrmGet(lstCombo(0).Biko, "条件比較専用のキーワード置換チェック_" & strMode).Trim = "False" Then
                    Return str置換後選択条件
                ElseIf skData.PrmGet(lstCombo(0).Biko, "条件比較専用のキーワード置換チェック_" & strMode).Trim = "True" Then
                    Return str選択値
                End If
            End If

            Dim dic As New Dictionary(Of String, String)
            Dim kensaku As New ViewModel_Kensaku

            Dim bln選択条件重複 As Boolean = False
            For Each lc In lstCombo
                Dim strJyoken = ""
                Dim strJyokenAll = ""
                ' The mode picks which entry text is compared: Name for "name" in any case, Disp
                ' otherwise.
                If StrConv(strMode, vbLowerCase) = "name" Then
                    strJyokenAll = lc.Name
                Else
                    strJyokenAll = lc.Disp
                End If
                strJyoken = Split(strJyokenAll, "[:]")(0)

                ' An entry can hold several "[:]" segments; the first segment that has a non-blank
                ' value for the orderer key replaces the default first segment.
                For Each j In Split(strJyokenAll, "[:]")
                    If String.IsNullOrWhiteSpace(skData.PrmGet(j, str発注者_条件)) = False Then
                        strJyoken = skData.PrmGet(j, str発注者_条件)
                        Exit For
                    End If
                Next

                Dim str変換後選択条件 As String = 条件比較専用のキーワード置換(SentakuJyokenTitle, strJyoken)

                ' Entries get the same normalization as the selected value plus Kensaku's
                ' character cleanup, so the keys compare like for like.
                str変換後選択条件 = kensaku.GetHacyuJyokenValue_MojiSeiri(str変換後選択条件)

                ' Two entries with the same normalized key mean normalization would merge distinct
                ' options, so the raw value must be kept.
                If dic.ContainsKey(str変換後選択条件) Then

                    bln選択条件重複 = True

                Else
                    dic.Add(str変換後選択条件, "")
                End If

            Next
            ' The verdict is stored in the first entry's Biko, which later calls read at the cache
            ' check. A duplicate needs at least two entries, so lstCombo(0) exists in the Else
            ' branch.
            If bln選択条件重複 = False Then
                str選択値 = str置換後選択条件
                If lstCombo.Count > 0 Then lstCombo(0).Biko = skData.PrmSet(lstCombo(0).Biko, "条件比較専用のキーワード置換チェック_" & strMode & " = False")
            Else
                lstCombo(0).Biko = skData.PrmSet(lstCombo(0).Biko, "条件比較専用のキーワード置換チェック_" & strMode & " = True")
            End If
            Return str選択値

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return ""
    End Function

    Function GetHacyuJyokenValue_処理済条件削除(
                                                    strPDF条件 As String,
                                                    str発注者_条件 As String,
                                                    strTitle As String,
                                                    lstJyokenMeisai As List(Of Jyoken_Meisai)
                                                   ) As String

        Try
            Dim dic As New SkClasses.Common.Dictionary
            Dim dicJokyo As New Dictionary(Of String, Object)

            ' If reading the setting throws, the empty dictionary created above is kept and the
            ' adjacent-line path below is used.
            If H2_SP_Yobidashi.gdic設定.ContainsKey("東京都_条件対応表") Then
                Try
                    dicJokyo = H2_SP_Yobidashi.gdic設定("東京都_条件対応表")
                Catch ex As Exception

                End Try

            End If
            Dim strPDF条件_Key As String = ""
            Dim strPDF条件_Value As String = ""

            If Not IsNothing(dicJokyo) AndAlso dicJokyo.Count > 0 Then
                ' Any "(実数入力" suffix is dropped from the title before comparing it with the
                ' table's titles.
                strTitle = Split(strTitle, "(実数入力")(0)

                For Each kv In dicJokyo
                    ' Each table value must have at least two "[,]" fields (condition, title);
                    ' with fewer, the index throws and the outer Catch returns an empty string.
                    Dim strTitleからオートへ変更 = Split(kv.Value, "[,]")(1)

                    If strTitle = "施工量補正" Then
                        If Split(kv.Value, "[,]")(0).Contains("施工量区分") OrElse
                            Split(kv.Value, "[,]")(0).Contains("施工量補正") Then
                            strTitleからオートへ変更 = strTitle
                        End If
                    End If

                    Dim str選択条件 = ""

                    ' A condition part is used only when the first field splits into exactly two
                    ' pieces on ComboHyoujiPlusStr; full-width and double spaces are collapsed
                    ' before splitting into words.
                    If Split(Split(kv.Value, "[,]")(0), H2_SP_Yobidashi.ComboHyoujiPlusStr).Count = 2 Then
                        str選択条件 = Split(Split(kv.Value, "[,]")(0), H2_SP_Yobidashi.ComboHyoujiPlusStr)(1)
                        str選択条件 = skData.skReplace(str選択条件, "　", " ")
                        str選択条件 = skData.skReplace(str選択条件, "  ", " ")
                    End If

                    If String.IsNullOrWhiteSpace(str選択条件) = False Then
                        Dim blnHit As Boolean = False
                        ' Each word must appear in some detail's 選択条件; the first missing word
                        ' leaves blnHit False and the whole entry is skipped.
                        For Each j In Split(str選択条件, " ")
                            If String.IsNullOrWhiteSpace(j) = False Then
                                blnHit = False
                                For Each lm In lstJyokenMeisai
                                    If lm.選択条件.Contains(j) Then
                                        blnHit = True
                                        Exit For
                                    End If
                                Next
                                If blnHit = False Then
                                    Exit For
                                End If
                            End If
                        Next

                        If blnHit = False Then
                            Continue For
                        End If
                    End If

                    ' A title with exactly one "_" is compared by its part after the underscore.
                    If Split(strTitleからオートへ変更, "_").Count = 2 Then
                        strTitleからオートへ変更 = Split(strTitleからオートへ変更, "_")(1)
                    End If

                    If strTitle = "施工量補正" Then
                        If String.IsNullOrWhiteSpace(strTitle) = False AndAlso
                           String.IsNullOrWhiteSpace(Split(kv.Value, "[,]")(0)) = False AndAlso
                        strTitleからオートへ変更 = strTitle Then
                            ' For 施工量補正 the whole key is used, uppercased; other titles use only
                            ' the key's first three characters, and keys shorter than three are
                            ' never matched.
                            strPDF条件_Key = StrConv(kv.Key, vbUpperCase)
                            Exit For
                        End If
                    End If

                    If String.IsNullOrWhiteSpace(strTitle) = False AndAlso
                       String.IsNullOrWhiteSpace(Split(kv.Value, "[,]")(0)) = False AndAlso
                       strTitleからオートへ変更 = strTitle AndAlso kv.Key.Length >= 3 Then
                        strPDF条件_Key = StrConv(kv.Key.Substring(0, 3), vbUpperCase)
                        Exit For
                    End If

                Next
                If String.IsNullOrWhiteSpace(strPDF条件_Key) = False Then
                    ' Only the key's first letter is compared, case-insensitively: with key "ABC",
                    ' lines starting "a" or "A" are removed and others kept, e.g. "A1⏎B2" → "B2".
                    For Each strPDF In Split(strPDF条件, H2_SP_Yobidashi.strCellReturn)
                        If String.IsNullOrWhiteSpace(strPDF) = False AndAlso
                            strPDF条件_Key.Substring(0, 1) <> StrConv(strPDF.Substring(0, 1), vbUpperCase) Then
                            If String.IsNullOrWhiteSpace(strPDF条件_Value) = False Then

                                strPDF条件_Value = strPDF条件_Value & H2_SP_Yobidashi.strCellReturn
                            End If
                            strPDF条件_Value = strPDF条件_Value & strPDF
                        End If
                    Next
                Else
                    ' With no matching entry, the condition text is returned unchanged.
                    strPDF条件_Value = strPDF条件

                End If

                ' This path exits here, before the strKanryo substitution at the end, so a text
                ' with every line removed comes back empty.
                GetHacyuJyokenValue_処理済条件削除 = strPDF条件_Value
                Exit Function
            End If

            '隣接方式は秋田県も使用している
            For i = 0 To Split(strPDF条件, H2_SP_Yobidashi.strCellReturn).Count - 2

                ' Without a table, the first line is dropped and the rest rejoined: "A⏎B⏎C" gives
                ' "B⏎C", and a single line gives "", which becomes strKanryo.
                If strPDF条件_Value = "" Then
                    strPDF条件_Value = Split(strPDF条件, H2_SP_Yobidashi.strCellReturn)(i + 1)
                Else
                    strPDF条件_Value = strPDF条件_Value & H2_SP_Yobidashi.strCellReturn & Split(strPDF条件, H2_SP_Yobidashi.strCellReturn)(i + 1)
                End If
            Next


            Select Case str発注者_条件
                Case "広島県"

                    ' For this table code and title, the full text is restored instead of dropping
                    ' the first line.
                    If H2_SP_Yobidashi.gstr単価表コード.Contains("K00007-322210-00") AndAlso
                         strTitle = "詰石種類" Then
                        strPDF条件_Value = strPDF条件
                        Exit Select
                    End If

                    If H2_SP_Yobidashi.gstr単価表コード.Contains("K00002-222860-N") AndAlso
                        strTitle = "固定基礎" Then
                        ' The full text is restored when any 固定基礎 detail's first strJohAndMark
                        ' segment equals the combined constant on the right.
                        For i = 0 To lstJyokenMeisai.Count - 1
                            If (lstJyokenMeisai(i).タイトル = "固定基礎") AndAlso
                              Split(lstJyokenMeisai(i).選択条件, H2_SP_Yobidashi.strJohAndMark)(0) = strJyokenNashi1 & H2_SP_Yobidashi.strJohJoken & H2_SP_Yobidashi.strJyokenKakko4 Then

                                strPDF条件_Value = strPDF条件
                                Exit For
                            End If
                        Next

                    End If
                Case "広島市"

                    ' A single remaining line that contains this stabilizer label, compared
                    ' half-width and lowercase, counts as already handled and is cleared.
                    If Split(strPDF条件_Value, H2_SP_Yobidashi.strCellReturn).Count = 1 AndAlso
                StrConv(StrConv(strPDF条件_Value, VbStrConv.Narrow), VbStrConv.Lowercase).Contains(StrConv(StrConv("ｾﾒﾝﾄ系固化材  一般軟弱土用･ﾌﾚｺﾝ(標準)", VbStrConv.Narrow), VbStrConv.Lowercase)) Then

                        strPDF条件_Value = ""
                    End If


            End Select

            ' Empty text means every condition is handled, and the strKanryo marker is returned in
            ' its place.
            If strPDF条件_Value = "" Then
                Return H2_SP_Yobidashi.strKanryo
            Else

                Return strPDF条件_Value

            End If

        Catch ex As Exception
            ' On any exception both logs get the message and an empty string is returned, not
            ' strKanryo.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return ""


    End Function
#End Region
End Class
