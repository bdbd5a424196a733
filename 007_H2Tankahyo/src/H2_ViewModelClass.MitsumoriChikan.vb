' Applies the pending unit-price replacements held in gdict421 to the price-table state. It works
' record by record over a snapshot, so the global dictionaries can be edited during the walk. A
' record whose M900 carries Cancel puts 退避_ entries in gdicGakusyu back under their plain keys and
' may blank condition rows. A record whose A010 holds 置換開始 marks an estimated original base price
' with -1, drops older 置換 records of the same SPkubun, looks up the replacement through
' KisoKensaku, and rewrites the first gdicT040 line of that SPkubun, its lstTankahyoMeisai row and
' the matching lstJyokenMeisai selection text. Every 置換 record then loses its per-code display
' keys in gdicGakusyu and has A010 moved from 置換開始 to 置換, and two closing passes drop leftover 退避_
' keys and gdict421 records whose code already equals a package line's SPKijyun_Code. gdict421,
' gdicGakusyu, gdicT040, gdicT010 and the passed lists are shared state that stays changed even
' when False is returned part way.
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Returns True once every record and both cleanup passes finish. It returns False early on a
    ''' Cancel record while gintautotan is -1, when no base price is found for a replacement code,
    ''' or on any exception. strRecValue and strRecKey are overwritten on each record, so after an
    ''' early False they name the record that stopped the walk.
    ''' </summary>
    Public Function getT421_置換対象が見積もりの時(ByRef strRecValue As String, ByRef strRecKey As String, ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                 lstKisoTanka As List(Of KisoTanka), ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), dic設定 As Dictionary(Of String, Object)) As Boolean
        ' Reset for each record; it becomes True only when the cancelled code has a 階層表示 or
        ' 全登録単価表示 key in gdicGakusyu, and only then are condition rows blanked.
        Dim Diff比較 As Boolean = False
        Try
            Dim cmHyoujyunTanka As New SkStringData
            Dim cmDic As New SkClasses.Common.Dictionary
            Dim dicT441 As New Dictionary(Of String, String)
            ' A separate instance used only to reach helper methods; calls written without it run
            ' on Me instead.
            Dim cmHataku As New H2_ViewModelClass

            Dim dic請負区分種類_各種 As New Dictionary(Of String, String)
            ' Fills the dictionary whose keys are tested later, after passing recT011 through
            ' コード_先頭3バイト削除, to decide whether the original code's base price must be marked as an
            ' estimate.
            cmHataku.Set_lstKisoTanka_各種(dic請負区分種類_各種) '基礎単価を絞り込み。請負区分種類_各種をキーにしたDictionary(Of String, String)をセット

            ' The walk runs over this copy because gdict421 gets entries removed and rewritten
            ' inside the loop, which a For Each directly over gdict421 would not allow. Records
            ' removed from gdict421 by an earlier record are still visited from the copy.
            cmDic.dicCopy(dicT441, gdict421)

            For Each dicRecord In dicT441
                Diff比較 = False
                Dim findKisoTanka As IEnumerable(Of KisoTanka)
                Dim strKankeiCode As String = ""

                ' The key with its T421_ text removed; it is used only to drop that code's 階層表示
                ' key from gdicGakusyu further down.
                Dim recT421_1 As String = cmHyoujyunTanka.skReplace(dicRecord.Key, "T421_", "")
                Dim recT010 As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "A010", vbTab)
                Dim recT011 As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "A011", vbTab)
                Dim recKankeiCode As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "A012", vbTab)
                Dim recT441_Name As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "A013", vbTab)
                Dim recT441_1 As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "M010", vbTab)
                Dim recT441_M900 As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "M900", vbTab)
                ' The A012 code in the form that is written into the package line's A001 and
                ' compared with the combo list Name values further down.
                Dim strCode As String = cmHataku.コード_先頭3バイト削除(cmHyoujyunTanka.PrmGet(dicRecord.Value, "A012", vbTab))
                ' First two characters of A010. For example, A010 "Z1置換開始" gives "Z1", which
                ' selects gdicT040 lines whose M900 SPkubun is Z1 and the sibling records whose
                ' A010 is exactly "Z1置換".
                Dim strSPKubun As String = Mid(cmHyoujyunTanka.PrmGet(dicRecord.Value, "A010", vbTab), 1, 2)

                ' Set before any early return, so the caller can tell which record was being
                ' handled.
                strRecValue = dicRecord.Value
                strRecKey = dicRecord.Key

                If cmHyoujyunTanka.PrmGet(recT441_M900, "Cancel") = "True" Then '「取消」の場合
                    ' Returning here skips the remaining records and both cleanup passes at the
                    ' end.
                    If gintautotan = -1 Then 'ユーザー登録基礎単価がなかったら
                        Return False
                    Else
                        '見積条件の指定に置換の種類を追加する
                        Dim dicWk As New Dictionary(Of String, String)
                        ' Snapshot, because both loops below add to or remove from gdicGakusyu.
                        cmDic.dicCopy(dicWk, gdicGakusyu)
                        For Each r In dicWk
                            ' The T421_ entry for the cancelled code is removed from gdicGakusyu,
                            ' and its gdict421 record has A012 replaced by the A013 name of the
                            ' current record.
                            If r.Key = "T421_" & コード_先頭3バイト削除(recT011) Then
                                gdicGakusyu.Remove(r.Key)
                                gdict421(r.Key) = cmHyoujyunTanka.PrmSet(gdict421(r.Key), "A012=" & recT441_Name, vbTab)
                            ElseIf r.Key = recT011 & "_階層表示" OrElse r.Key.EndsWith(コード_先頭3バイト削除(recT011) & "_階層表示") Then
                                '階層表示指定がなされていたら
                                Diff比較 = True
                            ElseIf r.Key = recT011 & "_全登録単価表示" OrElse r.Key.EndsWith(コード_先頭3バイト削除(recT011) & "_全登録単価表示") Then
                                '全登録単価指定がなされていたら
                                Diff比較 = True
                            End If
                        Next
                        ' Restores saved entries by stripping the three-character 退避_ prefix, so
                        ' "退避_X_階層表示" comes back as "X_階層表示". The snapshot was taken before the
                        ' removals above, so every original 退避_ entry is seen.
                        For Each r In dicWk
                            If r.Key.Length > 3 AndAlso r.Key.Substring(0, 3) = "退避_" Then
                                gdicGakusyu.Add(r.Key.Substring(3), r.Value)
                                gdicGakusyu.Remove(r.Key)
                            End If
                        Next

                        ' Turning 置換開始 into 置換 here keeps this cancelled record out of the
                        ' replacement branch below while still letting the display-key cleanup
                        ' branch run for it.
                        recT010 = cmHyoujyunTanka.skReplace(recT010, "置換開始", "置換")

                        For Each m In gdicT040
                            Dim recT040_M900 = cmHyoujyunTanka.PrmGet(m.Value, "M900", vbTab)

                            ' Only package lines of the same SPkubun are searched for a condition
                            ' row to clear.
                            If cmHyoujyunTanka.PrmGet(cmHyoujyunTanka.PrmGet(m.Value, "M900", vbTab), "SPkubun") = strSPKubun Then
                                '見積条件の選択numberを取得

                                Dim intRec As Integer = -1
                                ' Searches for the condition row that belongs to this package
                                ' line. A row whose 選択条件 splits on the whole "[,]" delimiter into
                                ' more than 6 parts matches when field 1 equals the package's
                                ' SPKijyun_Code, and that match ends the search. Otherwise a
                                ' Z-kubun "一覧" title row mentioning a display mode is only
                                ' remembered, so the last such row wins unless a code match
                                ' follows.
                                For i As Integer = 0 To lstJyokenMeisai.Count - 1
                                    Dim recJyoken = lstJyokenMeisai(i)
                                    If Split(recJyoken.選択条件, "[,]").Count > 6 Then
                                        If cmHataku.CompareKisoCode(Split(recJyoken.選択条件, "[,]")(1), cmHataku.コード_先頭3バイト削除(cmHyoujyunTanka.PrmGet(recT040_M900, "SPKijyun_Code"))) Then
                                            intRec = i
                                            Exit For
                                        End If
                                    Else
                                        If Diff比較 AndAlso strSPKubun.Contains("Z") Then
                                            If Not String.IsNullOrWhiteSpace(recJyoken.タイトル) AndAlso recJyoken.タイトル.Contains("一覧") Then
                                                If recJyoken.タイトル.StartsWith(strSPKubun) Then
                                                    If Not String.IsNullOrWhiteSpace(recJyoken.選択条件) Then
                                                        If recJyoken.選択条件.Contains("階層表示") OrElse recJyoken.選択条件.Contains("全登録単価表示") OrElse recJyoken.選択条件.Contains("全見積単価表示") Then
                                                            intRec = i
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                ' From intRec down, every row loses its condition, detail, note
                                ' and number; rows after intRec also lose their title and get
                                ' CbxDisp Collapsed. The start row is saved in dic設定 as 条件開始行, and
                                ' the search stops at the first package line that yields a row.
                                If Diff比較 AndAlso intRec > -1 Then
                                    '比較するときは、条件ファイル行より上の条件名タイトル行までを削除
                                    cmDic.ValueSet(dic設定, "条件開始行", intRec)
                                    For i As Integer = intRec To lstJyokenMeisai.Count - 1
                                        If (i = intRec) Then
                                            lstJyokenMeisai(i).選択条件 = ""
                                            lstJyokenMeisai(i).詳細な指定 = ""
                                            lstJyokenMeisai(i).備考 = ""
                                            lstJyokenMeisai(i).選択番号 = ""
                                        Else
                                            lstJyokenMeisai(i).タイトル = ""
                                            lstJyokenMeisai(i).選択条件 = ""
                                            lstJyokenMeisai(i).詳細な指定 = ""
                                            lstJyokenMeisai(i).備考 = ""
                                            lstJyokenMeisai(i).選択番号 = ""
                                            lstJyokenMeisai(i).CbxDisp = "Collapsed"
                                        End If
                                    Next
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If

                ' Only records still holding 置換開始 reach this branch; Cancel records were switched
                ' to 置換 above.
                If recT010.Contains("置換開始") Then
                    '対象が見積もりの時

                    '01.名称または規格が見積もりの単価あれば、
                    If dic請負区分種類_各種.ContainsKey(コード_先頭3バイト削除(recT011)) Then
                        '見積単価があったら見積を採用する
                        Dim aftCode As String = recT011
                        ' This assignment shares the same list object rather than copying it.
                        Dim lstKisoTanka2 As List(Of KisoTanka) = lstKisoTanka
                        '名称が見積もりの場合
                        Dim findKisoTanka2 As IEnumerable(Of KisoTanka) = KisoKensaku(aftCode, lstKisoTanka2, "", dic設定)

                        ' Only an unambiguous single match is changed. The -1 written to C014,
                        ' 比較単価 and the gdicT010 C011/C014 fields is the same marker that the C014
                        ' > -1 test below uses to choose the estimate path.
                        If findKisoTanka2.Count = 1 Then
                            Dim minusTanka As Decimal = -1
                            findKisoTanka2.First.C014 = minusTanka
                            findKisoTanka2.First.比較単価 = minusTanka

                            gdicT010(findKisoTanka2.First.dicNo) = cmHyoujyunTanka.PrmSet(gdicT010(findKisoTanka2.First.dicNo), "C011=" & minusTanka.ToString, vbTab)
                            gdicT010(findKisoTanka2.First.dicNo) = cmHyoujyunTanka.PrmSet(gdicT010(findKisoTanka2.First.dicNo), "C014=" & minusTanka.ToString, vbTab)
                        End If
                    End If

                    ' Removes every sibling record whose A010 is exactly the SPkubun plus 置換,
                    ' along with its gdicGakusyu entry. For example, "Z1置換" is dropped and the
                    ' current "Z1置換開始" record is kept, leaving one pending replacement per
                    ' package.
                    Dim dicWk As New Dictionary(Of String, String)
                    cmDic.dicCopy(dicWk, gdict421)
                    '削除する
                    For Each r In dicWk
                        If cmHyoujyunTanka.PrmGet(r.Value, "A010", vbTab) = strSPKubun & "置換" Then
                            gdict421.Remove(r.Key)
                            If gdicGakusyu.ContainsKey(r.Key) Then
                                gdicGakusyu.Remove(r.Key)
                            End If
                        End If
                    Next

                    '基礎単価基礎単価を検索する

                    strKankeiCode = ""
                    ' If KisoKensaku finds nothing, a direct exact match on A001, A113 or A310 is
                    ' tried. That fallback is skipped for a blank code or one of three characters
                    ' or fewer, which then goes straight to the error message.
                    findKisoTanka = KisoKensaku(recKankeiCode, lstKisoTanka, strKankeiCode, dic設定) 'lstKisoTanka借りました
                    If findKisoTanka.Count = 0 Then
                        If String.IsNullOrWhiteSpace(recKankeiCode) OrElse recKankeiCode.Length <= 3 Then
                        Else
                            findKisoTanka = lstKisoTanka.Where(Function(x) x.A001 = recKankeiCode OrElse
                            x.A113 = recKankeiCode OrElse x.A310 = recKankeiCode)
                        End If
                    End If

                    ' The message shows the code that was not found; returning False leaves later
                    ' records unprocessed.
                    If findKisoTanka.Count = 0 Then
                        MessageBox.Show("コード" & recKankeiCode & "が見つかりません。(getT421_置換対象が見積もりの時)件数⇒" & CStr(findKisoTanka.Count))
                        Return False
                    End If

                    Dim recT040_Code_key = ""
                    Dim recT040_Code = ""
                    Dim recT040_M900 As String = ""
                    Dim recT040_Tanka As Decimal = 0
                    Dim recT040_M014 As String = ""
                    ' Only the first hit is ever used: its C014, 採用単価名, M900 and A001 feed the
                    ' package line.
                    Dim rec2Kisotanka As KisoTanka = findKisoTanka.First
                    Dim codeExist As Boolean = False

                    ' Only the first gdicT040 line of the matching SPkubun is rewritten, because
                    ' both paths out of the match block end in Exit For.
                    For Each C In gdicT040

                        '変数の初期化
                        codeExist = False

                        If cmHyoujyunTanka.PrmGet(cmHyoujyunTanka.PrmGet(C.Value, "M900", vbTab), "SPkubun") = strSPKubun Then
                            '施工パッケージ内のレコードを素早く特定する

                            recT040_Code_key = C.Key
                            recT040_Code = C.Value
                            recT040_M900 = cmHyoujyunTanka.PrmGet(recT040_Code, "M900", vbTab)

                            ' Each of the four *_編集 entries present in M900 is set to an empty
                            ' value.
                            If recT040_M900.Contains("名称_編集") Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "名称_編集=")
                            End If
                            If recT040_M900.Contains("規格_編集") Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "規格_編集=")
                            End If
                            If recT040_M900.Contains("ｺｰﾄﾞ_編集") Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "ｺｰﾄﾞ_編集=")
                            End If
                            If recT040_M900.Contains("単位_編集") Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "単位_編集=")
                            End If

                            '公土研単価追加 2026.01.12 ----------------------------------------------------------------ここから
                            'パッケージ明細集計を見る
                            If gblnEH公土研 AndAlso cmHyoujyunTanka.PrmGet(recT040_M900, "施工パッケージ明細集計") = "する" AndAlso
                                                        cmHyoujyunTanka.PrmGet(recT040_M900, "SPKijyun_Code").StartsWith("B") AndAlso
                                                        Not rec2Kisotanka.A001.StartsWith("B") Then
                                codeExist = True
                                'パッケージ明細集計がする場合で、且つ、置換対象が内訳明細の場合、明細ユーザー集計区分はあり、その他は全てなし

                                If recT040_M900.Contains("明細ユーザー集計区分") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "明細ユーザー集計区分=" & cmHyoujyunTanka.PrmGet(recT040_M900, "明細ユーザー集計区分"))
                                End If
                                If recT040_M900.Contains("共通仮設費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "共通仮設費率対象=")
                                End If
                                If recT040_M900.Contains("現場管理費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "現場管理費率対象=")
                                End If
                                If recT040_M900.Contains("一般管理費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "一般管理費率対象=")
                                End If
                                If recT040_M900.Contains("管理費区分") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "管理費区分=")
                                End If
                                If recT040_M900.Contains("施工パッケージ明細集計") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "施工パッケージ明細集計=する")
                                End If

                            Else
                                If recT040_M900.Contains("明細ユーザー集計区分") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "明細ユーザー集計区分=")
                                End If
                                If recT040_M900.Contains("共通仮設費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "共通仮設費率対象=")
                                End If
                                If recT040_M900.Contains("現場管理費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "現場管理費率対象=")
                                End If
                                If recT040_M900.Contains("一般管理費率対象") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "一般管理費率対象=")
                                End If
                                If recT040_M900.Contains("管理費区分") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "管理費区分=")
                                End If
                                If recT040_M900.Contains("施工パッケージ明細集計") Then
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "施工パッケージ明細集計=")
                                End If
                            End If

                            '公土研単価追加 2026.01.12 ----------------------------------------------------------------ここまで

                            '見積単価を削除
                            If IsNumeric(cmHyoujyunTanka.PrmGet(recT040_M900, "見積単価")) Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "見積単価=")
                            End If

                            '直接単価入力を削除
                            If IsNumeric(cmHyoujyunTanka.PrmGet(recT040_M900, "直接単価入力")) Then
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "直接単価入力=")
                            End If
                            ' The package line's I033, I034, I035 and I047 fields are reset to 0
                            ' for the new code.
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "I033=0", vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "I034=0", vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "I035=0", vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "I047=0", vbTab)

                            Dim delCode As String = cmHyoujyunTanka.PrmGet(cmHyoujyunTanka.PrmGet(recT040_Code, "M900", vbTab), "SPKijyun_Code")
                            ' Runs before the gdicGakusyu lookups on delCode below, so those
                            ' lookups see whatever entries this call leaves.
                            Gakusyu_置換_指定コード_削除(delCode)

                            ' The number after the first underscore in the line key. For example,
                            ' a second part of 12 gives MeisaiLine 12 and row index 11 in
                            ' lstTankahyoMeisai.
                            Dim MeisaiLine As Integer = Split(C.Key, "_")(1)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "A001=" & strCode, vbTab)

                            ' A C014 above -1 means the replacement has a normal base price. A
                            ' numeric 直接単価入力 stored for delCode is preferred, then 見積単価; for
                            ' example 見積単価 1200 and 直接単価入力 1500 give a price of 1500, M014 "1500"
                            ' and spTanka 直接単価入力. With neither stored, the base C014 is used and
                            ' M014 is left empty.
                            If findKisoTanka.First.C014 > -1 Then
                                If gdicGakusyu.ContainsKey(delCode) AndAlso (IsNumeric(cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "見積単価")) Or IsNumeric(cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "直接単価入力"))) Then
                                    recT040_Tanka = If(IsNumeric(cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "直接単価入力")), cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "直接単価入力"), cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "見積単価"))
                                    recT040_M014 = recT040_Tanka.ToString
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "spTanka=直接単価入力")
                                Else
                                    recT040_Tanka = findKisoTanka.First.C014 '基礎単価の見積単価
                                    recT040_M014 = ""
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "spTanka=")
                                    recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "直接単価入力=")
                                End If
                            Else
                                recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "spTanka=見積単価")
                                If gdicGakusyu.ContainsKey(delCode) AndAlso IsNumeric(cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "見積単価")) Then '新しい見積単価が優先
                                    recT040_Tanka = cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "見積単価")
                                    recT040_M014 = ""
                                ElseIf gdicGakusyu.ContainsKey(delCode) AndAlso IsNumeric(cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "直接単価入力")) Then '新しい見積単価が優先
                                    recT040_Tanka = cmHyoujyunTanka.PrmGet(gdicGakusyu(delCode), "直接単価入力")
                                    recT040_M014 = ""
                                    gdicGakusyu(delCode) = cmHyoujyunTanka.PrmSet(gdicGakusyu(delCode), "見積単価=" & recT040_Tanka.ToString)
                                Else
                                    recT040_Tanka = -1
                                    recT040_M014 = ""
                                End If

                                ' Every 損率 condition row not already containing しない is reset to
                                ' 補正しない:1, and a message is shown for each such row.
                                For Each J In lstJyokenMeisai
                                    If J.タイトル.Contains("損率") AndAlso Not J.選択条件.Contains("しない") Then
                                        J.選択条件 = "補正しない:1"
                                        MessageBox.Show("材料に見積もり単価が選択されたので、損率の補正を初期化しました。損率を掛けた金額を入力してください。")
                                    End If
                                Next

                            End If

                            Dim dec1 As Decimal

                            '公土研単価追加 2026.01.12 ----------------------------------------------------------------ここから
                            If codeExist AndAlso Decimal.TryParse(cmHyoujyunTanka.PrmGet(recT040_M900, "施工パッケージ明細金額"), dec1) Then
                                recT040_M014 = dec1.ToString
                                recT040_Tanka = dec1
                            End If
                            '公土研単価追加 2026.01.12 ----------------------------------------------------------------ここまで

                            recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "採用単価名=" & findKisoTanka.First.採用単価名)
                            recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "採用単価種類=" & cmHyoujyunTanka.PrmGet(findKisoTanka.First.M900, "採用単価種類"))
                            recT040_M900 = cmHyoujyunTanka.PrmSet(recT040_M900, "資料=" & cmHyoujyunTanka.PrmGet(findKisoTanka.First.M900, "資料"))

                            ' M900 is written last so that it carries every edit made above. C011
                            ' gets the chosen price and C014 the base's own C014, which may be -1.
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "C011=" & recT040_Tanka.ToString, vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "C014=" & findKisoTanka.First.C014, vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "M014=" & recT040_M014, vbTab)
                            recT040_Code = cmHyoujyunTanka.PrmSet(recT040_Code, "M900=" & recT040_M900, vbTab)
                            ' The grid row is found by the key number minus one and receives the
                            ' same M900, prices, name, 資料 and M014 as the stored line.
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).M900 = recT040_M900
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).C014 = findKisoTanka.First.C014
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).比較単価 = recT040_Tanka
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).単価 = recT040_Tanka
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).採用単価名 = findKisoTanka.First.採用単価名
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).資料名 = cmHyoujyunTanka.PrmGet(recT040_M900, "資料")
                            lstTankahyoMeisai(Split(recT040_Code_key, "_")(1) - 1).M014 = recT040_M014

                            '階層表示or指定コード表示の場合、実行順次第で直接単価入力などにならずに、指定コード表示モードが適応されてしまう問題へ対応
                            '対応
                            '置換直後に置換コードが階層表示or指定コード表示モードならば、置換コード単位で見積もり採用を確定させる（指定コード単位にするため）（していたが、不具合？）
                            '先に置換直後のコードで鑑みないコード選択をして、選択後、置換元コードを置換先コードにする
                            '単価反映ボタンを知らずに押した際の階層表示grid内のコード選択が直接単価入力になる

                            '条件取得
                            Dim strKey As String = ""
                            ' A global 明細置換 value takes precedence. A 階層表示 or コード指定 entry for
                            ' delCode both yield "(階層表示)".
                            If gdicGakusyu.ContainsKey("明細置換") AndAlso Not String.IsNullOrWhiteSpace(gdicGakusyu("明細置換")) Then
                                strKey = gdicGakusyu("明細置換")
                            ElseIf gdicGakusyu.ContainsKey(delCode & "_階層表示") AndAlso Not String.IsNullOrWhiteSpace(gdicGakusyu(delCode & "_階層表示")) Then
                                strKey = "(階層表示)"
                            ElseIf gdicGakusyu.ContainsKey(delCode & "_コード指定") AndAlso Not String.IsNullOrWhiteSpace(gdicGakusyu(delCode & "_コード指定")) Then
                                strKey = "(階層表示)"
                            End If

                            '置換条件が階層表示or指定コード表示or直接単価入力なのかを比較するためもあり
                            If String.IsNullOrWhiteSpace(strKey) Then
                                Exit For
                            End If

                            '選択条件の最後から2番目を変更する
                            Dim HaniKeimei As String = ""
                            HaniKeimei = strKey

                            ' For each condition row of this package code, a combo list is built
                            ' from field 4. The first entry whose Name is the new code and whose
                            ' Disp is not a direct-price, code or hierarchy entry supplies the
                            ' text for field 5, and field 2 becomes the new code. For example,
                            ' "a[,]b[,]c[,]d[,]e[,]f[,]g" becomes
                            ' "a[,]b[,]code[,]d[,]e[,]Disp[,]g".
                            For Each M In lstJyokenMeisai
                                If Split(M.選択条件, "[,]").Count > 6 AndAlso cmHataku.CompareKisoCode(Split(M.選択条件, "[,]")(1), cmHataku.コード_先頭3バイト削除(cmHyoujyunTanka.PrmGet(recT040_M900, "SPKijyun_Code"))) Then
                                    Dim recS() As String = Split(M.選択条件, "[,]")
                                    Dim sentaku As String = recS(4)
                                    Dim DispList As New List(Of ListClass)
                                    詳細な指定_ComboBoxList(MeisaiLine, DispList, sentaku, M.選択条件, M.タイトル, lstTankahyoMeisai, dic設定, lstKisoTanka)
                                    For Each D In DispList
                                        If Not D.Disp.Contains("直接単価入力") AndAlso
                                                Not D.Disp.Contains("コード指定") AndAlso
                                                Not D.Disp.Contains("階層指定") AndAlso
                                                D.Name = strCode Then
                                            HaniKeimei = D.Disp
                                            Exit For
                                        End If
                                    Next
                                    recS(2) = strCode
                                    ' HaniKeimei is not reset between rows, so a row without a
                                    ' matching Disp reuses the text an earlier row found, or
                                    ' strKey if none has been found.
                                    recS(5) = HaniKeimei
                                    M.選択条件 = Join(recS, "[,]")
                                End If
                            Next
                            Exit For
                        End If

                    Next

                    ' The key stays empty when no line of this SPkubun exists, and gdicT040 is
                    ' then left untouched.
                    If Not String.IsNullOrWhiteSpace(recT040_Code_key) Then
                        gdicT040(recT040_Code_key) = recT040_Code
                    End If

                End If

                ' Also runs for 置換開始 records and for cancelled ones, since both contain 置換. For
                ' example, recT011 "ABC" loses "ABC_コード指定", "ABC_階層表示" and "ABC_全登録単価表示", and the
                ' same three suffixes are removed for the A012 code.
                If recT010.Contains("置換") Then
                    '捨てる元のコードを退避
                    If gdicGakusyu.ContainsKey(recT011 & "_コード指定") Then
                        gdicGakusyu.Remove(recT011 & "_コード指定")
                    End If
                    If gdicGakusyu.ContainsKey(recT011 & "_階層表示") Then
                        gdicGakusyu.Remove(recT011 & "_階層表示")
                    End If
                    If gdicGakusyu.ContainsKey(recT011 & "_全登録単価表示") Then
                        gdicGakusyu.Remove(recT011 & "_全登録単価表示")
                    End If

                    '新規に使うコードが単価反映などで検索条件を持ってる場合も退避（特に参照⇒のコードは常に退避の対象）
                    If gdicGakusyu.ContainsKey(recKankeiCode & "_コード指定") Then
                        gdicGakusyu.Remove(recKankeiCode & "_コード指定")
                    End If
                    If gdicGakusyu.ContainsKey(recKankeiCode & "_階層表示") Then
                        gdicGakusyu.Remove(recKankeiCode & "_階層表示")
                    End If
                    If gdicGakusyu.ContainsKey(recKankeiCode & "_全登録単価表示") Then
                        gdicGakusyu.Remove(recKankeiCode & "_全登録単価表示")
                    End If

                    '同じコードが複数の単価に存在する場合、現状のままだとコードが変わり階層表示や全単価表示モードになると条件が残ってるため軒並み変わってしまう　20240130見つけたけど対応せず
                    If gdicGakusyu.ContainsKey(コード_先頭3バイト削除(recT421_1) & "_階層表示") Then
                        gdicGakusyu.Remove(コード_先頭3バイト削除(recT421_1) & "_階層表示")
                    End If

                End If

                ' Records already removed from gdict421 as siblings are skipped. For the rest, the
                ' stored A010 moves from 置換開始 to 置換 and M010 is emptied, so a later call does not
                ' redo the replacement branch for them.
                If strRecKey <> "" And gdict421.ContainsKey(dicRecord.Key) Then
                    Dim strWariate2 As String = cmHyoujyunTanka.skReplace(cmHyoujyunTanka.PrmGet(gdict421(dicRecord.Key), "A010", vbTab), "置換開始", "置換")
                    gdict421(dicRecord.Key) = cmHyoujyunTanka.PrmSet(gdict421(dicRecord.Key), "A010=" & strWariate2, vbTab)
                    recT010 = cmHyoujyunTanka.skReplace(recT010, "置換開始", "置換")
                    gdict421(dicRecord.Key) = cmHyoujyunTanka.PrmSet(gdict421(dicRecord.Key), "M010=", vbTab)
                End If
            Next

            '退避削除
            Dim dicWk2 As New Dictionary(Of String, String)
            ' Removes any 退避_ entries still present after all records, whether or not a Cancel
            ' restored them.
            cmDic.dicCopy(dicWk2, gdicGakusyu)
            For Each r In dicWk2
                If r.Key.Length > 3 AndAlso r.Key.Substring(0, 3) = "退避_" Then
                    gdicGakusyu.Remove(r.Key)
                End If
            Next

            ' Final pass: a record is dropped from gdict421 and gdicGakusyu when any package line
            ' of its SPkubun has an SPKijyun_Code equal to its A012 after both pass through
            ' コード_先頭3バイト削除. That line's spMeisai is then cleared.
            Dim dicWk3 As New Dictionary(Of String, String)
            cmDic.dicCopy(dicWk3, gdict421)
            For Each dicRecord In dicWk3
                Dim strT441_Code As String = cmHyoujyunTanka.PrmGet(dicRecord.Value, "A012", vbTab)
                Dim strSPKubun As String = Mid(cmHyoujyunTanka.PrmGet(dicRecord.Value, "A010", vbTab), 1, 2)

                'dic40を検索
                Dim strKey As String = ""
                Dim strT040Value As String = ""
                Dim strM900 As String = ""
                ' Collects M900 updates for matched lines, because gdicT040 is being enumerated in
                ' the loop below and cannot be assigned until it ends.
                Dim dicT040更新 As New Dictionary(Of String, String)
                For Each m In gdicT040
                    ' A record with a blank SPkubun matches no line, so it is never removed here.
                    If Not String.IsNullOrWhiteSpace(strSPKubun) AndAlso cmHyoujyunTanka.PrmGet(cmHyoujyunTanka.PrmGet(m.Value, "M900", vbTab), "SPkubun") = strSPKubun Then
                        strT040Value = m.Value
                        strKey = m.Key
                        strM900 = cmHyoujyunTanka.PrmGet(strT040Value, "M900", vbTab)

                        Dim strCode As String = cmHyoujyunTanka.PrmGet(cmHyoujyunTanka.PrmGet(m.Value, "M900", vbTab), "SPKijyun_Code")
                        If Not String.IsNullOrWhiteSpace(strCode) AndAlso コード_先頭3バイト削除(strCode) = コード_先頭3バイト削除(strT441_Code) Then
                            '参照中核単価のように一つの単価を自分以外の単価全てに置換する処理の時、置換前のコードと同じじゃないと
                            'あれ？見積中に＊参照中核単価」と一度検索してから見積中を再度検索するとメッセージが⇒置換前の単価が見つかりません≫．でるよ

                            gdict421.Remove(dicRecord.Key)
                            gdicGakusyu.Remove(dicRecord.Key)

                            strM900 = cmHyoujyunTanka.PrmSet(strM900, "spMeisai=")
                            strT040Value = cmHyoujyunTanka.PrmSet(strT040Value, "M900=" & strM900, vbTab)

                            ' The grid row can be updated at once, because only gdicT040 is being
                            ' enumerated.
                            lstTankahyoMeisai(Split(strKey, "_")(1) - 1).M900 = strM900

                            strKey = m.Key
                            dicT040更新(strKey) = strM900
                        End If
                        '一つのパッケージでコードが被ってるときもあるから、最後まで
                    End If
                Next

                ' strKey ends as the last line of this SPkubun that was visited, and that line
                ' and every matched line are written into gdicT040, after the loop for the same
                ' enumeration reason.
                If Not String.IsNullOrWhiteSpace(strKey) Then
                    gdicT040(strKey) = cmHyoujyunTanka.PrmSet(gdicT040(strKey), "M900=" & strM900, vbTab)
                End If
                ' Writes each matched line's cleared M900 back once the enumeration of gdicT040
                ' has finished.
                For Each u In dicT040更新
                    gdicT040(u.Key) = cmHyoujyunTanka.PrmSet(gdicT040(u.Key), "M900=" & u.Value, vbTab)
                Next
            Next

            Return True
        Catch ex As Exception
            ' Any exception is written as a warning with event id 1 to both logs and turns into
            ' False. Changes already made to the globals and the passed lists are kept.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
