' Builds the unit-price candidate list for one condition row of a price table, then writes the
' chosen price back into that row. JyokenItiran_Disp first works out which list applies from the
' 一覧 and 一覧_選択 settings. It collects matching candidates from gdicT055, adding PDF-detail and
' base-code extras, and may return early on takeover data in gdict424/gdict427 or on the 瀝青材料
' rule. It then reorders and marks the candidates, appends fixed pseudo entries and filters them
' against the combo list. Finally it auto-picks an entry, reuses a learned choice or opens
' H2_SP_KisoItiran. Results go back through the ByRef arguments, the shared H2_SP_Yobidashi
' globals and a status string such as "0", "", "一覧確認" or "引継ぎによる置換情報あり".
Option Strict Off
Imports System.Text

Imports H2.Tankahyo.H2_SP_Yobidashi

Imports H2.Tankahyo.H2ConsMessage
Imports H2.Tankahyo.Functions_Jyoken
Imports SkClasses.Common.SkDirectory
Imports SkClasses.WPF

Partial Public Class H2_ViewModelClass

    ''' <param name="strItiranMode">一覧確認　－＞　選択なし　－＞　単価をセットしない</param>
    Public Function JyokenItiran_Disp(strItiranMode As String, strRecKey As String, ByRef strDicNo As String, ByRef strCodeValue As String, IsEnableItiranSentakuGakysyu As Boolean, strJyoken() As String, intMaxRow_Jyoken As Integer, lstJyoken As List(Of H2Classes.Model.JyokenClass), ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dicSelectedJoken As Dictionary(Of String, String), lstKisoTanka As List(Of KisoTanka), dic設定 As Dictionary(Of String, Object), ByRef lstKisotankaItiran As List(Of KisoTanka), recTankahyoMeisai As Tankahyou_Meisai, intJyoken_Gyo As Integer, lstTankahyoMeisai As List(Of Tankahyou_Meisai)) As String
        '選択可能な条件の選択リストを表示()
        Dim strbSQL As New StringBuilder
        strbSQL.Clear()

        ' Any exception below, including index errors from Split on keys or titles without the
        ' expected separators, lands in the Catch, which logs it, shows a message and returns "0".
        Try

            ' lstKisotankaItiran is ByRef and is emptied first, so the caller only receives
            ' candidates built by this call; later steps may also replace it with a new list
            ' object (the pdf-condition narrowing and the OrderBy).
            lstKisotankaItiran.Clear()

            Dim sds As New SkClasses.Common.SkStringMath.SkStringData
            Dim skSP As New H2_SP_JyokenJIdo

            ' PrmGet looks up strRecKey in the comma-separated 一覧 setting; an empty result means
            ' this record has no list defined there.
            Dim strPrm_Itiran_S As String = sds.PrmGet(dic設定("一覧"), strRecKey, ",")

            Dim strItiran As String = dic設定("一覧_選択")
            Dim strPrm_Itiran_Gakusyu As String = sds.PrmGet(dic設定("一覧_選択"), strRecKey, ",")
            ' Each key=value entry of 一覧_選択 is compared with the current condition row's title.
            ' The name before "[:]" has any "の一覧" removed and then appended once, so both "X" and
            ' "Xの一覧" compare as "Xの一覧" against the title part after the first "_". A match
            ' overrides the per-record value, and because there is no Exit For the last matching
            ' entry wins.
            For Each rw In Split(strItiran, ",")
                If Not String.IsNullOrWhiteSpace(rw) Then
                    If Split(rw, "=").Count = 2 Then
                        ' Split(title, "_")(1) needs at least one "_" in the row title; without
                        ' one the index fails and the Catch returns "0".
                        If Split(lstJyokenMeisai(intJyoken_Gyo).タイトル, "_")(1) = (sds.skReplace(Split(Split(rw, "=")(1), "[:]")(0), "の一覧", "") & "の一覧") Then
                            strPrm_Itiran_Gakusyu = Split(rw, "=")(1)
                        End If
                    End If
                End If
            Next


            Dim strYOBIDASI_key As String = "" '呼出　key
            Dim strYOBIDASI_val As String = "" '呼出　val

            ' The 一覧_選択 value wins whenever it is non-blank, and 一覧 is used only when 一覧_選択 is
            ' blank. If both are blank, key and value stay empty, so later code comparisons are
            ' made against an empty string.
            If Not String.IsNullOrWhiteSpace(strPrm_Itiran_S) AndAlso Not String.IsNullOrWhiteSpace(strPrm_Itiran_Gakusyu) Then
                strYOBIDASI_val = strPrm_Itiran_Gakusyu
                strYOBIDASI_key = "一覧_選択"
            ElseIf Not String.IsNullOrWhiteSpace(strPrm_Itiran_S) AndAlso String.IsNullOrWhiteSpace(strPrm_Itiran_Gakusyu) Then
                strYOBIDASI_val = strPrm_Itiran_S
                strYOBIDASI_key = "一覧"
            ElseIf String.IsNullOrWhiteSpace(strPrm_Itiran_S) AndAlso Not String.IsNullOrWhiteSpace(strPrm_Itiran_Gakusyu) Then
                strYOBIDASI_val = strPrm_Itiran_Gakusyu
                strYOBIDASI_key = "一覧_選択"
            End If


            Dim 条件種別 As String = "" '[:]で区切った　１番目
            ' A value of the form "種別[:]コード" splits into list type and code, e.g. "Aの一覧[:]B" gives
            ' 条件種別 "Aの一覧" and value "B". Without "[:]", 条件種別 stays empty and may be filled later
            ' from the gdicT055 "1000" row; parts after a second "[:]" are ignored.
            If Split(strYOBIDASI_val, "[:]").Count > 1 Then
                条件種別 = Split(strYOBIDASI_val, "[:]")(0)
                strYOBIDASI_val = Split(strYOBIDASI_val, "[:]")(1)
            End If

            Dim intRowCount_Tanka As Integer
            intRowCount_Tanka = 0

            ' strCode starts empty and is only handed to the add-list helpers; the early exit near
            ' the end tests whether it is still empty after them.
            Dim strCode As String = ""
            'コード置き換え
            strYOBIDASI_val = CodeOkikae(H2_SP_Yobidashi.gdicT041, strYOBIDASI_val)


            Dim dicItiran As New SkClasses.Common.Dictionary
            ' 星消去 fills dicM901_設定 from dic設定; the result is passed to every
            ' JyokenItiran_Disp_AddList call.
            Dim dicM901_設定 As New Dictionary(Of String, String)
            星消去(dic設定, dicM901_設定)


            ' selectedKisoTanka and str標準コード carry a PDF-detail match down to the main loop. A
            ' match counts there only when selectedKisoTanka has a dicNo and str標準コード is still
            ' non-empty, because each scanned entry that fails resets str標準コード to "" before the
            ' next.
            Dim selectedKisoTanka As New KisoTanka
            Dim 基準_D As String = ""
            Dim strコード As String = ""
            Dim str標準コード As String = ""
            Dim dicRecっ As New Dictionary(Of String, Object)
            ' The PDF-detail scans run only when dic設定 holds DicPdf明細一覧 as a Dictionary(Of String,
            ' Object); otherwise dicRecっ stays empty and both scans of it below do nothing.
            If dic設定.ContainsKey("DicPdf明細一覧") = True AndAlso TypeOf (dic設定("DicPdf明細一覧")) Is Dictionary(Of String, Object) Then
                dicRecっ = dic設定("DicPdf明細一覧")
                ' 基準_D comes from the M900 of the table row whose SPkubun equals strRecKey. With
                ' several such rows the last one wins; with none it stays empty.
                For Each rw In lstTankahyoMeisai
                    If strRecKey = sds.PrmGet(rw.M900, "SPkubun") Then
                        基準_D = sds.PrmGet(rw.M900, "SPKijyun_DCode")
                    End If
                Next
                ' Outside H2 mode the scan runs here once; in H2 mode the same scan runs later
                ' inside the main loop, with an extra fallback lookup.
                If H2_SP_Yobidashi.gblnH2Mode = False Then

                    For Each rec_rows In dicRecっ
                        If TypeOf rec_rows.Value Is Dictionary(Of String, Object) Then
                            ' Entries with two or fewer fields are skipped, and a candidate is
                            ' accepted only for the fixed orderer value. The entry's 標準コード (with
                            ' TPT rewritten to TPC) must exist in lstKisoTanka with A001 equal to
                            ' 基準_D; then the first KisoTanka whose コード equals the entry's コード is
                            ' taken.
                            If rec_rows.Value.Count > 2 Then
                                strコード = dicItiran.ValueGet(rec_rows.Value, "コード", "")
                                str標準コード = dicItiran.ValueGet(rec_rows.Value, "標準コード", "")
                                If dicItiran.ValueGet(dic設定, "条件_発注者", "") = "広島県" Then
                                    str標準コード = sds.skReplace(str標準コード, "TPT", "TPC")
                                    Dim recKISO As New KisoTanka
                                    For Each rec In lstKisoTanka
                                        If str標準コード = rec.コード AndAlso 基準_D = rec.A001 Then
                                            For Each recTanka In lstKisoTanka
                                                If strコード = recTanka.コード Then
                                                    selectedKisoTanka = recTanka
                                                    Exit For
                                                End If
                                            Next
                                            ' This check and the two below unwind the nested loops
                                            ' as soon as selectedKisoTanka has an A001. The first
                                            ' matching entry therefore wins, and str標準コード keeps
                                            ' its value.
                                            If IsNothing(selectedKisoTanka.A001) = False Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                If IsNothing(selectedKisoTanka.A001) = False Then
                                    Exit For
                                End If
                                ' Reset so that an entry which did not match never leaves behind a
                                ' standard code that would make the main loop treat the selection
                                ' as valid.
                                str標準コード = ""
                            End If
                        End If
                        If IsNothing(selectedKisoTanka.A001) = False Then
                            Exit For
                        End If
                    Next
                End If
            End If
            ' In H2 mode, every gdicT055 row whose replaced code equals the list value has its
            ' reference-code data rebuilt before the main pass. The loop walks a copy made by
            ' dicCopy rather than gdicT055 itself.
            If H2_SP_Yobidashi.gblnH2Mode = True Then
                Dim dicT55コピー As New Dictionary(Of String, String)
                dicItiran.dicCopy(dicT55コピー, gdicT055)

                For Each kvp_dic As KeyValuePair(Of String, String) In dicT55コピー
                    Dim strVal As String = kvp_dic.Value
                    ' Keys are "_"-separated, with the code in the second part and a row marker in
                    ' the third; the marker "1000" selects the branch that handles the list as a
                    ' whole.
                    Dim strK_A011 As String = Split(kvp_dic.Key, "_")(1)
                    If CodeOkikae(H2_SP_Yobidashi.gdicT041, strK_A011) = strYOBIDASI_val Then

                        '元の単価表
                        Dim strCode2 As String = sds.PrmGet(strVal, "A001", vbTab)
                        ' The 検索一覧 flag is set in dic設定 only around this one KisoKensaku call, and
                        ' only when the source is the 一覧 setting. It is cleared right after, so
                        ' later searches run without it.
                        If strYOBIDASI_key = "一覧" Then
                            dicItiran.ValueSet(dic設定, "検索一覧", "True")
                        End If
                        Dim lstKensaku = KisoKensaku(strCode2, lstKisoTanka, "", dic設定)
                        dicItiran.ValueSet(dic設定, "検索一覧", "")
                        If IsNothing(lstKensaku) = False Then
                            ' Only an unambiguous hit is used. The gdicT010 row for its dicNo
                            ' feeds 参照コードデータ取込, and the result goes into the shared gdic参照コード
                            ' under the original A001, replacing any earlier entry for that code.
                            If lstKensaku.Count = 1 Then
                                strVal = gdicT010(lstKensaku.First.dicNo)
                                Dim str参照コードデータ As String = ""
                                skSP.参照コードデータ取込_dicT010_dicT055(gdicT040, lstKensaku.First.dicNo, strVal, str参照コードデータ, intRowCount_Tanka, dic設定)
                                If H2_SP_Yobidashi.gdic参照コード.ContainsKey(strCode2) Then
                                    H2_SP_Yobidashi.gdic参照コード(strCode2) = str参照コードデータ
                                Else
                                    H2_SP_Yobidashi.gdic参照コード.Add(strCode2, str参照コードデータ)
                                End If

                            End If
                        End If
                    End If
                Next

            End If

            Dim 各種選択済フラグ As Boolean = False
            ' 各種選択済フラグ is evaluated only in EH公土研 mode with gintMode_EH東京土木 = 0 and the combo-list
            ' extension setting at 全て使用する. It becomes True when a row already holds a 各種 selection
            ' and its 選択条件_データ has more than five "[,]" fields, the second equal to the list code
            ' minus its first three bytes. A 一覧確認 call never sets it.
            If H2_SP_Yobidashi.gblnEH公土研 AndAlso H2_SP_Yobidashi.gintMode_EH東京土木 = 0 AndAlso H2_SP_Yobidashi.gdic設定("材料の条件コンボリスト追加機能使用フラグ") = "全て使用する" Then
                For Each jyoken_record In lstJyokenMeisai
                    If String.IsNullOrWhiteSpace(jyoken_record.選択条件) = False Then
                        ' インデックスが表示別コード
                        Dim arrayStr As String() = Split(jyoken_record.選択条件_データ, "[,]")
                        '件数確認

                        If arrayStr.Length > 5 Then
                            If arrayStr(1) = コード_先頭3バイト削除(strYOBIDASI_val) AndAlso jyoken_record.選択条件.Contains("各種") AndAlso strItiranMode <> "一覧確認" Then
                                各種選択済フラグ = True
                                Exit For
                            End If
                        End If

                    End If
                Next
            End If

            Dim strコード指定 As String = "" '一覧[1J-002]

            ' Main pass over gdicT055; only rows whose replaced code equals the list value are
            ' considered. The "1000" row decides early exits for the whole call, and every other
            ' matching row adds candidates. A PDF-detail match instead adds one candidate and ends
            ' the loop.
            For Each kvpT055 In gdicT055

                Dim vals = kvpT055.Value
                Dim strK_A011 As String = Split(kvpT055.Key, "_")(1)
                Dim strOkikae As String = CodeOkikae(gdicT041, strK_A011)

                ' With 各種選択済フラグ set the loop leaves on its first row, so no candidates are
                ' collected from gdicT055.
                If 各種選択済フラグ Then Exit For

                If strOkikae = strYOBIDASI_val Then

                    If Split(kvpT055.Key, "_")(2) = "1000" Then

                        ' strコード指定 keeps the "1000" row's code for the ★定 marking after the loop;
                        ' 条件種別 falls back to that row's value only when no "[:]" type was given.
                        strコード指定 = Trim(Split(kvpT055.Key, "_")(1))
                        If String.IsNullOrWhiteSpace(条件種別) Then 条件種別 = Trim(vals)

                        ' 条件指定による明細自動置換機能使用フラグ
                        If dic設定("条件指定による明細自動置換機能使用フラグ") = 1 AndAlso 条件種別 = "ｱｽﾌｧﾙﾄ乳剤の一覧" Then
                            ' With the automatic replacement setting at 1 and the ｱｽﾌｧﾙﾄ乳剤の一覧
                            ' type, the condition row is hidden by clearing its title and
                            ' collapsing its combo, and "0" is returned without showing a list.
                            lstJyokenMeisai(intJyoken_Gyo).タイトル = ""
                            lstJyokenMeisai(intJyoken_Gyo).CbxDisp = "Collapsed"
                            Return "0"
                        End If

                        'pdf明細自動置換
                        '引継ぎによる置換情報を優先する
                        If gintautotan = -1 Then

                            ' Takeover data (gintautotan = -1) overrides any list. A gdict424 row
                            ' whose A011 equals this row's code fills strCodeValue from the first
                            ' KisoKensaku hit and returns "引継ぎによる置換情報あり"; no hit shows a message
                            ' and returns "".
                            For Each rec In gdict424
                                Dim strC011_pdf As String = sds.PrmGet(rec.Value, "A011", vbTab)
                                ' A011 values without a space at index 2 are widened to the key
                                ' format by prefixing their first character and "0 ", e.g. "K12"
                                ' becomes "K0 K12". Values shorter than three characters make
                                ' Substring fail into the Catch.
                                If strC011_pdf.Substring(2, 1) <> " " Then
                                    strC011_pdf = strC011_pdf.Substring(0, 1) & "0 " & strC011_pdf
                                End If

                                If strC011_pdf = Split(kvpT055.Key, "_")(1) Then
                                    Dim strコード検索 As String = ""
                                    Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(strC011_pdf, lstKisoTanka, strコード検索, dic設定)
                                    If lstCode.Count = 0 Then
                                        System.Windows.MessageBox.Show("コード" & strC011_pdf & "が見つかりません。(JyokenItiran_Disp)件数⇒" & lstCode.Count)
                                        Return ""
                                    Else

                                        strCodeValue = JyokenItiran_Disp_Sub(lstCode.First.dicNo)
                                    End If

                                    Return "引継ぎによる置換情報あり"
                                End If
                            Next
                        End If
                        ' Other list types skip the rest of this branch and move on to the next
                        ' gdicT055 row; what follows applies only to ｱｽﾌｧﾙﾄ乳剤の一覧.
                        If 条件種別 <> "ｱｽﾌｧﾙﾄ乳剤の一覧" Then Continue For
                        '瀝青材料なしを無効にする
                        Dim blnBar As Integer = 0
                        ' blnBar becomes 1 when some 瀝青材 row already has a first "[,]" field
                        ' naming 瀝青材料なし or one of the pseudo entries (階層表示, 全登録単価表示, 各種, 全見積単価表示).
                        ' In that case the gdict427 check is skipped.
                        For Each rec In lstJyokenMeisai
                            Dim str先頭 As String = Split(rec.選択条件, "[,]")(0)
                            If rec.タイトル.Contains("瀝青材") Then
                                If str先頭.Contains("瀝青材料なし") OrElse
                                        str先頭.Contains("階層表示") OrElse
                                        str先頭.Contains("全登録単価表示") OrElse
                                        str先頭.Contains("各種") OrElse
                                        str先頭.Contains("全見積単価表示") Then
                                    blnBar = 1
                                    Exit For
                                End If
                            End If
                        Next

                        ' Otherwise gdict427 is checked for a 瀝青材料種類 record whose A012 contains
                        ' 瀝青材料なし or whose whole value contains 階層表示.
                        If blnBar = 0 Then
                            For Each rec In gdict427
                                Dim strC011 As String = sds.PrmGet(rec.Value, "A011", vbTab)
                                Dim strC012 As String = sds.PrmGet(rec.Value, "A012", vbTab)

                                If strC011.Contains("瀝青材料種類") Then
                                    If strC012.Contains("瀝青材料なし") Or
                                            rec.Value.Contains("階層表示") Then
                                        blnBar = 1
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Without either signal, this "1000" row is ignored and the loop continues
                        ' with the next gdicT055 row.
                        If blnBar <> 1 Then

                            Continue For

                        End If

                        ' The 瀝青材料種類 row's fifth "[,]" field becomes a search code by prefixing
                        ' its first two characters and a space, e.g. "AB123" searches "AB AB123",
                        ' and the first hit fills strCodeValue. "瀝青材料なし" is returned even when no
                        ' such row exists, leaving strCodeValue untouched.
                        For Each tttmp As Jyoken_Meisai In lstJyokenMeisai
                            If tttmp.タイトル.Contains("瀝青材料種類") Then
                                Dim 選択値 As String = Split(tttmp.選択条件, "[,]")(4)
                                Dim strコード検索 As String = ""
                                Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(選択値.Substring(0, 2) & " " & 選択値, lstKisoTanka, strコード検索, dic設定)
                                If lstCode.Count = 0 Then
                                    System.Windows.MessageBox.Show("コード" & 選択値.Substring(0, 2) & " " & 選択値 & "が見つかりません。(JyokenItiran_Disp)件数⇒" & lstCode.Count)
                                    Return False
                                Else
                                    strCodeValue = JyokenItiran_Disp_Sub(lstCode.First.dicNo)
                                    Exit For
                                End If
                            End If
                        Next

                        Return "瀝青材料なし"

                    Else
                        ' For a non-"1000" matching row in H2 mode, the row's A001 is searched. A
                        ' single hit replaces vals with the gdicT010 row, so the candidate added
                        ' below comes from that row, and its reference-code data is refreshed in
                        ' gdic参照コード as in the H2 pre-pass.
                        If gblnH2Mode = True Then
                            Dim strC011_pdf As String = sds.PrmGet(vals, "A001", vbTab)

                            Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(strC011_pdf, lstKisoTanka, "", dic設定)

                            If IsNothing(lstCode) = False Then
                                If lstCode.Count = 1 Then
                                    vals = gdicT010(lstCode.First.dicNo)
                                    Dim str参照コードデータ As String = ""
                                    skSP.参照コードデータ取込_dicT010_dicT055(gdicT040, lstCode.First.dicNo, vals, str参照コードデータ, intRowCount_Tanka, dic設定)
                                    If H2_SP_Yobidashi.gdic参照コード.ContainsKey(strC011_pdf) Then
                                        H2_SP_Yobidashi.gdic参照コード(strC011_pdf) = str参照コードデータ
                                    Else
                                        H2_SP_Yobidashi.gdic参照コード.Add(strC011_pdf, str参照コードデータ)
                                    End If

                                End If
                            End If
                        End If

                        ' Same takeover check as on the "1000" row, repeated for each other
                        ' matching row.
                        If gintautotan = -1 Then
                            For Each rec In gdict424
                                Dim strC011_pdf As String = sds.PrmGet(rec.Value, "A011", vbTab)
                                If strC011_pdf.Substring(2, 1) <> " " Then
                                    strC011_pdf = strC011_pdf.Substring(0, 1) & "0 " & strC011_pdf
                                End If

                                If strC011_pdf = Split(kvpT055.Key, "_")(1) Then
                                    Dim strコード検索 As String = ""
                                    Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(strC011_pdf, lstKisoTanka, strコード検索, dic設定)
                                    If lstCode.Count = 0 Then
                                        System.Windows.MessageBox.Show("コード" & strC011_pdf & "が見つかりません。(JyokenItiran_Disp)件数⇒" & lstCode.Count)
                                        Return ""
                                    Else

                                        strCodeValue = JyokenItiran_Disp_Sub(lstCode.First.dicNo)
                                    End If

                                    Return "引継ぎによる置換情報あり"
                                End If
                            Next
                        End If

                        'H2用標準単価表を作成する明細(基礎単価元用)
                        If gblnH2Mode = True Then

                            ' H2-mode version of the PDF-detail scan. When an entry's standard
                            ' code is found but its own コード is not, コード入力チェック parses the code, its
                            ' A010 is searched, and exactly one hit is accepted. selectedKisoTanka
                            ' keeps any earlier match across iterations of the main loop.
                            For Each rec_rows In dicRecっ
                                If TypeOf rec_rows.Value Is Dictionary(Of String, Object) Then
                                    If rec_rows.Value.Count > 2 Then
                                        strコード = dicItiran.ValueGet(rec_rows.Value, "コード", "")
                                        str標準コード = dicItiran.ValueGet(rec_rows.Value, "標準コード", "")
                                        If dicItiran.ValueGet(dic設定, "条件_発注者", "") = "広島県" Then
                                            str標準コード = sds.skReplace(str標準コード, "TPT", "TPC")
                                            Dim recKISO As New KisoTanka
                                            For Each rec In lstKisoTanka
                                                If str標準コード = rec.コード AndAlso 基準_D = rec.A001 Then
                                                    For Each recTanka In lstKisoTanka
                                                        If strコード = recTanka.コード Then
                                                            selectedKisoTanka = recTanka
                                                            Exit For
                                                        End If
                                                    Next

                                                    If IsNothing(selectedKisoTanka.A001) = False Then
                                                        Exit For
                                                    Else
                                                        Dim 検索条件 As H2Classes.Model.KensakuTaisyoMeisai_Model = コード入力チェック(strコード, dic設定, "")

                                                        If IsNothing(検索条件) = False Then
                                                            Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(検索条件.A010, lstKisoTanka, "", dic設定)
                                                            If IsNothing(lstCode) = False Then
                                                                If lstCode.Count = 1 Then
                                                                    selectedKisoTanka = lstCode(0)
                                                                    ' This Exit For leaves only the lstKisoTanka loop;
                                                                    ' the A001 checks below unwind the remaining levels.
                                                                    Exit For

                                                                End If
                                                            End If
                                                        End If

                                                    End If

                                                End If
                                            Next
                                        End If
                                        If IsNothing(selectedKisoTanka.A001) = False Then
                                            Exit For
                                        End If
                                        str標準コード = ""
                                    End If
                                End If
                                If IsNothing(selectedKisoTanka.A001) = False Then
                                    Exit For
                                End If
                            Next
                        End If


                        ' A PDF-detail match adds just that KisoTanka, keyed by its dicNo, and
                        ' ends the gdicT055 pass. Otherwise the current gdicT055 row is added
                        ' under its key. Then every KisoTanka whose M900 A005 equals the table
                        ' row's SPKijyun_DCode minus its first three bytes is also added, but only
                        ' when that code is longer than two characters.
                        If IsNothing(selectedKisoTanka.dicNo) = False AndAlso String.IsNullOrWhiteSpace(str標準コード) = False Then
                            JyokenItiran_Disp_AddList(gdicT010(selectedKisoTanka.dicNo), selectedKisoTanka.dicNo, intRowCount_Tanka, recTankahyoMeisai, dic設定, strCode, lstKisotankaItiran, strYOBIDASI_val, 条件種別, dicM901_設定)
                            Exit For
                        Else
                            'List追加
                            JyokenItiran_Disp_AddList(vals, kvpT055.Key, intRowCount_Tanka, recTankahyoMeisai, dic設定, strCode, lstKisotankaItiran, strYOBIDASI_val, 条件種別, dicM901_設定)

                            '基準(D18)に「－」かコードがD列にはいっている表示コードのみ、一覧に登録単価を追加する
                            Dim str基準 As String = sds.PrmGet(recTankahyoMeisai.M900, "SPKijyun_DCode")
                            For Each rec2 In lstKisoTanka
                                ' This base-code addition runs once for each matching gdicT055 row
                                ' that reaches this branch.
                                If str基準.Length > 2 Then
                                    If コード_先頭3バイト削除(str基準) = sds.PrmGet(rec2.M900, "A005") Then
                                        'List追加
                                        JyokenItiran_Disp_AddList(gdicT010(rec2.dicNo), rec2.dicNo, intRowCount_Tanka, recTankahyoMeisai, dic設定, strCode, lstKisotankaItiran, strYOBIDASI_val, 条件種別, dicM901_設定)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            Next


            '指定コードを仮名称設定
            If lstKisotankaItiran.Count = 1 _
                    AndAlso Split(strPrm_Itiran_Gakusyu, "[:]").Count = 2 Then
                ' A single candidate is marked ★定 when the 一覧_選択 value holds exactly one "[:]" and
                ' its code part, with the first three bytes and ":" removed, equals either the
                ' candidate's trimmed コード or the "1000" row code found in the loop. The prefix is
                ' added once and is stripped again from the first entry before the window opens.
                Dim str指定コード As String = sds.skReplace(コード_先頭3バイト削除(Split(strPrm_Itiran_Gakusyu, "[:]")(1)), ":", "".Trim)
                If lstKisotankaItiran(0).コード.Trim = str指定コード _
                        OrElse コード_先頭3バイト削除(strコード指定) = str指定コード Then
                    If lstKisotankaItiran(0).名称.Length > 0 Then
                        If lstKisotankaItiran(0).名称.StartsWith("★定") = False Then
                            lstKisotankaItiran(0).名称 = "★定" & lstKisotankaItiran(0).名称
                        End If
                    End If
                    If lstKisotankaItiran(0).名称_規格.Length > 0 Then
                        If lstKisotankaItiran(0).名称_規格.StartsWith("★定") = False Then
                            lstKisotankaItiran(0).名称_規格 = "★定" & lstKisotankaItiran(0).名称_規格
                        End If
                    End If
                End If
            End If

            '２重行対応
            Dim kisoTanka指定 As New KisoTanka
            ' A PDF display condition containing "一覧[コード]", compared after narrowing and
            ' upper-casing, pins that code to the top; only the first line containing "一覧[" is
            ' processed. Candidates sharing the matched candidate's A001 get 行 = -1 and a "★"
            ' prefix. Every other candidate gets its 1-based position as 行, and a full-width space
            ' is put before any existing ★. E.g. codes A, B, C with "一覧[B]" get 行 1, -1, 3, so the
            ' sort further down yields B, A, C.
            If StrConv(StrConv(H2_SP_Yobidashi.gstrPDF条件_表示, VbStrConv.Narrow, 0), VbStrConv.Uppercase, 0).Contains("一覧[") = True Then

                '登録単価を表示
                Dim ary_row = Split(StrConv(StrConv(H2_SP_Yobidashi.gstrPDF条件_表示, VbStrConv.Narrow, 0), VbStrConv.Uppercase, 0), vbCrLf)
                For Each row In ary_row
                    If row.Contains("一覧[") = True Then
                        For Each row_n In lstKisotankaItiran
                            If Split(row, "一覧[").Count > 1 Then
                                If row_n.コード = Split(Split(row, "一覧[")(1), "]")(0) Then
                                    kisoTanka指定 = row_n

                                    Exit For
                                End If
                            End If
                        Next


                        If IsNothing(kisoTanka指定) = False Then
                            Dim row_no As Integer = 1
                            For Each rec2 In lstKisotankaItiran

                                If rec2.A001 = kisoTanka指定.A001 Then
                                    rec2.行 = -1
                                    If rec2.名称.Length > 0 Then
                                        If rec2.名称.StartsWith("★") = False Then
                                            rec2.名称 = "★" & rec2.名称
                                        End If

                                    End If
                                    If rec2.名称_規格.Length > 0 Then
                                        If rec2.名称_規格.StartsWith("★") = False Then
                                            rec2.名称_規格 = "★" & rec2.名称_規格
                                        End If
                                    End If
                                Else
                                    rec2.行 = row_no

                                    If rec2.名称.Length > 0 Then
                                        If rec2.名称.StartsWith("★") Then
                                            rec2.名称 = "　" & rec2.名称
                                        End If
                                    End If
                                    If rec2.名称_規格.Length > 0 Then
                                        If rec2.名称_規格.StartsWith("★") Then
                                            rec2.名称_規格 = "　" & rec2.名称_規格
                                        End If
                                    End If
                                End If
                                row_no += 1
                            Next
                            Exit For

                        End If

                    End If
                Next
            End If


            ' pdf条件 keeps the incoming gstrPDF条件_Work, because the work string is overwritten
            ' while lines are tested and is set back from pdf条件 after the block.
            Dim pdf条件 As String = gstrPDF条件_Work
            'pdf条件自動設定のみの　一覧選択
            Dim lstKisotankaItiran_pdf条件 As New List(Of KisoTanka)
            Dim pdf条件_選択条件 As String = Nothing

            ' Automatic PDF-condition narrowing runs only when pdf条件自動設定 is "True", work text
            ' exists and there is no usable DicPdf明細一覧. Each candidate is tested as a one-item
            ' list through GetHacyuJyokenValue. Until some "[改行]"-separated line has given a
            ' non-empty result, each candidate tries every line; once a line is fixed, later
            ' candidates are tested only against it.
            If dicItiran.ValueGet(dic設定, "pdf条件自動設定", "") = "True" AndAlso
                    gstrPDF条件_Work.Length > 0 Then
                If dic設定.ContainsKey("DicPdf明細一覧") = False OrElse TypeOf dic設定("DicPdf明細一覧") IsNot Dictionary(Of String, Object) OrElse
                    dic設定("DicPdf明細一覧").count = 0 Then
                    For r = 0 To lstKisotankaItiran.Count - 1
                        Dim tmp As New List(Of ListClass)
                        Dim lc As New ListClass

                        lc.ID = r
                        lc.Disp = lstKisotankaItiran(r).名称_規格
                        lc.Name = lstKisotankaItiran(r).名称_規格

                        tmp.Clear()
                        tmp.Add(lc)

                        If String.IsNullOrWhiteSpace(pdf条件_選択条件) Then
                            Dim ary_pdf = Split(pdf条件, "[改行]")

                            For Each r2 In ary_pdf

                                'pdf条件再作成　一覧選択条件　以外の条件をpdf条件_workに代入して、条件を作成し、一覧選択条件とした場合も
                                '再作成前の条件と同じになる一覧選択条件を選択する
                                If String.IsNullOrWhiteSpace(r2) = False Then
                                    gstrPDF条件_Work = r2

                                    If String.IsNullOrWhiteSpace(skSP.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, gstrPDF条件_Work, gstrM900_表題, tmp, intJyoken_Gyo, 0, 条件種別, dic設定, lstJyokenMeisai)) = False Then


                                        lstKisotankaItiran_pdf条件.Add(lstKisotankaItiran(r))
                                        pdf条件_選択条件 = r2
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            gstrPDF条件_Work = pdf条件_選択条件
                            If String.IsNullOrWhiteSpace(skSP.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, gstrPDF条件_Work, gstrM900_表題, tmp, intJyoken_Gyo, 0, 条件種別, dic設定, lstJyokenMeisai)) = False Then

                                lstKisotankaItiran_pdf条件.Add(lstKisotankaItiran(r))

                            End If

                        End If
                        tmp.Clear()
                    Next

                    ' Several matches are narrowed by comparing the normalized condition text of
                    ' the chosen line with each candidate's 名称 & 規格, after removing ★ and a fixed
                    ' parenthesized suffix. Exactly one equal candidate is kept; a second equal
                    ' one resets lstK to Nothing, and then all matches stay.
                    If lstKisotankaItiran_pdf条件.Count > 1 Then
                        Dim lstK As KisoTanka = Nothing
                        Dim vmKensaku As New H2Classes.ViewModel.ViewModel_Kensaku
                        Dim jyoken As String = vmKensaku.get発注書_条件リスト_sub(H2_SP_Yobidashi.gstr条件_発注者, pdf条件_選択条件, "", "", dic設定, "")
                        jyoken = vmKensaku.GetHacyuJyokenValue_MojiSeiri(jyoken).Replace(vbCr, "").Replace(vbLf, "")

                        For r3 = 0 To lstKisotankaItiran_pdf条件.Count - 1
                            Dim name = lstKisotankaItiran_pdf条件(r3).名称 & lstKisotankaItiran_pdf条件(r3).規格
                            name = name.Replace("(広島市)", "").Replace("★", "")
                            name = vmKensaku.GetHacyuJyokenValue_MojiSeiri(name)

                            If jyoken = name Then
                                If IsNothing(lstK) = False Then
                                    lstK = Nothing
                                    Exit For
                                Else
                                    lstK = lstKisotankaItiran_pdf条件(r3)

                                End If
                            End If
                        Next
                        If IsNothing(lstK) = False Then

                            lstKisotankaItiran_pdf条件.Clear()
                            lstKisotankaItiran_pdf条件.Add(lstK)

                        End If
                    End If

                    ' The matched line is cut out of pdf条件, which becomes gstrPDF条件_Work after the
                    ' block, so the work text handed on no longer contains it.
                    If String.IsNullOrWhiteSpace(pdf条件_選択条件) = False Then


                        gstrPDF条件_Work = ""
                        Dim ary_pdf = Split(pdf条件, "[改行]")
                        pdf条件 = sds.skReplace(pdf条件, pdf条件_選択条件, "")

                        For Each r2 In ary_pdf
                            If String.IsNullOrWhiteSpace(r2) = False AndAlso r2 <> pdf条件_選択条件 Then
                                If String.IsNullOrWhiteSpace(gstrPDF条件_Work) = False Then
                                    gstrPDF条件_Work += "[改行]"
                                End If
                                gstrPDF条件_Work += r2
                            End If
                        Next
                    End If

                    ' A single remaining match replaces the candidate list and is starred.
                    If lstKisotankaItiran_pdf条件.Count = 1 Then
                        lstKisotankaItiran = lstKisotankaItiran_pdf条件

                        If lstKisotankaItiran(0).名称.Length > 0 Then
                            If lstKisotankaItiran(0).名称.StartsWith("★") = False Then
                                lstKisotankaItiran(0).名称 = "★" & lstKisotankaItiran(0).名称
                            End If
                        End If
                        If lstKisotankaItiran(0).名称_規格.Length > 0 Then
                            If lstKisotankaItiran(0).名称_規格.StartsWith("★") = False Then
                                lstKisotankaItiran(0).名称_規格 = "★" & lstKisotankaItiran(0).名称_規格
                            End If
                        End If
                    End If

                End If
            End If
            gstrPDF条件_Work = pdf条件

            ' OrderBy is stable, so entries with equal 行 keep their order, and the -1 entry from
            ' the 一覧[ step comes first. ToList gives a new list, which the ByRef parameter passes
            ' back to the caller.
            lstKisotankaItiran = lstKisotankaItiran.OrderBy(Function(c) c.行).ToList

            '引継ぎによる置換情報を優先する
            If gintautotan = -1 Then

                ' Takeover from gdict427: a record whose A011 equals 条件種別 and whose trimmed A012
                ' equals a candidate's trimmed 名称 sets strCodeValue from a KisoKensaku on that
                ' candidate's A001. The inner Exit For leaves only the gdict427 loop, so with
                ' several matching candidates the last one wins. The list is then cut to that
                ' candidate and the takeover status is returned; a failed search returns "" after
                ' a message.
                Dim kisoTanka_temp As New KisoTanka
                For Each ltt As KisoTanka In lstKisotankaItiran
                    For Each rec In gdict427
                        Dim strC011 As String = sds.PrmGet(rec.Value, "A011", vbTab)
                        Dim strC012 As String = sds.PrmGet(rec.Value, "A012", vbTab)
                        If strC011 = 条件種別 Then
                            If strC012.Trim = ltt.名称.Trim Then
                                Dim strコード検索 As String = ""
                                Dim strA001 As String = ltt.A001
                                Dim lstCode As IEnumerable(Of KisoTanka) = KisoKensaku(strA001, lstKisoTanka, strコード検索, dic設定)
                                If lstCode.Count = 0 Then
                                    System.Windows.MessageBox.Show("コード" & strA001 & "が見つかりません。(JyokenItiran_Disp)件数⇒" & lstCode.Count)
                                    Return ""
                                Else
                                    strCodeValue = JyokenItiran_Disp_Sub(lstCode.First.dicNo)
                                    kisoTanka_temp = ltt
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Next

                If String.IsNullOrWhiteSpace(kisoTanka_temp.コード) = False Then
                    lstKisotankaItiran.Clear()
                    lstKisotankaItiran.Add(kisoTanka_temp)

                    Return "引継ぎによる置換情報あり"
                End If
            End If

            'pdf明細一覧に存在しないコードを表示する
            Pdf明細一覧チェック(dic設定, lstKisotankaItiran, lstKisoTanka)

            '③計算書Ⅲの単価や、施工後処理の「凡例の表示」に入力されたコードの単価を表示(「凡例の表示」のコード表示が優先)

            List登録単価追加(strRecKey, intRowCount_Tanka, recTankahyoMeisai, dic設定, strCode, lstKisotankaItiran, strYOBIDASI_val, 条件種別, dicM901_設定, lstKisoTanka)
            'コード指定による取得()

            If gstr条件_発注者 <> "" And gstrPDF条件_Work <> "" And strCode <> "" Then
                ' When an orderer, remaining PDF work text and a non-empty strCode are all
                ' present, the price is taken directly from the incoming strDicNo and no list is
                ' shown.
                strCodeValue = JyokenItiran_Disp_Sub(strDicNo)
                Return ""
            End If


            ' strSelectValue is the remembered choice for this list type (column 9); when learning
            ' is enabled it is used below instead of the window.
            Dim strSelectValue As String = GetSentakuJyokenGakusyuValue(9, 条件種別, strJyoken, intMaxRow_Jyoken, lstJyoken, lstJyokenMeisai, dicSelectedJoken) 'A列

            ' In combo-list mode, or for a 一覧確認 check, the call ends here. The caller then has the
            ' candidates in lstKisotankaItiran without any pseudo entries.
            If dic設定("単価一覧コンボリスト表示機能使用フラグ") = 1 Then
                Return "コンボリスト表示"
            Else
                If strItiranMode = "一覧確認" Then Return "一覧確認"
            End If


            '登録単価を表示
            If gblnEH公土研 = False _
                        AndAlso Not IsNothing(gdic登録単価) AndAlso
                        gdic登録単価.Count > 0 Then

                ' An optional 全見積単価表示 or 全登録単価表示 entry at 行 99 is added only outside EH公土研, when
                ' registered prices exist, and not for the 広島非表示 setting.
                Dim kisoTanka登録 As New KisoTanka
                Select Case gint登録単価表示
                    Case TorokuTankaHyoji.広島非表示
                    Case TorokuTankaHyoji.広島見積単価

                        kisoTanka登録.A001 = ""
                        kisoTanka登録.名称 = "　(全見積単価表示)"
                        kisoTanka登録.名称_規格 = "　(全見積単価表示)"
                        kisoTanka登録.行 = 99
                        lstKisotankaItiran.Add(kisoTanka登録)
                    Case Else
                        kisoTanka登録.A001 = ""
                        kisoTanka登録.名称 = "　(全登録単価表示)"
                        kisoTanka登録.名称_規格 = "　(全登録単価表示)"
                        kisoTanka登録.行 = 99
                        lstKisotankaItiran.Add(kisoTanka登録)
                End Select
            End If
            ' The fixed pseudo entries 階層表示, 直接単価入力 and コード指定 follow at 行 100 to 102. Like the 行
            ' 99 entry they have an empty A001 and are built without a dicNo.
            Dim kisoTanka6 As New KisoTanka
            kisoTanka6.A001 = ""
            kisoTanka6.名称 = "　(階層表示)"
            kisoTanka6.名称_規格 = "　(階層表示)"
            kisoTanka6.行 = 100
            lstKisotankaItiran.Add(kisoTanka6)

            Dim kisoTanka7 As New KisoTanka
            kisoTanka7.A001 = ""
            kisoTanka7.名称 = "　(各種) 直接単価入力"
            kisoTanka7.名称_規格 = "　(各種) 直接単価入力"
            kisoTanka7.行 = 101
            lstKisotankaItiran.Add(kisoTanka7)


            '指定コードによる各種()
            Dim kisoTanka2 As New KisoTanka
            kisoTanka2.A001 = ""
            kisoTanka2.名称 = "　(コード指定)"
            kisoTanka2.名称_規格 = "　(コード指定)"
            kisoTanka2.行 = 102
            lstKisotankaItiran.Add(kisoTanka2)

            Dim lstListClass As New List(Of ListClass)
            Dim str一覧名 As String = ""


            ' The candidates are converted to combo entries, then passed through the
            ' registered-price step called next for the current row title.
            lstListClass = Set_lst_条件コンボリスト(str一覧名, lstKisotankaItiran, dic設定)

            lstListClass = Me.登録単価_神奈川県県土整備局("選択列", lstListClass, lstTankahyoMeisai, lstJyokenMeisai(intJyoken_Gyo).タイトル, "", dic設定)


            ' dicキー(ListClass)なし行を削除するためのリスト
            Dim dicListuKisotanka As New Dictionary(Of String, String)
            ' Candidates with a dicNo whose key is missing from the combo entries' Name set are
            ' removed; pseudo entries have no dicNo, so the IsNothing test keeps them. The loop
            ' runs backwards so a removal does not shift indexes not yet visited. Two combo
            ' entries with the same Name make Add throw into the Catch.
            For Each rec四 In lstListClass
                If Not IsNothing(rec四.Name) Then
                    dicListuKisotanka.Add(rec四.Name, "")
                End If
            Next

            For m = lstKisotankaItiran.Count - 1 To 0 Step -1
                If Not IsNothing(lstKisotankaItiran(m).dicNo) Then
                    If dicListuKisotanka.ContainsKey(lstKisotankaItiran(m).dicNo) = False Then
                        lstKisotankaItiran.Remove(lstKisotankaItiran(m))
                    End If
                End If
            Next

            ' The first entry loses its ★定 marker before display.
            If lstKisotankaItiran.Count > 0 AndAlso IsNothing(lstKisotankaItiran(0).名称_規格) = False Then
                lstKisotankaItiran(0).名称_規格 = sds.skReplace(lstKisotankaItiran(0).名称_規格, "★定", "")
                lstKisotankaItiran(0).名称 = sds.skReplace(lstKisotankaItiran(0).名称, "★定", "")
            End If

            Dim win_一覧 As New H2_SP_KisoItiran(lstKisotankaItiran, ("title=単価の一覧から選択;setumei=" & 条件種別))
            win_一覧.strItiranMei = 条件種別

            '選択可能な条件　がある場合  A列選択がたつように
            If String.IsNullOrWhiteSpace(strSelectValue) OrElse IsEnableItiranSentakuGakysyu = False Then
                ' Without a remembered choice, or with learning disabled, the dialog decides. It
                ' opens when some combo entry shows both [基準] and [見積単価], when there are more than
                ' four entries, when exactly three remain with 階層表示 first, or when the row already
                ' has a selection. Otherwise the first entry is taken silently, e.g. one real
                ' candidate plus the three fixed entries gives four entries and no dialog.
                strDicNo = ""

                Dim kakusyuCount As Boolean = False
                For Each 一覧 In lstListClass
                    If 一覧.Disp.Contains("[基準]") _
                            AndAlso 一覧.Disp.Contains("[見積単価]") Then
                        kakusyuCount = True
                    End If
                Next

                If kakusyuCount _
                        OrElse lstKisotankaItiran.Count > 4 _
                        OrElse (lstKisotankaItiran.Count = 3 _
                            AndAlso lstKisotankaItiran(0).名称.Contains("階層表示")) _
                        OrElse Not String.IsNullOrWhiteSpace(lstJyokenMeisai(intJyoken_Gyo).選択条件) Then
                    '選択リスト表示
                    win_一覧.ShowDialog()

                    ' A LastValue of "0" with an existing selection returns "0" and keeps that
                    ' selection. "0" with no prior selection falls back to the first entry's dicNo
                    ' and returns if that is empty. Any other value becomes strDicNo while the
                    ' list is non-empty.
                    Dim jyokenResult As String = win_一覧.LastValue

                    If jyokenResult <> "0" Or String.IsNullOrWhiteSpace(lstJyokenMeisai(intJyoken_Gyo).選択条件) Then

                        If jyokenResult = "0" AndAlso String.IsNullOrWhiteSpace(lstJyokenMeisai(intJyoken_Gyo).選択条件) = True Then
                            strDicNo = lstKisotankaItiran(0).dicNo

                            If IsNothing(strDicNo) OrElse
                                    String.IsNullOrWhiteSpace(strDicNo) Then
                                win_一覧.Dispose()
                                win_一覧 = Nothing
                                Return jyokenResult
                            End If

                        ElseIf lstKisotankaItiran.Count > 0 Then

                            strDicNo = win_一覧.LastValue
                        Else
                            win_一覧.Dispose()
                            win_一覧 = Nothing
                            Return jyokenResult
                        End If
                    Else
                        win_一覧.Dispose()
                        win_一覧 = Nothing
                        Return jyokenResult
                    End If
                Else
                    strDicNo = lstKisotankaItiran(0).dicNo
                End If

                ' A gdicT010 key is translated to the first gdicT055 key whose A006 & "0 " & A001
                ' code matches under CompareKisoCode; without a match, the gdicT010 key stays.
                If Not String.IsNullOrWhiteSpace(strDicNo) AndAlso gdicT010.ContainsKey(strDicNo) Then
                    Dim strコードT010 As String = sds.PrmGet(gdicT010(strDicNo), "A006", vbTab) & "0 " & sds.PrmGet(gdicT010(strDicNo), "A001", vbTab)
                    For Each recT055 In gdicT055
                        Dim strコードT055 As String = sds.PrmGet(recT055.Value, "A006", vbTab) & "0 " & sds.PrmGet(recT055.Value, "A001", vbTab)
                        If CompareKisoCode(strコードT055, strコードT010) Then
                            strDicNo = recT055.Key
                            Exit For
                        End If
                    Next
                End If

            Else
                ' A remembered choice skips the dialog and is also written into the window's
                ' LastValue.
                strDicNo = strSelectValue
                win_一覧.LastValue = strDicNo
            End If

            '指定コード、各種、階層表示の取得()
            If strDicNo.Contains("コード指定") = False _
                    AndAlso strDicNo.Contains("階層表示") = False _
                    AndAlso strDicNo.Contains("全登録単価表示") = False _
                    AndAlso strDicNo.Contains("直接単価入力") = False _
                    AndAlso strDicNo.Contains("全見積単価表示") = False Then

                strCodeValue = JyokenItiran_Disp_Sub(strDicNo)
                If dic設定("条件リスト改行").trim = "使用する" Then
                    lstJyokenMeisai(intJyoken_Gyo).選択条件 = "単価の選択" & "　" &
                                                      sds.PrmGet(strCodeValue, "名称", vbTab) & vbCrLf & "    " &
                                                      sds.PrmGet(strCodeValue, "規格", vbTab)
                Else
                    lstJyokenMeisai(intJyoken_Gyo).選択条件 = "単価の選択" & "　" &
                                                      sds.PrmGet(strCodeValue, "名称", vbTab) & "/" &
                                                      sds.PrmGet(strCodeValue, "規格", vbTab)

                End If

                If IsNumeric(sds.PrmGet(strCodeValue, "比較単価", vbTab)) AndAlso sds.PrmGet(strCodeValue, "比較単価", vbTab) = -1 Then
                    lstJyokenMeisai(intJyoken_Gyo).選択条件 += "  [見積単価]"
                End If

                SentakuJyokenGakusyu(9, 条件種別, strDicNo, strJyoken, intMaxRow_Jyoken, lstJyoken, lstJyokenMeisai, dicSelectedJoken)
            Else
                lstJyokenMeisai(intJyoken_Gyo).選択条件 = strDicNo
            End If

            ' Normal completion disposes the window and returns ""; the early returns after the
            ' window was created dispose it the same way.
            win_一覧.Dispose()
            win_一覧 = Nothing
            Return ""

        Catch ex As Exception
            ' Errors are logged as warnings to the event log and the file log, reported in a
            ' message box and returned to the caller as "0", the same value the dialog's cancel
            ' path returns.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("JyokenItiran_Disp　の処理に失敗しました。")
            Return "0"
        Finally
            strbSQL.Clear()
        End Try

    End Function

End Class
