' Decides, for one condition row of a unit-price table, whether a list entry can be chosen without
' asking the user, with one routine for Hiroshima and one for Tokyo and other orderers. Each
' routine tries a fixed sequence of rules. A rule that settles the row writes the choice under
' "strJyokenti" in dicNet and returns "完了"; if no rule settles it the routine returns "継続" with
' lst possibly narrowed or rewritten, and on an exception it logs and returns "". Both read and
' write the shared gstrPDF条件_Work, and the Hiroshima routine appends a step marker to gstr自動確定ログ
' each time a rule succeeds.
Option Strict Off
Imports H2Classes.Model
Imports SkClasses
Imports System.Text.RegularExpressions
Imports SkClasses.Common
Imports H2Classes.ViewModel

Partial Public Class H2_SP_Yobidashi
        Implements IDisposable

#Region "フィールド"

#End Region

#Region "単価表判定_自動確定"
        ''' <summary>
        ''' Reads the "リスト名オリジナル" parameter from the entry's Biko text and converts it with
        ''' KeywordHenkanToKey; the hyphen, day/night and traffic-guard rules report this name
        ''' rather than Disp.
        ''' </summary>
        Private Function getLstオリジナル名称(recLst As ListClass) As String
            Return skData.KeywordHenkanToKey(skData.PrmGet(recLst.Biko, "リスト名オリジナル"))

        End Function

        ''' <summary>
        ''' Rules run in region order and the first one that returns ends the call. lst is ByRef
        ''' because the final sub-check can empty it for the caller.
        ''' </summary>
        Private Function 自動積上_積上単価表_判定_広島(ByRef dicNet As Dictionary(Of String, Object), str条件_発注者 As String, str条件タイトル As String, str歩掛年月 As String, str条件項目リスト As String, str労務一括割増 As String, str明細数量による確定 As String, strM900_表題 As String, str一覧のリスト As String, str一覧の基準 As String, str単価表コード As String, str夜間割増引継 As String, ByRef strpdf条件 As String, ByRef str数値入力値 As String, str発注者条件 As String, str条件タイトル_全 As String, ByRef strGakusyuvalue As String, intGyo_Jyoken As Integer, intLstCnt As Integer, DicPdf明細一覧 As Dictionary(Of String, Object), dicパラメータセンタ設定 As Dictionary(Of String, Object), ByRef lst As List(Of ListClass)) As String
#Region "広島条件比較"
            Try
                Dim sk_Dictionary As New SkClasses.Common.Dictionary
                Dim vm_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku


                Dim dicパラメータセンタ設定_優先順 As New Dictionary(Of String, Object)

                ' The priority-ordered settings arrive serialized in dicNet under
                ' "パラメータセンタ設定_優先順"; they are deserialized into a local dictionary so the
                ' title-specified exact-match setting can be looked up.
                sk_Dictionary.dicserializeReverce(0, dicパラメータセンタ設定_優先順, sk_Dictionary.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))
                Dim str単価表取得機能設定 As String = sk_Dictionary.valueGet2(dicパラメータセンタ設定_優先順, "自動計上設定[,]条件付合完全一致判定条件タイトル指定機能", "")

                If String.IsNullOrWhiteSpace(str単価表取得機能設定) = False Then
                        ' Only the first line of the work condition is compared, e.g. "A[改行]B"
                        ' gives "A".
                        Dim str単価表条件wk As String = Split(gstrPDF条件_Work, "[改行]")(0)
                        Dim str発注書比較条件 As String = vm_Kensaku.get発注書_条件リスト(str条件_発注者, str単価表条件wk, str条件タイトル, "", gdic設定, "")


                    ' Setting entries are separated by "|"; attribute names are read from the
                    ' first entry and then applied to every entry, the first included.
                    Dim strSplit() As String = Split(str単価表取得機能設定, "|")
                    Dim str属性名 As String
                    Dim str属性名配列() As String = skData.ParameterCenter属性名配列(strSplit(0))



                    ' Each entry is normalized and converted before its validity range is checked
                    ' against str歩掛年月; entries outside the range are ignored.
                    For Each item In strSplit

                        item = skData.Delimita_Keyword_Nrrow(item)
                        item = skData.KeywordHenkanToKey(item)


                        Dim 属性配列() As String = skData.ParameterCenter値取出(item, str属性名配列)
                        If skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, 属性配列) = True Then

                            str属性名 = skData.ParameterCenter値取出(item, str属性名配列, "条件タイトル")

                            ' Both titles are trimmed before comparing. Once the title matches,
                            ' the row is settled either way: a list row whose tab-delimited リスト名
                            ' equals the order-document condition is returned, otherwise an empty
                            ' strJyokenti still ends with "完了", so no later rule runs for this
                            ' title.
                            If String.IsNullOrWhiteSpace(str属性名) = False AndAlso str属性名.Trim = str条件タイトル.Trim Then
                                Dim str単価 As String
                                Dim arryWk() As String = Split(str条件項目リスト, "[改行]")
                                For Each stritem In arryWk
                                    str単価 = skData.PrmGet(stritem, "リスト名", "[タブ]")
                                    If str単価 = str発注書比較条件 Then
                                        dicNet.Add("strJyokenti", str単価)
                                        gstr自動確定ログ &= vbTab & "①文字列完全一致[,]成功"
                                        Return "完了"
                                    End If
                                Next

                                dicNet.Add("strJyokenti", "")
                                Return "完了"
                            End If
                        End If

                    Next
                End If
#End Region

#Region "初期値設定($のみ)"
                ' A hit from the initial-value helper is accepted only when the first entry's Disp
                ' is blank or does not start with "#" or "*#"; those prefixed entries go to the
                ' keyword-match step further down. The returned name prefers リスト名 from Biko and
                ' falls back to Name.
                If 自動積上_積上単価表判定_自動確定初期値_広島(str条件項目リスト, str条件_発注者, str労務一括割増, lst) = True Then
                    If String.IsNullOrWhiteSpace(lst(0).Disp) OrElse (Not lst(0).Disp.Trim.StartsWith("#") AndAlso Not lst(0).Disp.Trim.StartsWith("*#")) Then
                        dicNet.Clear()
                        If String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) = False Then
                            dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))
                        Else
                            dicNet.Add("strJyokenti", lst(0).Name)
                        End If
                        gstr自動確定ログ &= vbTab & "②自動積上_積上単価表判定_自動確定初期値_広島[,]成功"
                        Return "完了"
                    End If

                End If
#End Region

#Region "同一条件名複数リスト明細を積算数量で単価を選択"
                ' When a detail-quantity setting is present, the helper's selection is returned
                ' even if it is empty, so later rules are skipped.
                If String.IsNullOrWhiteSpace(str明細数量による確定) = False Then
                    Dim str選択 As String = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", str選択)
                    gstr自動確定ログ &= vbTab & "③自動積上_積上単価表判定_明細数量による確定[,]成功"
                    Return "完了"
                End If

#End Region
#Region "条件一覧を開かずに設計書の明細と照合し計上する"
                ' As with the quantity rule, a non-blank list setting settles the row with
                ' whatever the helper selects, empty included.
                If String.IsNullOrWhiteSpace(str一覧のリスト) = False Then
                    Dim str選択 As String = 自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島(str一覧のリスト, str一覧の基準, DicPdf明細一覧, str条件_発注者)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", str選択)
                    gstr自動確定ログ &= vbTab & "④自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島[,]成功"
                    Return "完了"

                End If

#End Region

#Region "【諸雑費】の選択"
                ' Unlike the two rules above, a blank selection here falls through to the later
                ' steps. A successful choice also carries the current work condition and the
                ' condition row number back to the caller.
                If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then

                    Dim str諸雑費選択 As String = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)

                    If String.IsNullOrWhiteSpace(str諸雑費選択) = False Then

                        dicNet.Clear()

                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)

                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", str諸雑費選択)
                        gstr自動確定ログ &= vbTab & "⑤自動積上_諸雑費の選択[,]成功"

                        Return "完了"
                    End If

                End If
#End Region

#Region "文字判定$抽出"
                '①文字列完全一致

                If lst.Count = 1 Then
                    ' A single entry whose Disp starts with "#" or "*#" is passed to the
                    ' keyword-match helper, except when Disp mentions 実数入力. strpdf条件, str数値入力値 and
                    ' strGakusyuvalue are passed ByRef, so the helper may change them. This step
                    ' never returns by itself.
                    If String.IsNullOrWhiteSpace(lst(0).Disp) = False AndAlso lst(0).Disp.Contains("実数入力") = False Then

                        If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then

                            Call 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_広島(strpdf条件, str条件タイトル, str条件_発注者, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件タイトル_全)


                        End If

                    End If
                End If
#End Region

                ' When the sub-check fails, lst is emptied so the caller sees no candidates. When
                ' it passes and exactly one entry remains, the single-master-entry helper is
                ' called. Both paths end in "継続".
                If 自動積上_積上単価表_判定_広島_sub(intLstCnt, str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) = False Then
                    lst.Clear()
                Else

                    '条件が一つしかない場合は②マスタ3件以上の中に完全一致av_lstの値と同じ条件名がある場合　もk8成功とする
                    If lst.Count = 1 Then
                        Call 自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
                    End If


                End If


                Return "継続"
            Catch ex As Exception
                ' The message goes to both the event log and the file log as a warning with id 1;
                ' the empty return lets the caller tell a failure apart from "完了" and "継続".
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return ""
            End Try

        End Function

        ''' <summary>
        ''' Same contract as the Hiroshima routine, but no step markers are written to gstr自動確定ログ.
        ''' This version also rewrites lst entries and the condition text in place before trying its
        ''' rules.
        ''' </summary>
        Private Function 自動積上_積上単価表_判定_東京その他(ByRef dicNet As Dictionary(Of String, Object), str条件_発注者 As String, str条件タイトル As String, str歩掛年月 As String, str条件項目リスト As String, str労務一括割増 As String, str明細数量による確定 As String, strM900_表題 As String, str一覧のリスト As String, str一覧の基準 As String, str単価表コード As String, str夜間割増引継 As String, ByRef strpdf条件 As String, ByRef str数値入力値 As String, str発注者条件 As String, str条件タイトル_全 As String, ByRef strGakusyuvalue As String, intGyo_Jyoken As Integer, intLstCnt As Integer, DicPdf明細一覧 As Dictionary(Of String, Object), dicパラメータセンタ設定 As Dictionary(Of String, Object), str週休補正区分 As String, ByRef lst As List(Of ListClass)) As String

            ' Direction of the numeric comparison read from the condition text: 0 when no
            ' direction word is found, -1 for upper-bound words such as 以下, 1 for lower-bound
            ' words such as 以上, and -2 when both kinds appear. No Case handles -2, so nothing is
            ' selected then.
            Dim flg大以上 As Integer = 0
            Try

                Dim sk_Dictionary As New SkClasses.Common.Dictionary
                Dim vm_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku


