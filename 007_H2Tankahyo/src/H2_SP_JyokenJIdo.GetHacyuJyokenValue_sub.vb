' Works out which order-condition value a condition row takes for an issuer, and records that
' choice in the shared condition rows. The selected text is normalised and the row title is
' stripped from it. Selections from earlier visible rows then use up lines of the "[改行]"-separated
' strPDF条件, whose first line is always the current candidate. Real-number rows are matched against
' 上限/下限 parameters, and every other row goes to the 判定 overloads. strPDF条件 is passed by reference
' and becomes "完了" once emptied or "異常" on a mismatch, and any exception is logged and yields "".
Imports System.Diagnostics
Imports System.Windows
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common

Partial Public Class H2_SP_JyokenJIdo


#Region "発注条件の条件値を取得する"
    ''' <summary>
    ''' 発注条件の条件値を取得する
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei"></param>
    ''' <param name="strPDF条件"></param>
    ''' <param name="strM900_表題"></param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intGyo_Jyoken"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="str選択値"></param>
    ''' <returns></returns>
    Private Function GetHacyuJyokenValue_sub(str発注者_条件 As String, strTankahyoMei As String, ByRef strPDF条件 As String, strM900_表題 As String, lstCombo As List(Of ListClass),
                                     intGyo_Jyoken As Integer, intGyo_JyokenOld_自動積上 As Integer, SentakuJyokenTitle As String, str選択値 As String,
                                     ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), str実数_Atai As String, dic設定 As Dictionary(Of String, Object),
                                     str選択値_org As String) As String

        ' Every exit path returns a string, and "" means no value could be set; strPDF条件 is ByRef,
        ' so edits made before an early return or an exception stay with the caller.
        Try

            ' LCase runs before the Wide conversion, so half-width capitals end up as full-width
            ' lower case and compare the same way as the normalised titles below.
            str選択値 = StrConv(LCase(str選択値), VbStrConv.Wide)

            Dim vm As New H2Classes.ViewModel.ViewModel_Kensaku

            '条件比較専用のキーワード置換チェック
            str選択値 = 条件比較専用のキーワード置換チェック(lstCombo, SentakuJyokenTitle, str選択値, str発注者_条件, "Disp")

            '文字整理
            Dim strJYOKEN_SENTAKU As String = vm.GetHacyuJyokenValue_MojiSeiri(str選択値)
            ' The title goes through the same MojiSeiri step as the value, so both sides of the
            ' removals below use one normal form.
            Dim scsentakuJyotaku As String = vm.GetHacyuJyokenValue_MojiSeiri(SentakuJyokenTitle)

            ' Keeps the normalised value before the title is removed; the 大阪府 fallback below
            ' restores it.
            Dim str選択値_Disp As String = strJYOKEN_SENTAKU

            ' skReplace is called with an empty replacement to take the title text out of the
            ' value, leaving only the option part.
            strJYOKEN_SENTAKU = skData.skReplace(strJYOKEN_SENTAKU, scsentakuJyotaku, "")
            If String.IsNullOrWhiteSpace(strJYOKEN_SENTAKU) = False Then
                ' A second pass strips the title with "使用量" dropped from it. For example, title
                ' "燃料使用量" and value "燃料使用量燃料A" give "燃料A" after the first pass and "A" after this
                ' one.
                strJYOKEN_SENTAKU = skData.skReplace(strJYOKEN_SENTAKU, skData.skReplace(scsentakuJyotaku, "使用量", ""), "")
            End If

            '------------------------------------------
            '2021.4.2"大阪府-現場打ち杭工"で"ケーシング杭"、"ケーシングビット杭"オプション順が逆転されたため、対応
            '   "大阪府-プレキャスト鉄筋コンクリート杭"からコピーしたオプション設定のため、"現場打ち杭工"にコピー実行した際にコピー元のオプション順が優先されたため
            '   "現場打ち杭工"オプション選択で「ケーシングビット杭」選択-のため、「開口径120,140」を選択しておっkる
            '   ただし、「ケーシングビット杭」の基礎単位が「200mm」のため、さらにモバイル項目として「開口径130」が作成され、この選択が行われるため、正しく計算が行われない。
            If String.IsNullOrWhiteSpace(strJYOKEN_SENTAKU) AndAlso str発注者_条件 = "大阪府" Then
                ' The restore happens only when there are combo items that the full display text
                ' could still be matched against.
                If lstCombo.Count > 0 Then
                    strJYOKEN_SENTAKU = str選択値_Disp
                End If
            End If
            '------------------------------------------

            For i As Integer = intGyo_JyokenOld_自動積上 + 1 To intGyo_Jyoken - 1

                ' The loop walks the rows strictly between the previous auto-accumulation row and
                ' the current row, so it does nothing when the two are adjacent. Only rows whose
                ' CbxDisp equals "Visible" in any case count.
                If StrConv(lstJyokenMeisai.Item(i).CbxDisp, VbStrConv.Uppercase) = StrConv("Visible", VbStrConv.Uppercase) Then
                    If IsNothing(lstJyokenMeisai.Item(i).選択条件) = False Then
                        Dim lstCombo2 As New List(Of ListClass)
                        Dim str選択値_分割() As String
                        ' Only the text before the first "[,]" of the earlier row's selection is
                        ' used, wrapped as a single combo item with code 10.
                        str選択値_分割 = Strings.Split(lstJyokenMeisai.Item(i).選択条件, "[,]")
                        lstCombo2.Add(New ListClass(10, str選択値_分割(0), str選択値_分割(0)))

                        Dim strTempt As String
                        ' Checks whether the current value matches that earlier row's choice. A
                        ' non-empty result means this line of strPDF条件 belonged to the earlier
                        ' row.
                        strTempt = GetHacyuJyokenValue_sub_判定("", str発注者_条件, lstCombo2, SentakuJyokenTitle,
                                                    strJYOKEN_SENTAKU, str選択値, str選択値_org)

                        If String.IsNullOrWhiteSpace(strTempt) = False Then
                            ' The consumed condition is removed first, so the next line of
                            ' strPDF条件 becomes the candidate for this row.
                            strPDF条件 = GetHacyuJyokenValue_処理済条件削除(strPDF条件, str発注者_条件, SentakuJyokenTitle, lstJyokenMeisai)
                            ' Split always returns at least one element, so index 0 is valid even
                            ' when strPDF条件 is empty.
                            str選択値_org = Strings.Split(strPDF条件, "[改行]")(0)

                            Dim strCheckValue As String = ""
                            ' The new candidate line is turned back into a selection value through
                            ' the shared gdic設定 settings and normalised again. Each matching
                            ' earlier row therefore moves the candidate forward by one line.
                            str選択値 = vm.get発注書_条件リスト(str発注者_条件, str選択値_org, SentakuJyokenTitle, "", gdic設定, strCheckValue)

                            strJYOKEN_SENTAKU = vm.GetHacyuJyokenValue_MojiSeiri(str選択値)
                        End If
                    End If
                End If
            Next

            '超過口径指定の処理追加
            '   大阪府moreなし自動積上対応
            '2020.11.4
            '   条件が複数選択された場合（PDF条件書き出し）は一度スルーする。
            If SentakuJyokenTitle = "１日未満補正" Then
                ' For "１日未満補正", the code first checks whether the normalised value already equals
                ' a combo item name after trimming.
                Dim 選択項目あり As Boolean = False
                For Each cmb In lstCombo

                    If cmb.Name.Trim() = strJYOKEN_SENTAKU.Trim() Then
                        選択項目あり = True
                        Exit For
                    End If
                Next
                ' When no item matches, strPDF条件 is reordered so that lines holding any of the
                ' four cost keywords come first.
                If 選択項目あり = False Then
                    Dim 追加str As String = ""
                    Dim 追加あり As Boolean = False
                    ' Keyword lines are each put in front of what has been built so far, and other
                    ' lines are appended in order. For example, "A", "全て計上", "B" becomes "全て計上",
                    ' "A", "B".
                    For Each 項目 In Split(strPDF条件, "[改行]")
                        Dim 書き込み = False
                        For Each strCheck In Split("全ての費用,全て計上,労務費のみ,材料費のみ", ",")
                            If 項目.Contains(strCheck) Then
                                追加str = 項目 & "[改行]" & 追加str
                                書き込み = True
                                追加あり = True
                                Exit For
                            End If
                        Next
                        ' A non-keyword line gets a "[改行]" separator only when text already
                        ' exists, so the first line has no leading separator.
                        If 書き込み = False Then
                            If String.IsNullOrWhiteSpace(追加str) = False Then
                                追加str = 追加str & "[改行]"
                            End If
                            追加str = 追加str & 項目
                        End If
                    Next
                    ' strPDF条件 is replaced only when at least one keyword line was found;
                    ' otherwise the original text is kept.
                    If 追加あり Then
                        strPDF条件 = 追加str
                    End If

                End If


                ' Whether or not the text was reordered, this title always re-derives its value
                ' from the first line of strPDF条件.
                str選択値_org = Strings.Split(strPDF条件, "[改行]")(0)
                Dim strCheckValue2 As String = ""
                str選択値 = vm.get発注書_条件リスト(str発注者_条件, str選択値_org, SentakuJyokenTitle, "", gdic設定, strCheckValue2)
                strJYOKEN_SENTAKU = vm.GetHacyuJyokenValue_MojiSeiri(str選択値)

            End If

            ' Each entry joins two words with "_", and the entries are separated by "[,]". The
            ' words of one pair must appear together on both the title side and the order side.
            Dim セットで選択 As String
            セットで選択 = "配水_分水[,]本管_支管"

            Dim str発注値 As String
            ' The check uses only the first line of strPDF条件, taken after all the adjustments
            ' above.
            str発注値 = Strings.Split(strPDF条件, "[改行]")(0)

            For Each Item In Strings.Split(セットで選択, "[,]")
                Dim _選択項目1 As Boolean = False
                Dim _選択項目2 As Boolean = False
                Dim _発注項目1 As Boolean = False
                Dim _発注項目2 As Boolean = False

                ' Entries that do not split into exactly two words are ignored.
                If String.IsNullOrWhiteSpace(Item) = False AndAlso Strings.Split(Item, "_").Count = 2 Then
                    Dim str項目1 As String = Strings.Split(Item, "_")(0)
                    Dim str項目2 As String = Strings.Split(Item, "_")(1)

                    If SentakuJyokenTitle.Contains(str項目1) Then
                        _選択項目1 = True
                    End If

                    If str発注値.Contains(str項目1) Then
                        _発注項目1 = True
                    End If

                    If SentakuJyokenTitle.Contains(str項目2) Then
                        _選択項目2 = True
                    End If

                    If str発注値.Contains(str項目2) Then
                        _発注項目2 = True
                    End If

                    ' A cross match, where the title has one word and the order line has the
                    ' other, passes only when all four flags are set. For example, a title with
                    ' "配水" and an order line with only "分水" returns "" at once and leaves strPDF条件
                    ' unchanged.
                    If (_選択項目1 AndAlso _発注項目2) OrElse (_選択項目2 AndAlso _発注項目1) Then
                        If _選択項目1 AndAlso _発注項目2 AndAlso _選択項目2 AndAlso _発注項目1 Then
                            'OK
                        Else
                            Return ""
                        End If
                    End If

                End If

            Next

            '実数入力処理

            If lstCombo.Count > 1 Then
                ' The multi-item real-number path needs a numeric entry, and either the first
                ' item's name or the title must mark the row as 実数入力.
                If lstCombo(0).Name.StartsWith("実数入力") OrElse SentakuJyokenTitle.Contains("実数入力") Then
                    If IsNumeric(str実数_Atai) Then
                        Dim keisan As New H2_SP_Keisan
                        Dim bln As Boolean = False
                        For ii As Integer = 0 To lstCombo.Count - 1
                            For Each r項目パラメータ_については As String In Split("上限,下限", ",")
                                ' Each item is tested against its 上限 and then its 下限 parameter,
                                ' and bln is reset before each test.
                                Dim r項目パラメータ As String = keisan.get_選択項目パラメータ(r項目パラメータ_については, lstCombo(ii).Name)
                                bln = False
                                If String.IsNullOrWhiteSpace(r項目パラメータ) = False Then
                                    ' The comparison signs are stripped to get the bound, while
                                    ' the original parameter text still decides the comparison.
                                    Dim str値 As String = skData.skReplace(skData.skReplace(r項目パラメータ, "<", ""), "=", "")
                                    str値 = skData.skReplace(str値, ">", "").Trim
                                    If IsNumeric(str値) Then
                                        ' "=" is tested before "<" and ">", so "<=100" accepts 100
                                        ' through equality and 99 through the "<" branch; 101
                                        ' fails.
                                        If r項目パラメータ.Contains("=") AndAlso CDec(str実数_Atai) = CDec(str値) Then
                                            bln = True
                                        ElseIf r項目パラメータ.Contains("<") AndAlso CDec(str実数_Atai) < CDec(str値) Then
                                            bln = True
                                        ElseIf r項目パラメータ.Contains(">") AndAlso CDec(str実数_Atai) > CDec(str値) Then
                                            bln = True
                                        End If
                                    End If

                                    ' A present bound that fails, or that is not numeric, ends the
                                    ' test for this item with bln False. A missing bound counts as
                                    ' passed.
                                    If bln = False Then
                                        Exit For
                                    End If
                                Else
                                    '判定項目なし
                                    bln = True
                                End If
                            Next

                            ' The first item whose bounds all pass wins, so the item order decides
                            ' which range is chosen when ranges overlap.
                            If bln = True Then
                                ' The part of the name before the first "[,]" and then before the
                                ' first "[_]" is kept, with the value inserted. For example,
                                ' "実数入力[_]x[,]y" with 25 becomes "実数入力:25".
                                lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = skData.skReplace(Strings.Split(Strings.Split(lstCombo(ii).Name, "[,]")(0), "[_]")(0),
                                                                "実数入力", "実数入力:" & str実数_Atai)

                                ' Records which combo index matched, then removes the consumed
                                ' condition before returning the stored text.
                                lstJyokenMeisai.Item(intGyo_Jyoken).選択番号 = ii
                                strPDF条件 = GetHacyuJyokenValue_処理済条件削除(strPDF条件, str発注者_条件, SentakuJyokenTitle, lstJyokenMeisai)
                                Return lstJyokenMeisai.Item(intGyo_Jyoken).選択条件
                            Else
                                ' Converting Disp to full width first makes a half-width ":" count
                                ' as the "：" separator too.
                                If lstCombo(ii).Disp.Contains("実数入力") = True AndAlso Strings.Split(Strings.StrConv(lstCombo(ii).Disp, VbStrConv.Wide), "：").Count = 2 Then
                                    'dispは推奨適用を表すため、実数値には意味なし

                                    '20210318
                                    '伏越で、口径範囲選択されていた場合の配管工+管布人_○tにおいて、実数入力された数字を元に口径範囲コンボをクリアする仕掛けを試みる
                                    Dim str実数範囲 As String = Strings.Split(Strings.StrConv(lstCombo(ii).Disp, VbStrConv.Wide), "：")(1) '口径指定の場合は×　functionの場合は〇になるため、〇だけの場合になるはず
                                    ' If the selection text contains the part after the colon,
                                    ' that item is the one meant.
                                    If String.IsNullOrWhiteSpace(str実数範囲) = False AndAlso Strings.StrConv(str選択値, VbStrConv.Wide).Contains(str実数範囲) Then
                                        Dim de As ListClass = lstCombo(ii)
                                        ' lstCombo is the caller's list object, so clearing it
                                        ' here also narrows the list the caller sees to this one
                                        ' item.
                                        lstCombo.Clear()
                                        lstCombo.Add(de)
                                        ' Leaves the item loop. With a single 実数入力 item left, the
                                        ' branch below then handles the row.
                                        Exit For
                                    End If
                                End If
                            End If

                        Next
                    End If

                End If

            End If

            ' A lone real-number item takes the entered value directly, without any bound check.
            If lstCombo.Count = 1 AndAlso lstCombo(0).Name.StartsWith("実数入力") Then
                '実数
                If IsNumeric(str実数_Atai) Then
                    If lstCombo(0).Name.Length > 3 Then
                        Dim str選択値_分割() As String
                        str選択値_分割 = Strings.Split(lstCombo(0).Name, "[,]")
                        ' Builds the stored text the same way as the multi-item path, from the
                        ' first "[,]" and "[_]" part with ":value" inserted.
                        lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = skData.skReplace(Strings.Split(str選択値_分割(0), "[_]")(0),
                                                            "実数入力", "実数入力:" & str実数_Atai)
                    Else
                        lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = lstCombo(0).Name & ":" & str実数_Atai
                    End If

                    ' The row's condition is removed from strPDF条件, and "完了" marks that no
                    ' conditions are left.
                    strPDF条件 = GetHacyuJyokenValue_処理済条件削除(strPDF条件, str発注者_条件, SentakuJyokenTitle, lstJyokenMeisai)
                    If Strings.Trim(strPDF条件) = "" Then
                        strPDF条件 = "完了"
                    End If
                    Return lstJyokenMeisai.Item(intGyo_Jyoken).選択条件
                Else
                    ' A non-numeric entry returns "" and leaves strPDF条件 as it is.
                    Return ""
                End If
            Else

                ' A surcharge word in the value that the row title does not name counts as a
                ' mismatch. The same rule is repeated below for the night, winter and mountain
                ' surcharges.
                If strJYOKEN_SENTAKU.Contains("小型車割増") AndAlso SentakuJyokenTitle.Contains("小型車割増") = False Then
                    strPDF条件 = "異常"
                    Return ""
                End If

                If strJYOKEN_SENTAKU.Contains("夜間割増") AndAlso SentakuJyokenTitle.Contains("夜間割増") = False Then
                    strPDF条件 = "異常"
                    Return ""
                End If

                If strJYOKEN_SENTAKU.Contains("冬季割増") AndAlso SentakuJyokenTitle.Contains("冬季割増") = False Then
                    strPDF条件 = "異常"
                    Return ""
                End If

                If strJYOKEN_SENTAKU.Contains("山岳割増") AndAlso SentakuJyokenTitle.Contains("山岳割増") = False Then
                    strPDF条件 = "異常"
                    Return ""
                End If

                Dim strRtn As String

                ' All remaining cases, including an empty combo list, are matched through the 判定
                ' overload that does not return the matched item.
                strRtn = GetHacyuJyokenValue_sub_判定("", str発注者_条件, lstCombo, SentakuJyokenTitle,
            strJYOKEN_SENTAKU, str選択値, str選択値_org)

                ' A match consumes the condition, and "完了" is set when nothing remains.
                If Trim(strRtn) <> "" Then
                    strPDF条件 = GetHacyuJyokenValue_処理済条件削除(strPDF条件, str発注者_条件, SentakuJyokenTitle, lstJyokenMeisai)
                    If Strings.Trim(strPDF条件) = "" Then
                        strPDF条件 = "完了"
                    End If
                Else
                    ' "異常" in strPDF条件 is how a failed match is reported back alongside the empty
                    ' return.
                    strPDF条件 = "異常"
                End If

                ' Writes a millisecond timestamp, the resulting strPDF条件 state and the returned
                ' value to the trace output.
                Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & strPDF条件 & " " & strRtn)

                Return strRtn

            End If

        Catch ex As Exception
            ' Any exception, such as a row index outside lstJyokenMeisai, is written to both the
            ' event log and the file log, and "" is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

#End Region

#Region "実数入力の値判定"
    ''' <summary>
    ''' Stand-alone real-number check. It takes the issuer from dic設定("条件_発注者") and the title from
    ''' the row itself, and returns the stored condition text or "".
    ''' </summary>
    Public Function 実数入力判定(lstCombo As List(Of ListClass), lstJyokenMeisai As List(Of Jyoken_Meisai), str実数_Atai As String,
                                  intGyo_Jyoken As Integer, ByRef strPDF条件 As String, dic設定 As Dictionary(Of String, Object)) As String

        ' A non-numeric entry in the multi-item branch makes CDec throw, so that case ends in the
        ' Catch with "".
        Try

            '20201001
            If lstCombo.Count = 1 AndAlso lstCombo(0).Name.StartsWith("実数入力") Then
                '実数
                If IsNumeric(str実数_Atai) Then
                    If lstCombo(0).Name.Length > 3 Then
                        Dim str選択値_分割() As String
                        str選択値_分割 = Strings.Split(lstCombo(0).Name, "[,]")
                        lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = skData.skReplace(Strings.Split(str選択値_分割(0), "[_]")(0),
                                                            "実数入力", "実数入力:" & str実数_Atai)
                    Else
                        lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = lstCombo(0).Name & ":" & str実数_Atai
                    End If

                    ' The condition is consumed using the row's own タイトル as the title.
                    strPDF条件 = GetHacyuJyokenValue_処理済条件削除(strPDF条件, CStr(dic設定("条件_発注者")), lstJyokenMeisai.Item(intGyo_Jyoken).タイトル, lstJyokenMeisai)
                    If Strings.Trim(strPDF条件) = "" Then
                        strPDF条件 = "完了"
                    End If
                    Return lstJyokenMeisai.Item(intGyo_Jyoken).選択条件
                Else
                    Return ""
                End If
            ElseIf lstCombo.Count > 1 AndAlso lstCombo(0).Name.StartsWith("実数入力") Then
                ' Unlike the single-item branch, this branch returns without removing anything
                ' from strPDF条件.
                Dim keisan As New H2_SP_Keisan
                Dim bln As Boolean = False
                ' These hold the range shown in the message. The 下限 starts at the largest Decimal
                ' and the 上限 at 0, so any 下限 or a 上限 above 0 replaces the empty text.
                Dim MinScalePara As Decimal = Decimal.MaxValue
                Dim MinScaleValue As String = ""
                Dim MaxScalePara As Decimal = 0
                Dim MaxScaleValue As String = ""
                For ii As Integer = 0 To lstCombo.Count - 1
                    For Each r項目パラメータ_については As String In Split("上限,下限", ",")
                        ' Bounds are tested in the same way as in GetHacyuJyokenValue_sub: "="
                        ' first, then "<" and ">", with a missing bound counting as passed.
                        Dim r項目パラメータ As String = keisan.get_選択項目パラメータ(r項目パラメータ_については, lstCombo(ii).Name)
                        bln = False
                        Dim str値 As String = ""
                        If String.IsNullOrWhiteSpace(r項目パラメータ) = False Then
                            str値 = skData.skReplace(skData.skReplace(r項目パラメータ, "<", ""), "=", "")
                            str値 = skData.skReplace(str値, ">", "").Trim
                            If IsNumeric(str値) Then
                                If r項目パラメータ.Contains("=") AndAlso CDec(str実数_Atai) = CDec(str値) Then
                                    bln = True
                                ElseIf r項目パラメータ.Contains("<") AndAlso CDec(str実数_Atai) < CDec(str値) Then
                                    bln = True
                                ElseIf r項目パラメータ.Contains(">") AndAlso CDec(str実数_Atai) > CDec(str値) Then
                                    bln = True
                                End If
                            End If

                            If bln = False Then
                                Exit For
                            End If
                        Else
                            '判定項目なし
                            bln = True
                        End If
                    Next

                    If bln = True Then
                        Dim str実数入力部 As String = lstCombo(ii).Name

                        ' When the name has a "(実数入力" segment, the text from that marker up to the
                        ' first ")" after it is extracted and appended after the inserted value.
                        If Strings.Split(str実数入力部, "(実数入力").Count > 1 Then
                            str実数入力部 = "(実数入力" & Strings.Split(str実数入力部, "(実数入力")(1)
                            If Strings.Split(str実数入力部, ")").Count > 1 Then
                                str実数入力部 = Strings.Split(str実数入力部, ")")(0) & ")"
                            End If
                        Else
                            str実数入力部 = ""
                        End If

                        ' The base text is the part before the first "[,]" and then the first
                        ' "[_]", with "実数入力" replaced by "実数入力:" and the value.
                        lstJyokenMeisai.Item(intGyo_Jyoken).選択条件 = skData.skReplace(Strings.Split(Strings.Split(lstCombo(ii).Name, "[,]")(0), "[_]")(0),
                                                           "実数入力", "実数入力:" & str実数_Atai) & str実数入力部

                        lstJyokenMeisai.Item(intGyo_Jyoken).選択番号 = ii
                        Return lstJyokenMeisai.Item(intGyo_Jyoken).選択条件
                    End If
                Next
                '上限、下限の範囲外の実数値が入った161012
                For ii As Integer = 0 To lstCombo.Count - 1
                    ' No item accepted the value, so this second pass collects the widest range
                    ' over all items for the message.
                    For Each r項目パラメータ_については As String In Split("上限,下限", ",")
                        Dim r項目パラメータ As String = keisan.get_選択項目パラメータ(r項目パラメータ_については, lstCombo(ii).Name)
                        bln = False
                        Dim str値 As String = ""
                        If String.IsNullOrWhiteSpace(r項目パラメータ) = False Then
                            str値 = skData.skReplace(skData.skReplace(r項目パラメータ, "<", ""), "=", "")
                            str値 = skData.skReplace(str値, ">", "").Trim
                            If r項目パラメータ_については = "上限" Then
                                ' The largest 上限 is kept together with its original text,
                                ' including the comparison signs.
                                If CDec(str値) > MaxScalePara Then
                                    MaxScalePara = CDec(str値)
                                    MaxScaleValue = r項目パラメータ
                                End If
                            ElseIf r項目パラメータ_については = "下限" Then
                                ' The smallest 下限 is kept with its text. For example, bounds
                                ' ">=10" and ">5" leave ">5".
                                If CDec(str値) < MinScalePara Then
                                    MinScalePara = CDec(str値)
                                    MinScaleValue = r項目パラメータ
                                End If
                            End If
                        Else
                            ' An item with no bound sets fixed values shown as "=なし". Because of
                            ' those values, a later numeric bound can still replace them.
                            If r項目パラメータ_については = "上限" Then
                                MaxScalePara = 1000000
                                MaxScaleValue = "=なし"
                            ElseIf r項目パラメータ_については = "下限" Then
                                MinScalePara = 1
                                MinScaleValue = "=なし"
                            End If
                        End If
                    Next
                Next
                ' Shows the entered value next to the collected 上限 and 下限 texts, and blocks until
                ' the user confirms.
                System.Windows.MessageBox.Show("正しく積算できません。" & vbCrLf & "実数入力値が範囲外です。" _
                                 & "⇒" & str実数_Atai & "　(" & "上限" & MaxScaleValue & ":" & "下限" & MinScaleValue & ")" _
                                 , "実数入力値チェック", MessageBoxButton.OK, MessageBoxImage.Exclamation)

                Return ""
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

        ' Reached when lstCombo is empty or its first item does not start with "実数入力".
        Return ""

    End Function
#End Region

#Region "選択項目が条件にあっているかをチェックする"
    ''' <summary>
    ''' 選択項目が条件にあっているかをチェックする
    ''' </summary>
    ''' <param name="str区分"></param> 単価マスターから単積にないものを排除するフラグ
    ''' <param name="str発注者_条件"></param>
    ''' <param name="lstCombo"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="str発注者条件値"></param>
    ''' <param name="str選択値"></param>
    ''' <returns></returns>
    Public Function GetHacyuJyokenValue_sub_判定(str区分 As String, str発注者_条件 As String, ByVal lstCombo As List(Of ListClass), SentakuJyokenTitle As String,
                                            str発注者条件値 As String, str選択値 As String, str選択値_org As String, ByRef recListClass As ListClass) As String

        ' This overload passes recListClass by reference, so whatever the _sub function sets there
        ' reaches the caller.
        Return GetHacyuJyokenValue_sub_判定_sub(str区分, str発注者_条件, lstCombo, SentakuJyokenTitle, str発注者条件値, str選択値, str選択値_org, recListClass)

    End Function

    ''' <summary>
    ''' 選択項目が条件にあっているかをチェックする
    ''' </summary>
    ''' <param name="str区分"></param> 単価マスターから単積にないものを排除するフラグ
    ''' <param name="str発注者_条件"></param>
    ''' <param name="lstCombo"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="str発注者条件値"></param>
    ''' <param name="str選択値"></param>
    ''' <returns></returns>
    Public Function GetHacyuJyokenValue_sub_判定(str区分 As String, str発注者_条件 As String, ByRef lstCombo As List(Of ListClass), SentakuJyokenTitle As String,
                                            str発注者条件値 As String, str選択値 As String,
                                            str選択値_org As String) As String

        ' Callers that do not need the matched item get a throwaway ListClass in its place.
        Dim rec As New ListClass
        Return GetHacyuJyokenValue_sub_判定_sub(str区分, str発注者_条件, lstCombo, SentakuJyokenTitle, str発注者条件値, str選択値, str選択値_org, rec)

    End Function
#End Region

End Class
