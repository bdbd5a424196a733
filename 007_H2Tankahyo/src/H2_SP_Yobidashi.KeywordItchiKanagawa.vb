' Picks master entries for automatic accumulation by matching order-document line items and
' condition rows against ListClass master entries, using separate variants for Kanagawa and
' Hiroshima. The Hiroshima matcher normalises each "[イコール]" condition row and hands the value to
' the keyword-pair sub. The sub sets a shared ByRef flag and clears its outputs when a keyword
' matches more than one title or condition row. The Kanagawa matcher reads only the first
' condition row, pulls out a number and checks units. Outcomes go back through return strings and
' ByRef outputs, with success or failure appended to gstr自動確定ログ. Exceptions are logged to
' myEventlog and myFilelog and never rethrown.
Imports SkClasses.Common.SkStringMath.SkFukusu
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' Returns the one list row (a "[改行]"-separated string of "[:]" parameters) that matches a
    ''' document line item, or "" when nothing matches or more than one match exists across all
    ''' items. The hit counter is shared by every item and row. So two items matching the same row,
    ''' or one item matching two rows, both give "".
    ''' </summary>
    Private Function 自動積上_条件一覧を開かずに設計書の明細と照合し計上する_神奈川(ByVal str一覧のリスト As String,
                                                ByVal str一覧の基準 As String,
                                                ByVal dicPdf明細一覧 As Dictionary(Of String, Object),
                                                ByVal strM900_表題 As String,
                                                ByVal str条件_発注者 As String) As String
        Try
            ' Created once and reused for every item and row: Dic reads item fields, vmk and clsJy
            ' normalise text and compare it.
            Dim Dic As New SkClasses.Common.Dictionary
            Dim vmk As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim clsJy As New H2_SP_JyokenJIdo
            Dim cnt As Integer = 0
            Dim str一致判定結果 As String = ""
            Dim strlist名 As String = ""
            ' When an entry's value is not a nested dictionary, strコード and str名称 stay empty. Only
            ' the string comparison then runs for it, with an empty reference text.
            For Each entry In dicPdf明細一覧
                Dim strコード As String = ""
                Dim str名称 As String = ""
                If TypeOf (entry.Value) Is Dictionary(Of String, Object) Then
                    strコード = Dic.ValueGet(entry.Value, "コード", "")
                    Dim str名規単 As String
                    Dim str名 As String = Dic.ValueGet(entry.Value, "名称", "")
                    Dim str規 As String = Dic.ValueGet(entry.Value, "規格", "")
                    Dim str単 As String = Dic.ValueGet(entry.Value, "単位", "")
                    ' Joins name, spec and unit with single spaces, the same shape used for list
                    ' rows below, so the two sides compare alike.
                    str名規単 = str名 & " " & str規 & " " & str単
                    str名称 = str名規単
                End If

                ' Candidate list handed to 文字列比較による判定 as its comparison set. It is rebuilt from
                ' the same rows for every document item, and blank rows still add an entry of two
                ' spaces.
                Dim lst As New List(Of ListClass)
                For Each str行 In Split(str一覧のリスト, "[改行]")
                    Dim lstc As New ListClass
                    lstc.Disp = skData.PrmGet(str行, "名称", "[:]").Trim & " " & skData.PrmGet(str行, "規格", "[:]").Trim & " " & skData.PrmGet(str行, "単位", "[:]").Trim
                    lst.Add(lstc)
                Next

                For Each strlist行 In Split(str一覧のリスト, "[改行]")
                    If Not String.IsNullOrWhiteSpace(strlist行) Then
                        'アイテムを選択
                        Dim str_listコード As String = skData.PrmGet(strlist行, "コード", "[:]").Trim

                        Dim str_多肢PDF項目_list As String
                        str_多肢PDF項目_list = skData.PrmGet(strlist行, "名称", "[:]").Trim & " " & skData.PrmGet(strlist行, "規格", "[:]").Trim & " " & skData.PrmGet(strlist行, "単位", "[:]").Trim

                        Dim str_参考見積 As String = ""
                        Dim str_比較対象 As String = ""
                        str_参考見積 = str名称
                        str_比較対象 = str_多肢PDF項目_list
                        ' Both sides go through the same keyword replacement and then the same
                        ' character clean-up, in that order, so that only normalised texts are
                        ' compared.
                        str_参考見積 = clsJy.条件比較専用のキーワード置換("", str_参考見積)
                        str_比較対象 = clsJy.条件比較専用のキーワード置換("", str_比較対象)

                        str_参考見積 = vmk.GetHacyuJyokenValue_MojiSeiri(str_参考見積)
                        str_比較対象 = vmk.GetHacyuJyokenValue_MojiSeiri(str_比較対象)

                        ' A code match needs a non-blank document code. It counts as a hit
                        ' without running the string comparison.
                        If Not String.IsNullOrWhiteSpace(strコード) AndAlso str_listコード = strコード Then
                            str一致判定結果 = strlist行
                        Else
                            Dim lstc As New ListClass
                            lstc.Disp = str_比較対象
                            lstc.Name = str_比較対象
                            ' The comparison gets the list text as both Disp and Name, and the
                            ' document text as both reference arguments. A non-blank result counts
                            ' as a hit.
                            str一致判定結果 = clsJy.文字列比較による判定(lstc, "", str_参考見積, str_参考見積, str条件_発注者, lst)
                        End If
                        If Not String.IsNullOrWhiteSpace(str一致判定結果) Then
                            ' Seeing a second hit ends the search at once with "", because the
                            ' match is no longer unique.
                            If cnt = 1 Then
                                Return ""
                            End If
                            cnt += 1
                            strlist名 = strlist行
                        End If
                    End If
                Next
            Next
            ' cnt can only be 0 or 1 here, since a second hit has already returned.
            If cnt = 1 Then
                Return strlist名
            Else
                Return ""
            End If
        Catch ex As Exception
            ' Every failure, such as a malformed parameter string, is logged as a warning and
            ' reported as "" (no match).
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Handles only condition titles containing "諸雑費の選択". 諸雑費条件判定 turns the price-table code, the
    ''' "単価表機能設定" centre setting and the year-month into a key text. The first list entry whose Name
    ''' contains that text is returned; otherwise "" is returned.
    ''' </summary>
    Private Function 自動積上_諸雑費の選択(ByVal str条件タイトル As String,
                                 ByVal lst As List(Of ListClass),
                                 ByVal dicパラメータセンタ設定 As Dictionary(Of String, Object),
                                 ByVal str単価表コード As String,
                                 ByVal str歩掛年月 As String) As String

        Try
            If Not str条件タイトル.Contains("諸雑費の選択") Then Return ""
            If Not dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                Return ""
            End If
            ' A blank key means no rule applies, so the list is not searched at all.
            Dim str判定結果 As String = 諸雑費条件判定(str単価表コード, dicパラメータセンタ設定("単価表機能設定"), str歩掛年月)
            If String.IsNullOrWhiteSpace(str判定結果) Then Return ""

            ' List order decides ties: the first containing match wins even if later entries also
            ' contain the key.
            For Each item In lst
                If String.IsNullOrWhiteSpace(item.Name) Then
                    Continue For
                End If
                If item.Name.Contains(str判定結果) Then
                    Dim str As String = item.Name
                    Return item.Name
                End If
            Next
            Return ""

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Hiroshima variant. It scans condition rows of the form "label[イコール]value" and, for a master
    ''' entry whose Disp starts with "#" or "*#", stops at the first row whose numeric value passes
    ''' the keyword sub. It then returns that row in str発注者条件 and its leading number in str数値入力値.
    ''' The result is False only when an exception was caught, for example an empty lst.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_広島(ByVal strpdf条件 As String,
                                                                     ByVal str条件タイトル As String,
                                                                     ByVal str条件_発注者 As String,
                                                                     ByRef str数値入力値 As String,
                                                                     ByRef lst As List(Of ListClass),
                                                                     ByRef strGakusyuvalue As String,
                                                                     ByRef str発注者条件 As String,
                                                                     ByVal str条件タイトル_全 As String) As Boolean
        Try

            Dim clsJy As New H2_SP_JyokenJIdo
            Dim vmk As New H2Classes.ViewModel.ViewModel_Kensaku
            ' Reading lst.Item(0) throws on an empty list, which lands in the Catch and returns
            ' False.
            strGakusyuvalue = lst.Item(0).Name
            Dim blnF_1 As Boolean = False
            '後の条件が複数でテレコになってるので、ispdf条件以外でspdf条件をsplitさせる
            '条件の切り出し
            For Each str行 In Split(strpdf条件, "[改行]")
                ' The "#" or "*#" prefix marks a master entry that expects a number. Other entries
                ' leave every output untouched except strGakusyuvalue.
                If lst.Item(0).Disp.StartsWith("#") OrElse lst.Item(0).Disp.StartsWith("*#") Then
                    'PDFの検索条件と積上単価表の条件が一致する
                    Dim strtemp() As String
                    ' Rows without exactly one "[イコール]" separator are skipped, which also
                    ' guarantees that index 1 exists for the numeric test below.
                    strtemp = Split(str行, "[イコール]")
                    If strtemp.Count <> 2 Then Continue For

                    ' The row is widened to full-width while the master Disp has its markers
                    ' removed ("*#" becomes a space, "#" is dropped). This way both texts are
                    ' compared in the same character width.
                    Dim str印字内容 As String = StrConv(str行, VbStrConv.Wide)
                    Dim str項目名 As String = lst.Item(0).Disp
                    str項目名 = skData.skReplace(skData.skReplace(skData.skReplace(str項目名, "　", ""), "*#", " "), "#", "")
                    str項目名 = StrConv(str項目名, VbStrConv.Wide)

                    Do While str印字内容.Contains("　　")
                        str印字内容 = skData.skReplace(str印字内容, "　　", "　")
                    Loop
                    ' Widening also turns the ASCII separator into its full-width form, so it is
                    ' restored before splitting.
                    str印字内容 = skData.skReplace(str印字内容, "［イコール］", "[イコール]")

                    Dim temp As String() = Split(str印字内容, "[イコール]")

                    If Split(temp(1).Trim, "　").Count > 1 Then
                        str印字内容 = Split(temp(1).Trim, "　")(1)
                    End If

                    ' Every hiragana character found at position 1 or later is blanked everywhere
                    ' it occurs, then the blanks are removed. The first character is kept even if
                    ' it is hiragana, and the length does not change during the loop because one
                    ' character replaces one.
                    For i = 1 To str印字内容.Length - 1
                        If skData.IsHiragana(str印字内容.Substring(i, 1)) Then
                            str印字内容 = skData.skReplace(str印字内容, str印字内容.Substring(i, 1), "　")
                        End If
                    Next
                    str印字内容 = skData.skReplace(str印字内容, "　", "")

                    For i = 1 To str項目名.Length - 1
                        If skData.IsHiragana(str項目名.Substring(i, 1)) Then
                            str項目名 = skData.skReplace(str項目名, str項目名.Substring(i, 1), "　")
                        End If
                    Next
                    str項目名 = skData.skReplace(str項目名, "　", "")

                    ' Final normalisation: MojiSeiri_Itigenka, then all half- and full-width
                    ' spaces are removed from both texts.
                    str項目名 = skData.skReplace(skData.skReplace(vmk.MojiSeiri_Itigenka(str項目名), " ", ""), "　", "")
                    str印字内容 = skData.skReplace(skData.skReplace(vmk.MojiSeiri_Itigenka(str印字内容), " ", ""), "　", "")

                    ' The numeric test uses the original row. For "延長[イコール]12 m" the narrowed
                    ' value "12 m" splits to "12", which is numeric, so the keyword pairs in pita
                    ' are tried.
                    If IsNumeric(Split(StrConv(Split(str行, "[イコール]")(1), VbStrConv.Narrow), " ")(0)) Then
                        '印字内容が数字
                        Dim pita As String() = {"削孔長_削孔長", "鋼材の長_鋼材の長", "入力_入力", "数量_数量", "質量_質量", "長_長", "径_径",
                                                "使用量_使用量", "日数_日数", "月数_月数", "本数_本数", "運転時間_運転時間",
                                                "個数_個数", "面積_面積", "設計数量_設計数量", "距離_距離", "施工量_施工量", "回数_回数"}

                        自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_sub(lst, pita, str条件タイトル, str印字内容, str条件タイトル_全, strpdf条件, str発注者条件, str数値入力値, blnF_1)
                    End If
                    ' blnF_1 can only have been set by the sub, which also clears it for ambiguous
                    ' or unit-mismatched cases.
                    If blnF_1 Then
                        gstr自動確定ログ += vbTab & "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_広島" & "[,]成功"
                        str発注者条件 = str行
                        ' The output number is the first space-separated token of the narrowed
                        ' value, "12" in the example above.
                        str数値入力値 = Split(StrConv(Split(str行, "[イコール]")(1), VbStrConv.Narrow), " ")(0)
                        Exit For
                    End If
                End If
            Next
            ' Reaching here means no exception occurred, whether or not a row matched. Callers
            ' must check str数値入力値 and str発注者条件 for the actual outcome.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks "master_document" keyword pairs against a master condition name and a document value,
    ''' setting blnF_1 for the first pair that matches. It then clears the flag and the outputs
    ''' again if that pair is ambiguous across all titles or all condition rows, or if the master
    ''' unit does not appear in the document text. It returns False only on an exception.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_sub(ByVal lst As List(Of ListClass),
                                                                   ByVal str判定キーワードArray As String(),
                                                                   ByVal strマスタ条件名 As String,
                                                                   ByVal str発注図書 As String,
                                                                   ByVal str条件タイトル_全 As String,
                                                                   ByVal strpdf条件 As String,
                                                                   ByRef str発注者条件 As String,
                                                                   ByRef str数値入力値 As String,
                                                                   ByRef blnF_1 As Boolean) As Boolean
        Try
            ' Both inputs are stripped of all spaces, widened and upper-cased, so every later
            ' comparison ignores width, case and spacing.
            strマスタ条件名 = skData.skReplace(skData.skReplace(strマスタ条件名, " ", ""), "　", "").Trim
            str発注図書 = skData.skReplace(skData.skReplace(str発注図書, " ", ""), "　", "").Trim
            strマスタ条件名 = StrConv(StrConv(strマスタ条件名, VbStrConv.Wide), VbStrConv.Uppercase)
            str発注図書 = StrConv(StrConv(str発注図書, VbStrConv.Wide), VbStrConv.Uppercase)
            Dim strマスタ単位_判定文字列 As String
            Dim str発注図書単位_判定文字列 As String
            Dim str一致文字列 As String
            ' A "絞込文字" value in the entry's Biko replaces the default pairs. A single word "X"
            ' becomes the pair "X_X". More than two parts only shows a message and keeps the
            ' passed-in pairs.
            If Not String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "絞込文字")) Then
                str一致文字列 = skData.PrmGet(lst(0).Biko, "絞込文字")
                If Split(str一致文字列, "_").Count = 1 Then
                    str一致文字列 = str一致文字列 & "_" & str一致文字列
                    str判定キーワードArray = {str一致文字列}
                ElseIf Split(str一致文字列, "_").Count > 2 Then
                    MessageBox.Show("絞込文字の指定が不正です。　絞込文字=" & str一致文字列)
                Else
                    str判定キーワードArray = {str一致文字列}
                End If
            End If
            ' Pairs without exactly two parts, or with a blank half, are skipped. A leading "@"
            ' (full-width "＠" is accepted too) on either half asks for an exact match on that side
            ' instead of a substring match.
            For Each strkyワード In str判定キーワードArray
                If Split(strkyワード, "_").Count <> 2 Then
                    Continue For
                End If
                Dim strマスタ条件名_判定文字列 As String = skData.skReplace(Split(strkyワード, "_")(0), "＠", "@").Trim
                Dim str発注図書_判定文字列 As String = skData.skReplace(Split(strkyワード, "_")(1), "＠", "@").Trim
                If String.IsNullOrWhiteSpace(strマスタ条件名_判定文字列) OrElse
                    String.IsNullOrWhiteSpace(str発注図書_判定文字列) Then
                    Continue For
                End If
                Dim blnマスタ完全一致フラグ As Boolean = False
                Dim blnPdf完全一致フラグ As Boolean = False
                ' The "@" is removed before widening, so the flag stays the only trace of the
                ' exact-match request.
                If strマスタ条件名_判定文字列.StartsWith("@") Then
                    blnマスタ完全一致フラグ = True
                    strマスタ条件名_判定文字列 = strマスタ条件名_判定文字列.Substring(1)
                End If
                If str発注図書_判定文字列.StartsWith("@") Then
                    blnPdf完全一致フラグ = True
                    str発注図書_判定文字列 = str発注図書_判定文字列.Substring(1)
                End If

                strkyワード = StrConv(StrConv(strkyワード, VbStrConv.Wide), VbStrConv.Uppercase)
                strマスタ条件名_判定文字列 = StrConv(StrConv(strマスタ条件名_判定文字列, VbStrConv.Wide), VbStrConv.Uppercase)
                str発注図書_判定文字列 = StrConv(StrConv(str発注図書_判定文字列, VbStrConv.Wide), VbStrConv.Uppercase)

                ' Accepts a substring match on the master name, or an exact master name together
                ' with a document substring match, or an exact document match (with an exact master
                ' name when the master half is also marked).
                If (Not blnマスタ完全一致フラグ AndAlso strマスタ条件名.Contains(strマスタ条件名_判定文字列)) OrElse
                        (blnマスタ完全一致フラグ AndAlso strマスタ条件名 = strマスタ条件名_判定文字列 AndAlso Not blnPdf完全一致フラグ AndAlso str発注図書.Contains(str発注図書_判定文字列)) OrElse
                        (blnPdf完全一致フラグ AndAlso (Not blnマスタ完全一致フラグ OrElse strマスタ条件名 = strマスタ条件名_判定文字列) AndAlso str発注図書 = str発注図書_判定文字列) Then
                    ' Example: the pair "長_長" matches any master name containing "長" through the
                    ' first clause, without looking at the document text. "@数量_数量" needs a master
                    ' name equal to "数量" and a document value containing "数量".
                    blnF_1 = True
                    Dim int一致カウント As Integer = 0
                    ' Ambiguity check 1: if the master half matches more than one tab-separated
                    ' title in str条件タイトル_全, the keyword cannot say which title is meant.
                    For Each str名称 In Split(str条件タイトル_全, vbTab)
                        If Not String.IsNullOrWhiteSpace(str名称) Then
                            str名称 = StrConv(StrConv(str名称, VbStrConv.Wide), VbStrConv.Uppercase)
                            If blnマスタ完全一致フラグ Then
                                If str名称.Trim = strマスタ条件名_判定文字列.Trim Then
                                    int一致カウント += 1
                                End If
                            Else
                                If str名称.Contains(strマスタ条件名_判定文字列) Then
                                    int一致カウント += 1
                                End If
                            End If
                        End If
                    Next
                    ' When ambiguous, the outputs are cleared and the flag is reset, but True is
                    ' still returned because no error occurred.
                    If int一致カウント > 1 Then
                        str発注者条件 = ""
                        str数値入力値 = ""
                        blnF_1 = False
                        Return True
                    End If
                    int一致カウント = 0

                    ' Ambiguity check 2: each condition row is parsed the same way as in the
                    ' Hiroshima caller (widen, collapse spaces, take the second word of the
                    ' value). The rows whose value matches the document half are then counted.
                    For Each strPDF条件行 In Split(strpdf条件, "[改行]")
                        If String.IsNullOrWhiteSpace(strPDF条件行) Then Continue For
                        Dim str印字内容 As String = StrConv(strPDF条件行, VbStrConv.Wide)
                        Do While str印字内容.Contains("　　")
                            str印字内容 = skData.skReplace(str印字内容, "　　", "　")
                        Loop
                        str印字内容 = skData.skReplace(str印字内容, "［イコール］", "[イコール]")
                        Dim temp As String() = Split(str印字内容, "[イコール]")
                        ' Unlike the caller, a row without a separator is not skipped here: its
                        ' whole widened text is compared.
                        If temp.Count > 1 AndAlso Split(temp(1).Trim, "　").Count > 1 Then
                            str印字内容 = Split(temp(1).Trim, "　")(1)
                        End If
                        str印字内容 = StrConv(StrConv(str印字内容, VbStrConv.Wide), VbStrConv.Uppercase)
                        If blnPdf完全一致フラグ Then
                            If str印字内容.Trim = str発注図書_判定文字列 Then
                                int一致カウント += 1
                            End If
                        Else
                            If str印字内容.Contains(str発注図書_判定文字列) Then
                                int一致カウント += 1
                            End If
                        End If
                    Next
                    If int一致カウント > 1 Then
                        str発注者条件 = ""
                        str数値入力値 = ""
                        blnF_1 = False
                        Return True
                    End If
                    ' Only the first matching pair is judged. Later pairs are never tried, even if
                    ' this one was found ambiguous.
                    Exit For
                End If
            Next
            Dim clsJSM As New SkClasses.Common.SkStringMath.SkStringMath
            ' The unit check runs even when no pair matched, but it can only clear blnF_1, never
            ' set it. "￥／" is rewritten to "円／" so both units share one spelling before
            ' normalising.
            strマスタ単位_判定文字列 = skData.MojiSeiri_Itigenka_単位(skData.PrmGet(lst(0).Biko, "単位")).Trim
            str発注図書単位_判定文字列 = skData.skReplace(str発注図書, "￥／", "円／")
            str発注図書単位_判定文字列 = skData.MojiSeiri_Itigenka_単位(str発注図書単位_判定文字列).Trim
            If Not String.IsNullOrWhiteSpace(strマスタ単位_判定文字列) Then
                If Not str発注図書単位_判定文字列.Contains(strマスタ単位_判定文字列) Then
                    ' Exception: a master unit of "層仕上げ" is accepted when the document text
                    ' contains only "層".
                    If Not (strマスタ単位_判定文字列 = "層仕上げ" AndAlso str発注図書単位_判定文字列.Contains("層")) Then
                        blnF_1 = False
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Kanagawa variant. It reads only the first "[改行]" row of strpdf条件, pulls a number out of it
    ''' and returns that number in str数値入力値 when the master Disp starts with "#" or "*#". It then
    ''' clears the number when the document and master units differ. It returns False only on an
    ''' exception, and logs success or failure to gstr自動確定ログ otherwise.
    ''' </summary>
    Private Function 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川(ByVal strpdf条件 As String,
                                      ByVal str条件タイトル As String,
                                      ByRef str数値入力値 As String,
                                      ByRef lst As List(Of ListClass),
                                      ByRef strGakusyuvalue As String,
                                      ByRef str発注者条件 As String,
                                      ByRef str発注者名_条件 As String) As Boolean

        Try

            Dim clsJy As New H2_SP_JyokenJIdo
            Dim clsVmk As New H2Classes.ViewModel.ViewModel_Kensaku
            strGakusyuvalue = lst.Item(0).Name

            ' Split always yields at least one element, so index 0 exists even for an empty
            ' string. Only this first row is ever examined.
            Dim str条件 As String = Split(strpdf条件, "[改行]")(0)
            str条件 = skData.skReplace(skData.skReplace(str条件, "【", ""), "】", "")
            ' For a maintenance-cost row priced in "円", a single non-zero number pulled from the
            ' text replaces the whole row. Zero or several numbers leave the row unchanged.
            If str条件.Contains("整備費") AndAlso str条件.Contains("円") Then
                Dim temp_条件 As String() = {}
                clsVmk.GetHacyuJyokenValue_数値取り出し(str条件, temp_条件)
                If temp_条件.Count = 1 AndAlso CDec(temp_条件(0)) <> 0 Then
                    str条件 = temp_条件(0)
                End If
            End If
            '発注書の条件
            Dim str条件の数値 As String = ""
            ' After narrowing, parentheses are half-width, so the literal "(実数入力)" and the similar
            ' markers below can match. Only the text after such a marker is kept.
            str条件 = StrConv(str条件, VbStrConv.Narrow)
            str条件 = skData.skReplace(str条件, "供用日数(基本料含む)", "").Trim

            If Split(str条件, "(実数入力)").Count > 1 Then
                str条件 = Split(str条件, "(実数入力)")(1).Trim
            End If
            If Split(str条件, "(実数値入力)").Count > 1 Then
                str条件 = Split(str条件, "(実数値入力)")(1).Trim
            End If
            ' For the issuer "川崎市", get発注書_条件リスト rewrites the condition and may return a quantity.
            ' A numeric quantity becomes the number directly.
            If str発注者名_条件 = "川崎市" Then
                Dim _str数量 As String = ""
                str条件 = clsVmk.get発注書_条件リスト(
                        str発注者名_条件, str条件, str条件タイトル, "", gdic設定, _str数量)

                If IsNumeric(_str数量) Then
                    str条件の数値 = _str数量
                End If
            ElseIf str条件 Like "[JＪ]#*" Then
                Dim strfixtemp As String = clsVmk.名称_カッコ内文字削除(str条件, "")
                strfixtemp = clsVmk.MojiSeiri_Itigenka(strfixtemp)
                Dim str条件タイトルtemp As String = clsVmk.名称_カッコ内文字削除(str条件タイトル, "")
                str条件タイトルtemp = clsVmk.MojiSeiri_Itigenka(str条件タイトルtemp)

                If Not String.IsNullOrWhiteSpace(str条件タイトルtemp) AndAlso strfixtemp.Contains(str条件タイトルtemp) Then
                    Dim _str数量２ As String = ""
                    str条件 = clsVmk.get発注書_条件リスト(
                        str発注者名_条件, str条件, str条件タイトル, "", gdic設定, _str数量２)
                    If IsNumeric(_str数量２) Then
                        str条件の数値 = _str数量２
                    End If
                End If
            End If

            ' Fallback: leading digits are collected, and a "." is taken only after some digits
            ' are already collected. Example: "12.5m" gives "1", "12", "12.", "12.5" and stops at
            ' "m". A leading non-digit gives "".
            If Not IsNumeric(str条件の数値) Then
                For i = 0 To str条件.Length - 1
                    If Not IsNumeric(str条件.Substring(i, 1)) AndAlso (Not IsNumeric(str条件の数値) OrElse str条件.Substring(i, 1) <> ".") Then
                        Exit For
                    End If
                    str条件の数値 = str条件の数値 & str条件.Substring(i, 1)
                Next
            End If

            ' Only "#" or "*#" master entries receive the number. The order-condition output is
            ' the raw first row, not the trimmed text.
            If lst.Item(0).Disp.StartsWith("#") OrElse
                lst.Item(0).Disp.StartsWith("*#") Then
                If IsNumeric(str条件の数値) Then
                    'マスタの単位判定後に数値入力値を返す
                    str数値入力値 = str条件の数値
                    str発注者条件 = Split(strpdf条件, "[改行]")(0)
                End If
            End If
            '積上単価表の単位を得る

            Dim str発注図書_単位 As String =
                                clsVmk.MojiSeiri_Itigenka_単位抽出(str条件)


            ' The master unit is taken from Disp first. It falls back to the "単位" parameter in
            ' Biko, normalised and upper-cased, only when Disp yields none.
            Dim strマスタ条件_単位 As String =
                                    clsVmk.MojiSeiri_Itigenka_単位抽出(lst.Item(0).Disp)

            If String.IsNullOrWhiteSpace(strマスタ条件_単位) AndAlso lst.Item(0).Biko.Contains("単位=") Then

                strマスタ条件_単位 = skData.PrmGet(lst.Item(0).Biko, "単位")
                strマスタ条件_単位 = skData.MojiSeiri_Itigenka_単位(strマスタ条件_単位)
                strマスタ条件_単位 = strマスタ条件_単位.ToUpper
            End If

            ' This tests whatever str数値入力値 holds here, including a value passed in by the caller.
            ' Example: 150 with document unit "ｍｍ" and master unit "ｃｍ" becomes 15, and the
            ' document unit is then treated as "ｃｍ".
            If IsNumeric(str数値入力値) AndAlso
            str発注図書_単位.ToLower = "ｍｍ" AndAlso strマスタ条件_単位.ToLower = "ｃｍ" Then
                str数値入力値 = CDbl(str数値入力値) / 10
                str発注図書_単位 = strマスタ条件_単位
            End If
            '単位が異なれば数値なし
            If Not String.IsNullOrWhiteSpace(str発注図書_単位) AndAlso
                Not String.IsNullOrWhiteSpace(strマスタ条件_単位) AndAlso
                str発注図書_単位 <> strマスタ条件_単位 Then

                ' A unit mismatch clears the number but still returns True, so callers must rely
                ' on str数値入力値 being empty rather than on the return value.
                gstr自動確定ログ += vbTab & "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川　単位違" & "[,]失敗"
                str数値入力値 = ""
                Return True
            End If
            ' Success in the log means only that a numeric input value remains after the unit
            ' checks.
            If IsNumeric(str数値入力値) Then
                gstr自動確定ログ += vbTab & "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川" & "[,]成功"

            Else
                gstr自動確定ログ += vbTab & "⑥自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川" & "[,]失敗"
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
End Class