#Region "単価表取得機能設定"
                Dim str発注書比較条件 As String
                ' Computed before the settings check because the pavement, numeric-range and
                ' curing rules below also use it.
                Dim str単価表条件wk As String = Split(gstrPDF条件_Work, "[改行]")(0)
                str発注書比較条件 = vm_Kensaku.get発注書_条件リスト(str条件_発注者, str単価表条件wk, str条件タイトル, "", gdic設定, "")

                Dim dicパラメータセンタ設定_優先順 As New Dictionary(Of String, Object)

                sk_Dictionary.dicserializeReverce(0, dicパラメータセンタ設定_優先順, sk_Dictionary.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))
                Dim str単価表取得機能設定 As String = sk_Dictionary.valueGet2(dicパラメータセンタ設定_優先順, "自動計上設定[,]条件付合完全一致判定条件タイトル指定機能", "")

                If String.IsNullOrWhiteSpace(str単価表取得機能設定) = False Then


                    Dim strSplit() As String = Split(str単価表取得機能設定, "|")
                    Dim str属性名 As String
                    Dim str属性名配列() As String = skData.ParameterCenter属性名配列(strSplit(0))


                    For Each item In strSplit

                        item = skData.Delimita_Keyword_Nrrow(item)
                        item = skData.KeywordHenkanToKey(item)


                        Dim 属性配列() As String = skData.ParameterCenter値取出(item, str属性名配列)
                        If skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, 属性配列) = True Then

                            str属性名 = skData.ParameterCenter値取出(item, str属性名配列, "条件タイトル")

                            If String.IsNullOrWhiteSpace(str属性名) = False AndAlso str属性名.Trim = str条件タイトル.Trim Then
                                Dim str単価 As String
                                Dim arryWk() As String = Split(str条件項目リスト, "[改行]")
                                For Each stritem In arryWk
                                    str単価 = skData.PrmGet(stritem, "リスト名", "[タブ]")
                                    If str単価 = str発注書比較条件 Then
                                        dicNet.Add("strJyokenti", str単価)
                                        Return "完了"
                                    End If
                                Next
                                dicNet.Add("strJyokenti", "")
                                Return "完了"
                            End If
                        End If

                    Next

                End If
