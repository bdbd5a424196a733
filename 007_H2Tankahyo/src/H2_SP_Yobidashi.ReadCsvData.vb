' Loads a tab-separated settings text into the shared state of H2_SP_Yobidashi. read_CsvData reads
' the whole text, splits it into CR+LF lines, and routes each non-blank line by its leading
' keyword or record code. The destinations are global strings, integers and dictionaries, the
' caller's ByRef arguments, and dicNet. A section variable carries multi-line blocks across lines:
' the 計算設定_端数処理 block, csv and csv+ text, and keyword records. The counter i does the same for
' 基準単価 and 置換コード continuation lines. After the loop it builds inherited conditions from the 学習条件
' text, applies the 更新パラメータ value, and passes the values of the T010, T040, T041, T055, t420,
' t421, t423, t424, t427 and Gakusyu dictionaries through KeywordHenkanToKey.
Imports H2Classes.ViewModel
Imports H2.Kiniri

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable
    ''' <summary>
    ''' Returns True once every line is parsed and the conversion passes finish, and False after any
    ''' exception. dicSelectedJokenOld and dicNet receive entries by Add, so a key already present
    ''' in them makes the Add throw and fails the whole read. The three strings are overwritten only
    ''' when a matching line appears.
    ''' </summary>
    Private Function read_CsvData(ByRef dicSelectedJokenOld As Dictionary(Of String, String), ByRef strHacyusya_県別 As String, ByRef strHacyusya As String, ByRef str発注者マスター名 As String,
                              ByRef lstsp_Keisu As List(Of H2Classes.Model.JyokenClass), ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        ' Holds the text after the last 学習条件 line. It stays Nothing when there is no such line and
        ' is handed to CreatHikitugiFromGakusyuData after the loop.
        Dim str思考条件 As String = Nothing
        Try
            Dim strCSVSection As String = ""
            ' Continuation mode for the loop. It becomes 1 after a 基準単価 line, so that following
            ' KK/KR/KZ/KS/CK/CR/CZ/CS lines extend _str基準単価. It becomes 2 after a 置換コード line, so
            ' that D0/H0 lines extend _str置換コード. A 基準単価編集 line resets it to 0. The value persists
            ' over unrelated lines until one of those headers changes it.
            Dim i As Integer = 0
            ' Holds the text after the last 更新パラメータ line. It stays empty when there is none and is
            ' still passed to set_更新パラメータ after the loop.
            Dim strhiki As String = ""
            gstrKaihatuMoe = ""
            ' Receives the keyword header line and each D/H code record accepted inside the
            ' keyword section.
            Dim csjosp_keyword As New H2_SP_JyokenJIdo
            ' Supplies PrmGet for reading tab-separated parameters such as A010, A011 and A012 out
            ' of the t521, t523, t424 and t427 records.
            Dim ss As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData
            Dim strText As String = ""
            Dim str系変換対象 As String = ""
            str系変換対象 = "C:\H2\H2.Tankahyo\H2_SekoPackage\Sample\h2Tankahyo_VB6toWPF1.txt"
            str系変換対象 = "C:\H2\H2.Tankahyo\H2_SekoPackage\Sample\h2Tankahyo_VB6toWPF.txt"

            ' The view model supplies both the text reader used next and the 施工P条件名対応 handler used
            ' inside the loop.
            Dim view = New H2_ViewModelClass

            strText = view.TextFieldRead(str系変換対象, vbTab)
            ' Lines are split on CR+LF only, and whitespace-only entries are skipped inside the
            ' loop.
            Dim strLines() As String = Strings.Split(strText, vbCrLf)
            Dim spObj = New H2Classes.Model.H2_SP_Models
            ' These are defaults that a later line may override: condition selection 2, condition
            ' tab 0, and empty PDF conditions. Dictionaries such as gdicT040 or gdict427 are not
            ' cleared here, so entries from an earlier call remain, and the Add calls below can
            ' meet keys already present.
            gintjyoukensentaku = 2
            gintjyoukentab = 0
            gstrPDF条件 = ""
            gstrPDF条件_Work = ""
            ' Provides ValueSet, dicCopy and the serialize and parse helpers used throughout the
            ' method.
            Dim dic = New SkClasses.Common.Dictionary
            Dim intT010(20) As Integer
            Dim dic設定keyword = New Dictionary(Of String, String)
            ' Maps the first space-separated token of keisan lines to the key stored in
            ' gdicKeisan. A token missing from this map is stored as written.
            dic設定keyword = 計算設定kyeword変換()
            ' Buffer for the 計算設定_端数処理 block. It holds the lines after the opening line, joined
            ' with CR+LF, up to and including the closing </Row_KeisanSettei_Header> line.
            Dim str設定関連ファイル As String = ""
            For Each item As String In strLines
                If Not String.IsNullOrWhiteSpace(item) Then
                    ' Inside the 計算設定_端数処理 block, every non-blank line goes only to the buffer, so
                    ' none of the keyword checks below run until the closing tag. The first
                    ' buffered line gets no CR+LF prefix because the buffer is still empty.
                    If strCSVSection = "計算設定_端数処理" Then
                        If Not String.IsNullOrWhiteSpace(str設定関連ファイル) Then str設定関連ファイル &= vbCrLf
                        str設定関連ファイル &= item
                        'セクションの終点に達したかどうか
                        If item.Trim = "</Row_KeisanSettei_Header>" Then
                            'セクションを消す
                            strCSVSection = ""
                            ' The finished block text reaches gdic設定 under 計算設定_端数処理 only when the
                            ' closing tag is seen. A block without that tag is never stored.
                            dic.ValueSet(gdic設定, "計算設定_端数処理", str設定関連ファイル)
                        End If

                    Else
                        If Split(item, vbTab)(0).StartsWith("計算設定_端数処理") Then

                            ' A line holding only the keyword opens no block. Any extra text after
                            ' the keyword starts the block, but that opening line itself is not
                            ' buffered.
                            If item.Trim = "計算設定_端数処理" Then
                                strCSVSection = ""
                            Else

                                strCSVSection = "計算設定_端数処理"

                            End If
                        ElseIf Split(item, vbTab)(0).StartsWith("表題単価端数処理") Then
                            ' The stored value is the line passed through skReplace with the
                            ' keyword and an empty replacement, then trimmed. 明細単価端数処理 below is
                            ' handled the same way.
                            dic.ValueSet(gdic設定, "表題単価端数処理", skData.skReplace(item, "表題単価端数処理", "").Trim)

                        ElseIf Split(item, vbTab)(0).StartsWith("明細単価端数処理") Then
                            dic.ValueSet(gdic設定, "明細単価端数処理", skData.skReplace(item, "明細単価端数処理", "").Trim)

                        Else

                            ' These section markers only set or clear strCSVSection; the line
                            ' still runs through the branches below. Each compares a fixed-length
                            ' prefix of the trimmed first tab field. So the four-character 追加構成
                            ' and 参照リスト tests, which use Left of 7, match only when that field is
                            ' exactly the keyword.
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 7)) = LCase("keyword") Then
                                strCSVSection = "keyword"
                            End If
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 7)) = LCase("追加構成") Then
                                strCSVSection = "追加構成"
                            End If
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 7)) = LCase("参照リスト") Then
                                strCSVSection = "参照リスト"
                            End If
                            ' A first field starting with T04, T4, T055, T010 or 明細ユーザー集計区分 ends
                            ' any open section. Such a line also ends a csv or csv+ block instead
                            ' of being appended to it, and it is parsed as its own record below;
                            ' t420 to t427 records fall under the T4 test.
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 3)) = LCase("T04") Then
                                strCSVSection = ""
                            End If
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 2)) = LCase("T4") Then
                                strCSVSection = ""
                            End If
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 4)) = LCase("T055") Then
                                strCSVSection = ""
                            End If
                            If LCase(Left(Trim((Split(item, vbTab)(0))), 4)) = LCase("T010") Then
                                strCSVSection = ""
                            End If

                            If Split(item, vbTab)(0).Trim.StartsWith("明細ユーザー集計区分") = True Then
                                strCSVSection = ""
                            End If
                            ' 一覧定義 lines go straight to dicNet and skip every later check. The key
                            ' is the text before the first space, and the value is the trimmed
                            ' rest. A line without a space makes IndexOf return -1, so Substring
                            ' throws and the read fails through the Catch; a repeated key fails
                            ' the same way.
                            If item.Length > 4 Then
                                If item.Trim.Substring(0, 4) = "一覧定義" Then
                                    dicNet.Add(item.Substring(0, item.IndexOf(" ")).Trim, item.Substring(item.IndexOf(" ")).Trim)
                                    Continue For
                                End If
                            End If
                            ' csv+ is tested before csv because a csv+ field also starts with csv.
                            ' Mid(item, 10) drops the first nine characters, so the header's text
                            ' from the tenth character on becomes the first line of the block. The
                            ' section value then turns the following lines into continuation
                            ' lines.
                            If (LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 4)) = LCase("csv+")) Then
                                item = Strings.Mid(item, 10)
                                _strCSV追加 = item
                                strCSVSection = "csv+"
                            ElseIf (LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 3)) = LCase("csv")) Then
                                item = Strings.Mid(item, 10)
                                strCSVSection = "csv"
                                _strCSV = item
                            ElseIf strCSVSection = "csv" Or strCSVSection = "csv+" Then
                                'csvに続く文字列
                                If strCSVSection = "csv" Then
                                    ' Continuation lines are appended to whichever block is open,
                                    ' joined by CR+LF, until a section marker above clears or
                                    ' changes strCSVSection.
                                    _strCSV &= vbCrLf & item
                                ElseIf strCSVSection = "csv+" Then
                                    _strCSV追加 &= vbCrLf & item
                                Else
                                    '判断不能
                                    MessageBox.Show("データ不正")
                                End If
                            Else
                                ' Only the first 20 characters are searched for the setting
                                ' keywords below, so a keyword starting after position 20 is not
                                ' recognised. The values, however, are cut from the full item.
                                Dim stritem = ""
                                If item.Length > 20 Then
                                    stritem = item.Substring(0, 20)
                                Else
                                    stritem = item
                                End If

                                ' Branch order matters, because a line is handled by the first
                                ' keyword it matches. IndexOf(...) = 0 tests need the keyword at
                                ' the start of the trimmed prefix, while InStr(...) > 0 tests
                                ' accept it anywhere in the prefix. For example, 条件_発注者 X fails
                                ' the 発注者 start test (index 3) and lands in the 条件_発注者 branch.
                                If (LCase(Strings.Left(Trim(Split(stritem, vbTab)(0)), 4)) = LCase("mode")) Then
                                    ' mode takes everything from the fifth character without
                                    ' trimming, so mode1 gives 1.
                                    gintSyanaiMode = Mid(item, 5)
                                ElseIf Trim(stritem).IndexOf("施工P条件名対応") = 0 Then
                                    ' The whole line is passed, together with gdic設定 and
                                    ' _str施工P条件名対応, for the view model to process.
                                    view.施工P条件名対応(item, gdic設定, _str施工P条件名対応)
                                ElseIf Trim(stritem).IndexOf("更新パラメータ") = 0 Then
                                    ' Values follow the pattern Mid(item, keyword position +
                                    ' keyword length + 1), which skips the keyword and one
                                    ' separator character. For example, 更新パラメータ at position 1
                                    ' (length 7) makes the value start at character 9.
                                    strhiki = Mid(item, InStr(item, "更新パラメータ") + Len("更新パラメータ") + 1).Trim()
                                ElseIf Trim(stritem).IndexOf("発注者マスター名") = 0 Then
                                    ' 発注者マスター名 is tested before 発注者 because the shorter keyword is
                                    ' its prefix and would otherwise take these lines.
                                    Dim str As String = Mid(item, InStr(item, "発注者マスター名") + Len("発注者マスター名") + 1)

                                    str発注者マスター名 = str.Trim()

                                ElseIf Trim(stritem).IndexOf("発注者") = 0 Then
                                    Dim str As String = Mid(item, InStr(item, "発注者") + Len("発注者") + 1)

                                    strHacyusya = str.Trim()

                                ElseIf Trim(stritem).IndexOf("ProKiniri") = 0 Then
                                    Dim str As String = Mid(item, InStr(item, "ProKiniri") + Len("ProKiniri") + 1)
                                    ' A non-numeric value after ProKiniri, including an empty one,
                                    ' sets the flag to 0. ProJidoSekisan below follows the same
                                    ' rule.
                                    If Not IsNumeric(str) Then
                                        gintProKiniri = 0
                                    Else
                                        gintProKiniri = CType(str, Integer)
                                    End If

                                ElseIf Trim(stritem).IndexOf("ProJidoSekisan") = 0 Then
                                    Dim str As String = Mid(item, InStr(item, "ProJidoSekisan") + Len("ProJidoSekisan") + 1)
                                    If Not IsNumeric(str) Then
                                        gintProJidoSekisan = 0
                                    Else
                                        gintProJidoSekisan = CType(str, Integer)
                                    End If
                                ElseIf Trim(stritem).IndexOf("県別仕様区分") = 0 Then

                                    Dim str As String = Mid(item, InStr(item, "県別仕様区分") + Len("県別仕様区分") + 1)

                                    strHacyusya_県別 = str.Trim()

                                ElseIf InStr(stritem, "条件_発注者") > 0 Then
                                    ' Only the first non-empty value is kept; once gstr条件_発注者
                                    ' holds text, later lines are ignored. Because it is not reset
                                    ' in this method, a value left from an earlier call also wins.
                                    ' 歩掛年月 below works the same way.
                                    If String.IsNullOrEmpty(gstr条件_発注者) Then
                                        Dim str As String = Mid(item, InStr(item, "条件_発注者") + Len("条件_発注者") + 1)
                                        If Not String.IsNullOrEmpty(str) Then
                                            gstr条件_発注者 = Strings.Trim(str)
                                        End If
                                    End If
                                ElseIf InStr(stritem, "歩掛年月") > 0 Then
                                    If String.IsNullOrEmpty(gstr歩掛年月) Then
                                        Dim str As String = Mid(item, InStr(item, "歩掛年月") + Len("歩掛年月") + 1)
                                        If Not String.IsNullOrEmpty(str) Then
                                            gstr歩掛年月 = Strings.Trim(str)
                                        End If
                                    End If
                                ElseIf InStr(stritem, "mitumorihyoji") > 0 Then
                                    gintMitumjoriHyoji = Mid(item, InStr(item, "mitumorihyoji") + Len("mitumorihyoji") + 1)
                                ElseIf InStr(stritem, "モード") > 0 Then
                                    gintモード = Mid(item, InStr(item, "モード") + Len("モード") + 1)
                                ElseIf InStr(stritem, "prokubu") > 0 Then
                                    gintProKubu = Mid(item, InStr(item, "prokubu") + Len("prokubu") + 1)
                                ElseIf InStr(stritem, "標準mdb") > 0 Then
                                    gstr標準mdb = Mid(item, InStr(item, "標準mdb") + Len("標準mdb") + 1)
                                ElseIf InStr(stritem, "ﾕｰｻﾞｰmdb") > 0 Then
                                    gstrﾕｰｻﾞｰmdb = Mid(item, InStr(item, "ﾕｰｻﾞｰmdb") + Len("ﾕｰｻﾞｰmdb") + 1)

                                ElseIf InStr(stritem, "支給品費設定") > 0 Then
                                    gstr支給品費設定 = Mid(item, InStr(item, "支給品費設定") + Len("支給品費設定") + 1)

                                ElseIf InStr(stritem, "tankahyogamen") > 0 Then
                                    gintGamenNo = Mid(item, InStr(item, "tankahyogamenNo") + Len("tankahyogamenNo"))
                                ElseIf InStr(stritem, "条件自動設定") > 0 Then
                                    ' The value after the keyword is stored in gdic設定 only if it
                                    ' is numeric. If so, it keeps its trailing padding spaces; if
                                    ' it is only the padding spaces, nothing is stored. 工種未契約
                                    ' below follows the same steps.
                                    item += "  "
                                    If IsNumeric(Mid(item & "   ", InStr(item, "条件自動設定") + Len("条件自動設定") + 1)) Then
                                        gdic設定("条件自動設定") = Mid(item & "   ", InStr(item, "条件自動設定") + Len("条件自動設定") + 1)
                                    End If
                                ElseIf InStr(stritem, "工種未契約") > 0 Then
                                    item += "  "
                                    If IsNumeric(Mid(item & "   ", InStr(item, "工種未契約") + Len("工種未契約") + 1)) Then
                                        gdic設定("工種未契約") = Mid(item & "   ", InStr(item, "工種未契約") + Len("工種未契約") + 1)
                                    End If

                                ElseIf InStr(stritem, "jyoukensentaku") > 0 Then
                                    gintjyoukensentaku = Mid(item, InStr(item, "jyoukensentaku") + Len("jyoukensentaku") + 1)
                                ElseIf InStr(stritem, "名称表示") > 0 Then
                                    gint名称表示 = Mid(item, InStr(item, "名称表示") + Len("名称表示") + 1)
                                ElseIf InStr(stritem, "規格表示") > 0 Then
                                    gint規格表示 = Mid(item, InStr(item, "規格表示") + Len("規格表示") + 1)
                                ElseIf ((stritem.Contains("タイヤ損耗費引継")) AndAlso (Not stritem.Contains("タイヤ損耗費引継フラグ"))) Then
                                    ' The フラグ exclusion keeps lines naming 夜間割増引継フラグ or
                                    ' タイヤ損耗費引継フラグ, which contain these keywords, out of these two
                                    ' branches.
                                    _dic設定ワーク.Add("タイヤ損耗費引継", Mid(item, InStr(item, "タイヤ損耗費引継") + Len("タイヤ損耗費引継") + 1).Trim)
                                ElseIf ((stritem.Contains("夜間割増引継")) AndAlso (Not stritem.Contains("夜間割増引継フラグ"))) Then
                                    _dic設定ワーク.Add("夜間割増引継", Mid(item, InStr(item, "夜間割増引継") + Len("夜間割増引継") + 1).Trim)
                                ElseIf InStr(stritem, "自動積み上げ") > 0 Then
                                    ' Update-or-add, so a repeated 自動積み上げ line replaces the
                                    ' earlier value and the last one wins. 明細ユーザー集計区分, 明細種類機能 and
                                    ' 明細区分毎_明細種類_初期値 follow the same pattern.
                                    If gdic設定.ContainsKey("自動積み上げ") Then
                                        gdic設定("自動積み上げ") = Mid(item, InStr(item, "自動積み上げ") + Len("自動積み上げ") + 1).Trim
                                    Else
                                        gdic設定.Add("自動積み上げ", Mid(item, InStr(item, "自動積み上げ") + Len("自動積み上げ") + 1).Trim)
                                    End If

                                ElseIf InStr(stritem, "明細ユーザー集計区分") > 0 Then
                                    ' The raw line is kept in addition to the extracted value
                                    ' stored in gdic設定.
                                    _Str明細ユーザー集計区分 = item
                                    If gdic設定.ContainsKey("明細ユーザー集計区分") Then
                                        gdic設定("明細ユーザー集計区分") = Mid(item, InStr(item, "明細ユーザー集計区分") + Len("明細ユーザー集計区分") + 1).Trim
                                    Else
                                        gdic設定.Add("明細ユーザー集計区分", Mid(item, InStr(item, "明細ユーザー集計区分") + Len("明細ユーザー集計区分") + 1).Trim)
                                    End If

                                ElseIf InStr(stritem, "県土木部単価") > 0 Then
                                    _Str県土木部単価 = Mid(item, InStr(item, "県土木部単価") + Len("県土木部単価") + 1).Trim
                                ElseIf InStr(stritem, "明細種類機能") > 0 Then
                                    If gdic設定.ContainsKey("明細種類機能") Then
                                        gdic設定("明細種類機能") = Mid(item, InStr(item, "明細種類機能") + Len("明細種類機能") + 1).Trim
                                    Else
                                        gdic設定.Add("明細種類機能", Mid(item, InStr(item, "明細種類機能") + Len("明細種類機能") + 1).Trim)
                                    End If
                                ElseIf InStr(stritem, "明細区分毎_明細種類_初期値") > 0 Then
                                    If gdic設定.ContainsKey("明細区分毎_明細種類_初期値") Then
                                        gdic設定("明細区分毎_明細種類_初期値") = Mid(item, InStr(item, "明細区分毎_明細種類_初期値") + Len("明細区分毎_明細種類_初期値") + 1).Trim
                                    Else
                                        gdic設定.Add("明細区分毎_明細種類_初期値", Mid(item, InStr(item, "明細区分毎_明細種類_初期値") + Len("明細区分毎_明細種類_初期値") + 1).Trim)
                                    End If
                                ElseIf LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 6)) = LCase("keisan") Then
                                    ' For keisan lines, the key is the first space-separated
                                    ' token, mapped through dic設定keyword when present, and the
                                    ' value is the trimmed text after that token. For example,
                                    ' keisanA 10 gives 10 under keisanA or its mapped name. The
                                    ' token is cut at spaces even though the branch test reads the
                                    ' first tab field.
                                    Dim str As String = ""
                                    If dic設定keyword.ContainsKey(Strings.Trim(Split(item, " ")(0))) Then
                                        str = dic設定keyword(Strings.Trim(Split(item, " ")(0)))
                                    Else
                                        str = Strings.Trim(Split(item, " ")(0))
                                    End If
                                    gdicKeisan.Add(str, Strings.Trim(Mid(item, (Len(Split(item, " ")(0))) + 1)))
                                ElseIf LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 7)) = LCase("keyword") Then
                                    'CTの基本情報を読み込む
                                    item = Mid(item, 10)
                                    ' Opens the keyword section and passes the text from character
                                    ' 10 on to Yomikomi_CT_Kiso with gdic土木マスター置換用リスト. Later D/H
                                    ' lines in this section go to the same reader.
                                    csjosp_keyword.Yomikomi_CT_Kiso(item, gdic土木マスター置換用リスト)

                                    strCSVSection = "keyword"
                                ElseIf InStr(stritem, "パラメータセンタ設定_優先順") > 0 Then
                                    ' The value is everything after the keyword, left-trimmed. It
                                    ' is kept in _strパラメータセンタ設定_優先順 before item is reused for the
                                    ' serialized text.
                                    item = Mid(item, ("パラメータセンタ設定_優先順").Length + 1)
                                    _strパラメータセンタ設定_優先順 = Strings.LTrim(item)
                                    Dim dichakedir As New Dictionary(Of String, Object)
                                    ' The stored text is parsed into dichakedir. Its 施工パッケージ設定
                                    ' entry is then copied out and serialized back into item, and
                                    ' item becomes the source for gdic設定.
                                    dic.dicserializeReverce(0, dichakedir, _strパラメータセンタ設定_優先順)
                                    Dim dicpacakgesettei As New Dictionary(Of String, Object)
                                    ' Reading dichakedir without a 施工パッケージ設定 key throws
                                    ' KeyNotFoundException, which fails the whole read.
                                    dic.dicCopy(dicpacakgesettei, dichakedir("施工パッケージ設定"))
                                    dic.dicserialize(0, dicpacakgesettei, item)
                                    ' These renames are applied to the serialized text before it
                                    ' is parsed into gdic設定, so entries written with the old
                                    ' spellings arrive under the new ones.
                                    item = skData.skReplace(item, "アスコン", "ｱｽﾌｧﾙﾄ")
                                    item = skData.skReplace(item, "生コン", "生ｺﾝ")
                                    item = skData.skReplace(item, "夜間労務割増自動設定機能使用フラグ", "夜間割増自動設定機能使用フラグ")
                                    ' gdic設定 is cleared before the parse, so values stored there
                                    ' by earlier lines (for example 表題単価端数処理, 自動積み上げ or the
                                    ' 計算設定_端数処理 block) are lost. Only values set by lines after
                                    ' this one survive, plus the original text re-added under
                                    ' パラメータセンタ設定_優先順.
                                    gdic設定.Clear()
                                    dic.dicserializeReverce(0, gdic設定, item)
                                    dic.ValueSet(gdic設定, "パラメータセンタ設定_優先順", _strパラメータセンタ設定_優先順)

                                ElseIf InStr(stritem, "追加コンボリスト") > 0 Then
                                    ' The list text after the keyword is parsed, and each entry is
                                    ' copied into gdic追加コンボリスト alongside whatever it already
                                    ' holds.
                                    item = Mid(item, ("追加コンボリスト").Length + 1)
                                    _str追加コンボリスト = Strings.LTrim(item)
                                    Dim dicCombo As New Dictionary(Of String, Object)
                                    dic.dicserializeReverce(0, dicCombo, _str追加コンボリスト)
                                    For Each de As KeyValuePair(Of String, Object) In dicCombo
                                        gdic追加コンボリスト.Add(de.Key, de.Value)
                                    Next

                                ElseIf InStr(stritem, "施工パッケージ設定") > 0 Then
                                    ' Lines naming 施工パッケージ設定 are only reported to the user;
                                    ' nothing is stored.
                                    MessageBox.Show("現在は使用していない")
                                ElseIf InStr(stritem, "基準単価編集") > 0 Then
                                    ' 基準単価編集 is tested before 基準単価 because the latter is its
                                    ' prefix. Both take the text from character 10, pass it
                                    ' through KeywordHenkanToKey, and set i: 0 here, and 1 for
                                    ' 基準単価 so that following code lines are appended.
                                    _str基準単価_編集 = Mid(item, 10)
                                    _str基準単価_編集 = skData.KeywordHenkanToKey(_str基準単価_編集)
                                    dic.dicserializeReverce(0, gdic基準単価_編集, _str基準単価_編集)
                                    i = 0
                                ElseIf InStr(stritem, "基準単価") > 0 Then
                                    _str基準単価 = Mid(item, 10).Trim
                                    _str基準単価 = skData.KeywordHenkanToKey(_str基準単価)
                                    i = 1
                                ElseIf InStr(stritem, "参照リスト") > 0 Then
                                    ' 参照リスト and 追加構成 values are taken from character 10 and
                                    ' trimmed.
                                    _str参照リスト = Mid(item, 10).Trim
                                ElseIf InStr(stritem, "追加構成") > 0 Then
                                    _str追加構成 = Mid(item, 10).Trim
                                Else
                                    ' While i is 1, a line whose trimmed prefix starts with KK,
                                    ' KR, KZ, KS, or C followed by K, R, Z or S is converted and
                                    ' appended to _str基準単価 on a new line, and no other check runs
                                    ' for it. A trimmed prefix shorter than two characters makes
                                    ' Substring throw and fails the read.
                                    If i = 1 Then
                                        If stritem.Trim().Substring(0, 2) = "KK" OrElse stritem.Trim().Substring(0, 2) = "KR" OrElse
                                           stritem.Trim().Substring(0, 2) = "KZ" OrElse stritem.Trim().Substring(0, 2) = "KS" OrElse
                                           stritem.Trim().Substring(0, 2) Like "C[KRZS]" Then
                                            item = skData.KeywordHenkanToKey(item.Trim)
                                            _str基準単価 &= vbCrLf & item
                                            Continue For
                                        End If
                                    End If
                                    ' 置換コード starts the second continuation mode. The following
                                    ' D0/H0 lines are converted and appended to _str置換コード instead
                                    ' of being read as code records.
                                    If InStr(stritem, "置換コード") > 0 Then
                                        _str置換コード = Mid(item, 10)
                                        _str置換コード = skData.KeywordHenkanToKey(_str置換コード)
                                        i = 2
                                    Else
                                        If i = 2 Then
                                            If stritem.Trim().Substring(0, 2) = "D0" OrElse stritem.Trim().Substring(0, 2) = "H0" Then
                                                item = skData.KeywordHenkanToKey(item.Trim)
                                                _str置換コード &= vbCrLf & item
                                                Continue For
                                            End If
                                        End If
                                        ' Other lines starting with D or H, apart from those
                                        ' mentioning the listed words, are code records. They are
                                        ' accepted only inside the keyword section; otherwise the
                                        ' user sees データ不正 and the line is dropped.
                                        If (LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 1)) = LCase("D") _
                                           Or LCase(Strings.Left(Trim(Split(item, vbTab)(0)), 1)) = LCase("H")) _
                                            And (Not (item.Contains("見積単価") Or item.Contains("階層表示") Or
                                                    item.Contains("登録単価") Or item.Contains("コード指定") Or item.Contains("直接単価") Or item.Contains("_置換") Or
                                                    item.Contains("直接単価入力"))) Then
                                            '単価コード
                                            If strCSVSection = "keyword" Then
                                                csjosp_keyword.Yomikomi_CT_Kiso(item, gdic土木マスター置換用リスト)
                                            Else
                                                '判断不能
                                                MessageBox.Show("データ不正")
                                            End If

                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("GAKU") Then
                                            ' For GAKU lines, the text after the first
                                            ' space-separated token is split at its first tab.
                                            ' That field, with T055 replaced by T421, becomes the
                                            ' key. The value is what skReplace leaves after
                                            ' removing the field, minus one leading tab. An
                                            ' existing key is overwritten, so the last GAKU line
                                            ' wins and also replaces entries added from t420
                                            ' lines.
                                            Dim str明細IDと明細内容_BACK = Strings.Trim(Mid(item, Len((Split(item, " "))(0)) + 1))
                                            If Strings.Trim(str明細IDと明細内容_BACK) <> "" Then
                                                Dim strKey As String = skData.skReplace((Split(str明細IDと明細内容_BACK, vbTab)(0)), "T055", "T421")
                                                Dim strValue = skData.skReplace(str明細IDと明細内容_BACK, Split(str明細IDと明細内容_BACK, vbTab)(0), "")
                                                If strValue.Substring(0, 1) = vbTab Then
                                                    strValue = strValue.Substring(1)
                                                End If
                                                If Not gdicGakusyu.ContainsKey(strKey) Then
                                                    gdicGakusyu.Add(strKey, strValue)
                                                Else
                                                    gdicGakusyu(strKey) = strValue
                                                End If
                                            End If
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("T040") Then
                                            ' T040 and T041 records are fixed-width: characters 1
                                            ' to 12, trimmed, form the key, and the text from
                                            ' character 13 is the value. For T041, the first line
                                            ' with a key is kept and later duplicates are skipped.
                                            gdicT040.Add(Strings.Trim(Mid(item, 1, 12)), Mid(item, 13))
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("T041") Then
                                            If (Not gdicT041.ContainsKey(Strings.Trim(Mid(item, 1, 12)))) Then
                                                gdicT041.Add(Strings.Trim(Mid(item, 1, 12)), Mid(item, 13))
                                            End If

                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("T055") Then
                                            '明細内容
                                            Dim str As String = skData.KeywordHenkanToKey(item)

                                            Dim str1 As String = ""
                                            ' T055 keys come from the converted line in one of
                                            ' three ways. If B000= occurs, the key is the text
                                            ' before it and the value starts at B000=. Otherwise,
                                            ' with no triple space, the key ends at the first
                                            ' space. Failing both, it ends at the first triple
                                            ' space.
                                            If str.IndexOf("B000=") > -1 Then
                                                str1 = Strings.Trim(str.Substring(0, str.IndexOf("B000=")))
                                                gdicT055.Add(str1, Strings.Trim(str.Substring(str.IndexOf("B000="))))
                                            Else

                                                If str.IndexOf("   ") < 0 Then

                                                    ' DZ followed by a space is masked as DZ@ so that
                                                    ' the space does not end the key, then restored in
                                                    ' key and value. For example, the converted line
                                                    ' T0551DZ 01 abc gives key T0551DZ 01 and value abc.
                                                    ' A line with no space at all makes Substring throw
                                                    ' and fails the read.
                                                    str = skData.skReplace(str, "DZ ", "DZ@")
                                                    Dim strkey As String = Strings.Trim(str.Substring(0, str.IndexOf(" ")))
                                                    Dim strval As String = skData.skReplace(Strings.Trim(str.Substring(str.IndexOf(" "))), "DZ@", "DZ ")
                                                    Dim strkey明細名 As String = skData.skReplace((Strings.Trim(str.Substring(0, str.IndexOf(" ")))), "DZ@", "DZ ")
                                                    gdicT055.Add(strkey明細名, strval)

                                                Else
                                                    str1 = Strings.Trim(str.Substring(0, str.IndexOf("   ")))
                                                    gdicT055.Add(str1, Strings.Trim(str.Substring(str.IndexOf("   "))))
                                                End If

                                            End If



                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t420") Then
                                            '明細条件
                                            Dim str As String = item.Substring(10)
                                            ' t420 lines lose their first 10 characters through
                                            ' Substring(10), unlike the Mid(item, 10) used
                                            ' elsewhere, which drops nine; the rest is then
                                            ' converted.
                                            str = skData.KeywordHenkanToKey(str)

                                            ' When A011 contains _置換, the record is not stored in
                                            ' gdict420. Instead, A011 cut just after _置換 becomes a
                                            ' gdicGakusyu key with the M900 parameter as its
                                            ' value, added only if absent. For example, A011 =
                                            ' X_置換Y gives key X_置換.
                                            If skData.PrmGet(str, "A011", vbTab).Contains("_置換") Then

                                                Dim str単位_明細名 = skData.PrmGet(str, "A011", vbTab)
                                                str単位_明細名 = str単位_明細名.Substring(0, str単位_明細名.IndexOf("_置換") + 3)
                                                If gdicGakusyu.ContainsKey(str単位_明細名) = False Then
                                                    gdicGakusyu.Add(str単位_明細名.Trim, skData.PrmGet(str, "M900", vbTab))
                                                End If
                                            Else
                                                ' Otherwise, the key is the raw line's text before
                                                ' B000= or B000[イコール], and the value is the
                                                ' converted text. Lines with neither marker use the
                                                ' first tab field as key and the rest of the raw
                                                ' line as value, which the pass after the loop
                                                ' converts.
                                                If item.IndexOf("B000=") > -1 Then
                                                    Dim str1 As String = Strings.Trim(item.Substring(0, item.IndexOf("B000=")))
                                                    gdict420.Add(str1, str)
                                                ElseIf item.IndexOf("B000[イコール]") > -1 Then
                                                    Dim str1 As String = Strings.Trim(item.Substring(0, item.IndexOf("B000[イコール]")))
                                                    gdict420.Add(str1, str)
                                                Else
                                                    gdict420.Add(Split(item, vbTab)(0), item.Substring((Split(item, vbTab)(0)).Length).Trim)
                                                End If
                                            End If
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t421") Then
                                            ' For t421, the key is the text up to the first
                                            ' space-B pair, and the value is B plus what follows
                                            ' it; T4211 B000=1 gives key T4211 and value B000=1.
                                            ' Without a space-B pair, InStr returns 0, the key is
                                            ' empty, and the line is skipped.
                                            Dim str1 As String = Strings.Trim(Mid(item, 1, InStr(item, " B")))
                                            Dim str2 As String = Strings.Trim(Mid(item, InStr(item, " B") + 2))
                                            If (Not Strings.Trim(str1) = "") Then
                                                gdict421.Add(str1.Trim(), "B" & str2)
                                            End If
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t423") Then
                                            ' For t423, the key comes from the first 12 characters
                                            ' of the trimmed line, and the value from character 13
                                            ' of the untrimmed line, converted.
                                            Dim strkomoku = Mid(item, 13)
                                            strkomoku = skData.KeywordHenkanToKey(strkomoku)
                                            gdict423.Add(Strings.Trim(Mid(item.Trim, 1, 12)), strkomoku)
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t521") Then
                                            Dim 明細内容 = Mid(item, 13)
                                            明細内容 = skData.KeywordHenkanToKey(明細内容)
                                            ' t521 and t523 records are keyed by their A010
                                            ' parameter, with A011 as value, and t521 keeps the
                                            ' first occurrence. t523 adds to gdicSelectedJoken and
                                            ' to the caller's dicSelectedJokenOld, whose Add
                                            ' throws on a repeated A010 and fails the read.
                                            If Not gdicSelecteditiran.ContainsKey(ss.PrmGet(明細内容, "A010", vbTab)) Then
                                                gdicSelecteditiran.Add(ss.PrmGet(明細内容, "A010", vbTab), ss.PrmGet(明細内容, "A011", vbTab))
                                            End If
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t523") Then
                                            Dim 明細内容 = Mid(item, 13)
                                            明細内容 = skData.KeywordHenkanToKey(明細内容)
                                            gdicSelectedJoken.Add(ss.PrmGet(明細内容, "A010", vbTab), ss.PrmGet(明細内容, "A011", vbTab))
                                            dicSelectedJokenOld.Add(ss.PrmGet(明細内容, "A010", vbTab), ss.PrmGet(明細内容, "A011", vbTab))
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t424") Then
                                            Dim 明細内容 = Mid(item, 13)
                                            明細内容 = skData.KeywordHenkanToKey(明細内容)
                                            ' For t424, the key is the first 13 characters,
                                            ' trimmed. A repeated key is reported to the user and
                                            ' the earlier record is kept.
                                            If gdict424.ContainsKey(item.Substring(0, 13).Trim) Then
                                                MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。T424➡" & ss.PrmGet(明細内容, "A011", vbTab))
                                            Else
                                                gdict424.Add(item.Substring(0, 13).Trim, 明細内容)
                                            End If

                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("t427") Then
                                            Dim 明細内容 = Mid(item, 13)
                                            明細内容 = skData.KeywordHenkanToKey(明細内容)
                                            ' When A011 contains 賃料補正, 賃料長期補正 or 損率補正, a numeric
                                            ' A012 is rewritten through PrmSet to 実数入力: followed
                                            ' by the number. The rewritten record is the one read
                                            ' and stored below.
                                            If ss.PrmGet(明細内容, "A011", vbTab).Contains("賃料補正") _
                                                OrElse ss.PrmGet(明細内容, "A011", vbTab).Contains("賃料長期補正") _
                                                OrElse ss.PrmGet(明細内容, "A011", vbTab).Contains("損率補正") Then
                                                If IsNumeric(ss.PrmGet(明細内容, "A012", vbTab)) Then
                                                    If Not (ss.PrmGet(明細内容, "A012", vbTab).Contains("実数入力")) Then
                                                        明細内容 = skData.PrmSet(明細内容, "A012=実数入力:" & ss.PrmGet(明細内容, "A012", vbTab), vbTab)
                                                    End If

                                                End If
                                            End If
                                            ' A record is stored only when its A011 name is new to
                                            ' gdicHikitugiJyoken and its 13-character key is new
                                            ' to gdict427. Either duplicate is reported and the
                                            ' record skipped, so the two dictionaries are filled
                                            ' together.
                                            If (Not gdicHikitugiJyoken.ContainsKey(ss.PrmGet(明細内容, "A011", vbTab))) Then
                                                If gdict427.ContainsKey(item.Substring(0, 13).Trim) Then
                                                    MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。T427➡" & item.Substring(0, 13).Trim)

                                                Else
                                                    Dim Key = ss.PrmGet(明細内容, "A011", vbTab)
                                                    Dim Value = ss.PrmGet(明細内容, "A012", vbTab)
                                                    ' An A012 with exactly one [_] separator keeps only
                                                    ' the part after it, so X[_]5 stores 5. With no
                                                    ' separator, or with more than one, the whole value
                                                    ' is stored.
                                                    If Split(Value, "[_]").Count = 2 Then
                                                        Value = Split(Value, "[_]")(1)
                                                    End If
                                                    gdicHikitugiJyoken.Add(Key, Value)
                                                    gdict427.Add(item.Substring(0, 13).Trim, 明細内容)
                                                End If

                                            Else
                                                MessageBox.Show("引継条件のキーが重複しています。引継条件を見直してください。dicHikitugiJyoken➡" & ss.PrmGet(明細内容, "A011", vbTab))
                                            End If


                                        ElseIf InStr(item, "autotan") > 0 Then
                                            ' autotan is found anywhere in the full line, not only
                                            ' in the 20-character prefix, and the value is the
                                            ' text after it and one separator.
                                            gintautotan = Mid(item, InStr(item, "autotan") + Len("autotan") + 1)
                                        ElseIf LCase(Strings.Left(Split(item, vbTab)(0), 4)) = LCase("T010") Then
                                            ' T010 records use the same 12-character key layout as
                                            ' T040.
                                            gdicT010.Add(Strings.Trim(Mid(item, 1, 12)), Mid(item, 13))

                                        ElseIf InStr(LCase(Split(item, vbTab)(0)), LCase("tankahyoresult")) = vbEmpty Then
                                            '条件タブ
                                            If InStr(item, "jyoukentab") > 0 Then
                                                ' These remaining settings are checked only when the
                                                ' first tab field does not contain tankahyoresult
                                                ' (InStr returns 0, which equals vbEmpty). A
                                                ' non-integer jyoukentab leaves the raw text in
                                                ' _strjyoukentab and sets the tab to 0.
                                                Dim str As String = Mid(item, InStr(item, "jyoukentab") + Len("jyoukentab") + 1)
                                                _strjyoukentab = str
                                                If Integer.TryParse(str, gintjyoukentab) Then
                                                Else
                                                    gintjyoukentab = 0
                                                End If
                                            ElseIf InStr(item, "pdfjyouken") > 0 Then
                                                'PDF出力の条件
                                                gstrPDF条件 = Mid(item, InStr(item, "pdfjyouken") + Len("pdfjyouken") + 1)
                                            ElseIf InStr(item, "更新区分") > 0 Then
                                                ' The 更新区分 value is kept in _gstr更新区分 and upserted
                                                ' into gdic設定.
                                                _gstr更新区分 = Mid(item, InStr(item, "更新区分") + Len("更新区分") + 1).Trim
                                                If gdic設定.ContainsKey("更新区分") Then
                                                    gdic設定("更新区分") = _gstr更新区分
                                                Else
                                                    gdic設定.Add("更新区分", _gstr更新区分)
                                                End If
                                            ElseIf (item.StartsWith("学習条件")) Then
                                                ' The text after 学習条件 and one separator is kept only
                                                ' if it has at least two characters. 学習条件 ab gives
                                                ' ab, while 学習条件 a gives an empty string. A later
                                                ' 学習条件 line replaces an earlier one.
                                                If (item.Length > ("学習条件").Length + 2) Then
                                                    str思考条件 = item.Substring(("学習条件").Length + 1)
                                                Else
                                                    str思考条件 = ""
                                                End If
                                            End If
                                        End If
                                    End If


                                End If
                            End If

                        End If
                    End If

                End If
            Next
            ' Runs once all lines are parsed, with the last 学習条件 text or Nothing, and before the
            ' conversion passes below change the dictionary values.
            CreatHikitugiFromGakusyuData(str思考条件)

            ' The update parameters are applied as the dictionary path (Read_renkeiData) applies them.
            set_更新パラメータ(strhiki)
            ' Each pass enumerates a copy made by dicCopy and writes converted values back into
            ' the global, so the collection being enumerated is not the one modified. Keys stay
            ' unchanged.
            Dim dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdicT010)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdicT010(de.Key) = skData.KeywordHenkanToKey(gdicT010(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdicT040)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                ' [タブ] markers are swapped to 『タブ』 before conversion and back afterwards, so
                ' KeywordHenkanToKey never receives the literal [タブ] text and the marker returns
                ' as written.
                Dim str As String = gdicT040(de.Key).Replace("[タブ]", "『タブ』")
                gdicT040(de.Key) = skData.KeywordHenkanToKey(str).Replace("『タブ』", "[タブ]")
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdicT055)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdicT055(de.Key) = skData.KeywordHenkanToKey(gdicT055(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdicT041)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdicT041(de.Key) = skData.KeywordHenkanToKey(gdicT041(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdict420)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdict420(de.Key) = skData.KeywordHenkanToKey(gdict420(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdict421)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdict421(de.Key) = skData.KeywordHenkanToKey(gdict421(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdict423)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdict423(de.Key) = skData.KeywordHenkanToKey(gdict423(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdict424)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdict424(de.Key) = skData.KeywordHenkanToKey(gdict424(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdict427)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdict427(de.Key) = skData.KeywordHenkanToKey(gdict427(de.Key))
            Next
            dicTemp = New Dictionary(Of String, String)
            dic.dicCopy(dicTemp, gdicGakusyu)
            For Each de As KeyValuePair(Of String, String) In dicTemp
                gdicGakusyu(de.Key) = skData.KeywordHenkanToKey(gdicGakusyu(de.Key))
            Next
            ' True is set only after the loop and every conversion pass complete.
            read_CsvData = True
        Catch ex As Exception
            ' On failure, the message goes to the event log and the file log, the user is told,
            ' and False is returned. Globals and ByRef arguments already filled by earlier lines
            ' keep those values.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("read_CsvData に失敗しました。")
            read_CsvData = False
        End Try

    End Function

End Class