#End Region

                ' Half-width "ﾄﾗｯｸﾚｰﾝ" is corrected to "ﾄﾗｯｸｸﾚｰﾝ" in the condition text and in
                ' every entry's Disp so the two can match. Only gstrPDF条件_Work receives the
                ' corrected condition; strpdf条件 is left as it was.
                Dim str条件項目mk2 As String = skData.skReplace(strpdf条件, "ﾄﾗｯｸﾚｰﾝ", "ﾄﾗｯｸｸﾚｰﾝ")

                For Each item In lst
                    item.Disp = skData.skReplace(item.Disp, "ﾄﾗｯｸﾚｰﾝ", "ﾄﾗｯｸｸﾚｰﾝ")
                Next

                gstrPDF条件_Work = str条件項目mk2

#Region "72行目"
                ' Applies when the condition starts with 既設舗装厚さによる自動判定. AndAlso binds tighter than
                ' OrElse, so an entry counts if the comparison condition starts with the phrase
                ' and equals its Name, or if its Name starts with the phrase. If no entry counts,
                ' the first condition line is dropped.
                If strpdf条件.StartsWith("既設舗装厚さによる自動判定") = True Then
                    Dim flg_既設舗装厚さによる自動判定 As Boolean = False
                    For Each add In lst
                        If str発注書比較条件.StartsWith("既設舗装厚さによる自動判定") AndAlso add.Name = str発注書比較条件 OrElse add.Name.StartsWith("既設舗装厚さによる自動判定") Then
                            flg_既設舗装厚さによる自動判定 = True
                        End If
                    Next

                    '無かった場合、１行目削除
                    If flg_既設舗装厚さによる自動判定 = False Then
                        Dim wkjyoken As String = ""
                        ' Starts at index 1 to skip the first line, e.g. "X[改行]Y[改行]Z" becomes
                        ' "Y[改行]Z". The separator is added only after text has accumulated, so
                        ' blank lines at the front disappear. The result goes to both the ByRef
                        ' strpdf条件 and the shared work condition.
                        For ii = 1 To Split(strpdf条件, "[改行]").Count - 1
                            If String.IsNullOrWhiteSpace(wkjyoken) = False Then
                                wkjyoken &= "[改行]"
                            End If
                            wkjyoken &= Split(strpdf条件, "[改行]")(ii)
                        Next

                        strpdf条件 = wkjyoken

                        gstrPDF条件_Work = strpdf条件

                    End If
                End If
#End Region

#Region "ハイフンのみ"
                If lst.Count = 1 Then
                    ' Narrowing also turns a full-width "－" into "-", and trimming ignores
                    ' surrounding spaces; a lone hyphen entry is chosen directly.
                    If StrConv(lst(0).Disp, VbStrConv.Narrow).Trim = "-" Then

                        dicNet.Clear()
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        Return "完了"

                    End If
                End If
#End Region
#Region "ハイフンのみ2"
                If lst.Count = 1 Then

                    ' A single entry is also taken when both its text and the condition title
                    ' contain "--" after narrowing.
                    If StrConv(lst(0).Disp, VbStrConv.Narrow).Contains("--") AndAlso StrConv(str条件タイトル, VbStrConv.Narrow).Contains("--") Then

                        dicNet.Clear()
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        Return "完了"

                    End If
                End If
#End Region


#Region "数値範囲自動比較"
                Dim str入力値() As String
                ReDim str入力値(-1)
                ' The array starts empty; the rule runs only when exactly one numeric value is
                ' taken from the comparison condition.
                vm_Kensaku.GetHacyuJyokenValue_数値取り出し(str発注書比較条件, str入力値)

                If str入力値.Count = 1 AndAlso IsNumeric(str入力値(0)) Then
                    ' The string is converted to Decimal implicitly, which Option Strict Off
                    ' allows.
                    Dim d入力値 As Decimal = str入力値(0)
                    ' Examples: "5m以下" gives -1, "5m以上" gives 1, and text containing both 未満 and 超
                    ' gives -2.
                    If Regex.IsMatch(str発注書比較条件, "以下|より小|より少|より狭|未満") Then
                        flg大以上 = -1
                        If Regex.IsMatch(str発注書比較条件, "以上|より大|より多|より広|超") Then
                            flg大以上 = -2
                        End If
                    Else
                        If Regex.IsMatch(str発注書比較条件, "以上|より大|より多|より広|超") Then
                            flg大以上 = 1
                        End If
                    End If
                    Dim lst選択 As ListClass = Nothing
                    For Each item In lst
                        ' "~" is normalized to "～", and only text split by exactly one "～" into a
                        ' lower and an upper bound is treated as a range.
                        Dim strDisp As String = skData.skReplace(item.Disp, "~", "～")
                        If strDisp.Contains("～") AndAlso Split(strDisp, "～").Count = 2 Then
                            Dim str範囲下(-1) As String
                            vm_Kensaku.GetHacyuJyokenValue_数値取り出し(Split(strDisp, "～")(0), str範囲下)
                            Dim str範囲上(-1) As String
                            vm_Kensaku.GetHacyuJyokenValue_数値取り出し(Split(strDisp, "～")(1), str範囲上)
                            If str範囲下.Count = 1 AndAlso IsNumeric(str範囲下(0)) Then
                                If str範囲上.Count = 1 AndAlso IsNumeric(str範囲上(0)) Then
                                    ' With -1 the range must satisfy lower < value <= upper, so
                                    ' "5以下" picks "3～5" but not "5～8". With 1 it must satisfy
                                    ' lower <= value < upper, so "5以上" picks "5～8". With 0 both
                                    ' ends are inclusive.
                                    Select Case flg大以上
                                        Case -1
                                            '以下
                                            If CDec(str範囲下(0)) <> d入力値 AndAlso
                                                           CDec(str範囲下(0)) < d入力値 AndAlso
                                                           CDec(str範囲上(0)) >= d入力値 Then
                                                '以上
                                                If lst選択 Is Nothing Then
                                                    lst選択 = item
                                                Else
                                                    ' A second matching range makes the choice
                                                    ' ambiguous; the selection is cleared and the loop
                                                    ' stops, so no entry is chosen.
                                                    lst選択 = Nothing
                                                    Exit For
                                                End If
                                            End If
                                        Case 1
                                            '大きい
                                            If CDec(str範囲上(0)) <> d入力値 AndAlso
                                           CDec(str範囲下(0)) <= d入力値 AndAlso CDec(str範囲上(0)) > d入力値 Then
                                                '以上
                                                If lst選択 Is Nothing Then
                                                    lst選択 = item
                                                Else
                                                    lst選択 = Nothing
                                                    Exit For
                                                End If
                                            End If
                                        Case 0
                                            If CDec(str範囲下(0)) <= d入力値 AndAlso
                                                           CDec(str範囲上(0)) >= d入力値 Then
                                                '以上
                                                If lst選択 Is Nothing Then
                                                    lst選択 = item
                                                Else
                                                    lst選択 = Nothing
                                                    Exit For
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        Else
                            ' A non-range entry whose Disp already equals the condition cancels
                            ' any range selection and stops the scan, leaving that exact entry to
                            ' the later steps.
                            If item.Disp = str発注書比較条件 Then
                                lst選択 = Nothing
                                Exit For
                            End If
                        End If
                    Next
                    ' The chosen range entry gets the condition text as its Disp. The routine
                    ' still continues rather than returning "完了".
                    If lst選択 Is Nothing = False Then
                        lst選択.Disp = str発注書比較条件
                    End If
                End If
#End Region

#Region "ハイフンのみ3"
                If lst.Count = 1 Then
                    If lst(0).Disp = "-" Then
                        dicNet.Clear()
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        Return "完了"
                    End If
                End If
#End Region
#Region "山積"
                ' Bare bucket capacities, with or without "m3", are expanded to the full heaped
                ' and struck label, e.g. "0.28m3" becomes "山積0.28m3(平積0.2m3)". Only the exact
                ' spellings listed are recognized, so "0.8" is not expanded.
                If str条件タイトル.Contains("山積") Then
                    For Each item In lst
                        Select Case skData.skReplace(item.Disp, "m3", "")
                            Case "0.08"
                                item.Disp = "山積0.08m3(平積0.06m3)"
                            Case "0.13"
                                item.Disp = "山積0.13m3(平積0.1m3)"
                            Case "0.28"
                                item.Disp = "山積0.28m3(平積0.2m3)"
                            Case "0.45"
                                item.Disp = "山積0.45m3(平積0.35m3)"
                            Case "0.80"
                                item.Disp = "山積0.8m3(平積0.6m3)"
                        End Select
                    Next
                End If
#End Region


#Region "条件にキーワードがある時(夜間)"
                ' For these titles, the first entry is taken whose Disp contains 夜間 or 昼間 while
                ' the M900 title's pdf備考 contains the same word.
                If str条件タイトル.Contains("夜間") OrElse str条件タイトル.Contains("機械賃料") OrElse str条件タイトル.Contains("作業条件") OrElse str条件タイトル.Contains("施工条件") Then
                    For Each item In lst
                        Dim strM900PDF備考 As String = skData.PrmGet(strM900_表題, "pdf備考")
                        If (strM900PDF備考.Contains("夜間") AndAlso item.Disp.Contains("夜間")) OrElse
                                (strM900PDF備考.Contains("昼間") AndAlso item.Disp.Contains("昼間")) Then
                            dicNet.Clear()

                            dicNet.Add("PDF条件_work", gstrPDF条件_Work)

                            dicNet.Add("条件番号", intGyo_Jyoken)

                            dicNet.Add("strJyokenti", getLstオリジナル名称(item))
                            Return "完了"
                        End If

                    Next
                End If
#End Region

#Region "一般養生3行目帯条件追加"
                ' For this unit-price code only: if no entry's narrowed Disp equals the narrowed
                ' comparison condition, every entry's Name is replaced by 名称_カッコ内文字削除 applied to
                ' its Disp.
                If str単価表コード = "P1K200300100" Then
                    Dim flg一致 As Boolean = False
                    Dim str検索 As String = StrConv(str発注書比較条件, VbStrConv.Narrow)
                    For Each item In lst
                        If StrConv(item.Disp, VbStrConv.Narrow) = str検索 Then
                            flg一致 = True
                            Exit For
                        End If
                    Next
                    If flg一致 = False Then
                        For Each item In lst
                            item.Name = vm_Kensaku.名称_カッコ内文字削除(item.Disp, "")

                        Next
                    End If
                End If
#End Region

#Region "諸雑費の選択"

                ' Same rule as the Hiroshima routine's: a blank result falls through, and a choice
                ' is returned together with the work condition and the row number.
                If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then

                    Dim str諸雑費選択 As String = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)

                    If String.IsNullOrWhiteSpace(str諸雑費選択) = False Then
                        dicNet.Clear()

                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)

                        dicNet.Add("条件番号", intGyo_Jyoken)

                        dicNet.Add("strJyokenti", str諸雑費選択)
                        Return "完了"

                    End If
                End If
#End Region

#Region "文字判定$抽出"
                '①文字列完全一致

                If lst.Count = 1 Then
                    If String.IsNullOrWhiteSpace(lst(0).Disp) = False Then

                        If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then

                            ' For traffic-guard titles A and B that are not mentioned in the M900
                            ' title's PDF条件, the entry is chosen with a numeric input of "0" and
                            ' the keyword-match step is skipped.
                            If str条件タイトル = "交通誘導員A" OrElse str条件タイトル = "交通誘導員B" Then

                                If skData.PrmGet(strM900_表題, "PDF条件").Contains(str条件タイトル) = False Then
                                    dicNet.Clear()

                                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)

                                    dicNet.Add("条件番号", intGyo_Jyoken)
                                    dicNet.Add("数値入力値", "0")
                                    dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                                    Return "完了"
                                End If
                            End If

                            ' All other "#" or "*#" entries go to the Tokyo keyword-match helper,
                            ' which, unlike the Hiroshima one, receives no full-title argument.
                            Call 自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_東京都その他(strpdf条件, str条件タイトル, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件_発注者)

                        End If
                    End If
                End If
#End Region

                ' Reaching this line means no rule settled the row; lst may have been narrowed or
                ' rewritten by the steps above.
                Return "継続"
            Catch ex As Exception
                ' Logged the same way as in the Hiroshima routine; "" signals failure to the
                ' caller.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return ""

            End Try
        End Function

#End Region

    End Class
