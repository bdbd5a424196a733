' Matches items against price-table data and narrows candidate lists for automatic build-up of a
' price table, passing records around as "[改行]"-separated strings of key=value pairs read with
' skData.PrmGet. The first function maps each registered price onto exactly one price-table detail
' row using normalized name and spec keys and a fixed rule table, and returns the joined mappings
' or an empty string with _strErrorToroku set. The narrowing function parses tab-separated
' registered prices and runs ViewModel_Kensaku searches for each condition item, then writes a
' "|"-separated hit list into dicNet("result"). The remaining functions settle a candidate
' ListClass list by replacing it with one chosen entry. Each function logs an exception to the
' event log and the file log, then returns a failure value instead of throwing.
Option Explicit On
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region "Mapping:メモリマップ1 / DBアクセス"

#End Region

    ''' <summary>
    ''' 登録単価を単価表明細に引き当てる
    ''' </summary>
    ''' <param name="str単価表明細"></param>
    ''' <param name="str登録単価"></param>
    ''' <returns></returns>
    Private Function 自動積上_積上単価表_判定_登録単価(str単価表明細 As String, str登録単価 As String) As String
        自動積上_積上単価表_判定_登録単価 = Nothing

        ' These three values are declared outside both loops, so they are set once, from the first
        ' detail row with a non-blank 単価表コード, and then hold for every registered price processed
        ' afterwards.
        Dim strパラメータセンタコード As String = ""
        Dim flg多重 As Boolean = Nothing
        ' i多重 caps how many detail rows one registered price may match. It stays 1 except when the
        ' table code selects multi-hit mode, where it becomes 2.
        Dim i多重 As Integer = 1

        Try

            Dim view As New H2Classes.ViewModel.ViewModel_Kensaku
            '部分入力

            Dim Row_select As New H2Classes.Model.Row_Select_検索キーワード
            Dim strK_替 As String = ""

            ' Each registered price must resolve to an accepted number of detail rows. The
            ' accepted mappings are appended to strK_替, and any registered price that fails ends
            ' the whole search.
            Dim arr As String() = Split(str登録単価, "[改行]")
            Dim arr単価表明細 As String() = Split(str単価表明細, "[改行]")
            ' The error text is cleared first, so a message from an earlier call cannot survive a
            ' successful run.
            Me._strErrorToroku = ""

            For Each strT_National_Guideline_Master As String In arr
                Dim str名称 As String = skData.PrmGet(strT_National_Guideline_Master, "名称")
                Dim str規格 As String = skData.PrmGet(strT_National_Guideline_Master, "規格")
                Dim str単位 As String = skData.PrmGet(strT_National_Guideline_Master, "単位")
                Dim strコード As String = skData.PrmGet(strT_National_Guideline_Master, "コード")
                ' Three keys are built from the registered price: name+spec, spec+name, and name
                ' alone. Each goes through the same normalization and equivalent-keyword steps as
                ' the detail text, so plain string equality is enough to compare them.
                Dim str文字列1 As String = str名称 + " " + str規格
                str文字列1 = view.MojiSeiri_Itigenka(str文字列1)
                str文字列1 = view.set同等検索キーワード(str文字列1, Row_select)

                Dim str文字列2 As String = str規格 + " " + str名称
                str文字列2 = view.MojiSeiri_Itigenka(str文字列2)
                str文字列2 = view.set同等検索キーワード(str文字列2, Row_select)

                Dim str文字列3 As String = view.MojiSeiri_Itigenka(str名称)
                str文字列3 = view.set同等検索キーワード(str文字列3, Row_select)

                Dim hit件数 As Integer = 0
                Dim str登録単価L002 As String = ""

                For Each str明細行 As String In arr単価表明細
                    ' Only the first detail row with a non-blank 単価表コード sets the parameter code.
                    ' Every later row leaves it unchanged.
                    If String.IsNullOrWhiteSpace(strパラメータセンタコード) Then
                        strパラメータセンタコード = skData.PrmGet(str明細行, "単価表コード")

                        If Not String.IsNullOrWhiteSpace(strパラメータセンタコード) Then
                            If strパラメータセンタコード = "B2K014-D4DGD20910" Then 'かSC単価表の場合
                                flg多重 = True
                                i多重 = 2
                            End If
                        End If
                    End If

                    Dim strL002 As String = skData.PrmGet(str明細行, "L002")
                    Dim str単価表名称 As String = skData.PrmGet(str明細行, "名称")
                    Dim str単価表規格 As String = skData.PrmGet(str明細行, "規格")
                    Dim str単価表単位 As String = skData.PrmGet(str明細行, "単位")
                    Dim str単価表コード As String = skData.PrmGet(str明細行, "コード")

                    Dim str一覧条件名 As String = skData.PrmGet(str明細行, "一覧条件名")
                    ' A suffix "の一覧" is removed here, and a bare trailing "一覧" is removed further
                    ' down. Both "土工の一覧" and "土工一覧" end up as "土工".
                    Dim str一覧名称 As String = skData.PrmGet(str明細行, "一覧名称").Replace("の一覧", "")

                    Dim str単価表 As String
                    ' A detail row with an empty コード makes Substring throw, which leads to the
                    ' Catch and an empty result.
                    Dim str単価表コード左1 As String = str単価表コード.Substring(0, 1)
                    ' Rows whose code starts with H or J skip every matching rule, so they never
                    ' add a hit.
                    If str単価表コード左1 = "H" OrElse str単価表コード左1 = "J" Then
                        'スルー
                    Else
                        If str一覧名称.EndsWith("一覧") Then
                            str一覧名称 = str一覧名称.Substring(0, str一覧名称.Length - 2)
                        End If

                        str単価表 = str単価表名称 & " " & str単価表規格
                        str単価表 = view.MojiSeiri_Itigenka(str単価表)
                        str単価表 = view.set同等検索キーワード(str単価表, Row_select).Trim


                        ' Rule ①: name+spec equals the detail's name+spec. No unit check is made
                        ' here, unlike rule ②.
                        If str文字列1.Trim = str単価表.Trim Then '①品目名称＋規格=品目名称+規格	一致	　	　	×	　	50%一致 
                            hit件数 += 1


                            ' flg多重 starts as Nothing, which is False, so outside multi-hit mode
                            ' each new hit overwrites the last. In multi-hit mode a second hit is
                            ' appended after "[改行]", so it reads "L002=a;…[改行]L002=b;…".
                            If hit件数 > 1 AndAlso flg多重 <> False Then 'かｼｰｶｽの場合は多重ヒット意外に採用する

                                str登録単価L002 = str登録単価L002 & "[改行]" & "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                            Else
                                str登録単価L002 = "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード

                            End If

                        ElseIf str文字列2 = str単価表.Trim AndAlso view.単位チェック(str単価表単位, str単位) Then '②規格+品目名称=品目名称+規格	一致	　	　	×	　	100%一致
                            ' Rule ②: spec+name equals the detail's name+spec, and view.単位チェック
                            ' must also accept the two units.
                            hit件数 += 1

                            If hit件数 > 1 AndAlso flg多重 <> False Then 'かｼｰｶｽの場合は多重ヒット意外に採用する

                                str登録単価L002 = str登録単価L002 & "[改行]" & "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                            Else
                                str登録単価L002 = "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                            End If
                        ElseIf view.単位チェック(str単価表単位, str単位) OrElse
                            (str単価表単位 = "式" AndAlso str単価表コード = "D099150000011000000000" AndAlso
                            str単価表名称 = "入力単価") OrElse
                             (str単価表単位 = "式" AndAlso str単価表コード = "D099150000012000000000" AndAlso
                            str単価表名称.StartsWith("入力単価")) Then '登録単価D099150000012000000000 入力単価
                            ' Rule ③ is tried only when units agree, or for the two 式-unit 入力単価
                            ' rows. It compares the bare name with the list name, after the list
                            ' name has been normalized the same way.
                            If Not String.IsNullOrWhiteSpace(str一覧名称) Then
                                str一覧名称 = view.MojiSeiri_Itigenka(str一覧名称)
                                str一覧名称 = view.set同等検索キーワード(str一覧名称, Row_select)

                                If str文字列3.Trim = str一覧名称.Trim Then '③品目名称=一覧名称(単位一致の場合)	一致	　	　	〇	一覧でマスタリストが上がっている
                                    hit件数 += 1

                                    If hit件数 > 1 Then
                                        If flg多重 Then 'かｼｰｶｽの場合は多重ヒット意外に採用する

                                            str登録単価L002 = str登録単価L002 & "[改行]" & "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                                            ' Continue For moves to the next detail row. It skips
                                            ' the material-cost case and the rule table for this
                                            ' row.
                                            Continue For
                                        End If
                                    End If

                                    str登録単価L002 = "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                                    Continue For
                                Else


                                End If

                            End If


                            ' Special case: there is exactly one registered price and one detail
                            ' row, the parameter code starts with "B0K" and contains "-CB", the
                            ' name is 材料費, and the units agree. This is accepted as the single
                            ' hit.
                            If arr単価表明細.Length = 1 AndAlso arr.Length = 1 AndAlso
                            strパラメータセンタコード.StartsWith("B0K") AndAlso
                            strパラメータセンタコード.Contains("-CB") AndAlso
                            str名称 = "材料費" AndAlso view.単位チェック(str単価表単位, str単位) Then

                                hit件数 += 1
                                str登録単価L002 = "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード
                                ' This leaves the detail-row loop, so hit件数 ends at 1 for this
                                ' registered price.
                                Exit For 'ループを抜ける
                            End If
                            ' Each entry holds three "_"-separated parts. Part 1 must occur in the
                            ' detail key and part 2 in the registered name+spec. Part 3 filters on
                            ' 一覧条件名. For "青石_平石_方形石", a detail containing 青石 and a registered item
                            ' containing 平石 are accepted only when any 一覧条件名 contains 方形石.
                            Dim arr判定_単一表明 As String() = Split("入力_処分費_処分費[,]土_土_土[,]土_砂_土[,]桝_桝_桝[,]ｃｏ夜間_ｃｏ夜間_ｃｏ夜間[,]発泡_発泡_発泡[,]AS_AS_AS[,]仮設材損料_仮設材損料_仮設材損料[,]処分費_処分費_処分費[,]蓋_蓋_蓋[,]アンカ_アンカ_アンカ[,]青石_平石_方形石[,]グラウトミキサ_グラウトミキサ_グラウトミキサ", "[,]")
                            For Each 判定 As String In arr判定_単一表明
                                Dim 判定1 As String = Split(判定, "_")(0)
                                Dim 判定2 As String = Split(判定, "_")(1)
                                Dim 判定3 As String = Split(判定, "_")(2)


                                If str単価表.Contains(判定1) AndAlso str文字列1.Contains(判定2) Then
                                    Dim str候補 As String = "L002=" & strL002 & ";単価表明細コード=" & str単価表コード & ";登録単価単価コード=" & strコード

                                    If Not String.IsNullOrWhiteSpace(str一覧条件名) Then

                                        If Not str一覧条件名.Contains(判定3) Then
                                            str候補 = ""
                                        Else
                                            'スルー
                                        End If
                                    ElseIf String.IsNullOrWhiteSpace(str一覧条件名) AndAlso
                                    String.IsNullOrWhiteSpace(str一覧名称) Then

                                        ' This is a substring test on "土|AS|桝". When a detail row
                                        ' has neither 一覧条件名 nor 一覧名称, rule entries whose part 3 is
                                        ' 土, AS or 桝 are dropped.
                                        If "土|AS|桝".Contains(判定3) Then
                                            str候補 = ""
                                        End If
                                    End If

                                    If Not String.IsNullOrWhiteSpace(str候補) Then
                                        str登録単価L002 = str候補
                                        hit件数 += 1
                                        ' Exit For leaves only the rule-table loop. Later detail
                                        ' rows are still checked and can raise hit件数 further.
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            'スルー
                        End If
                    End If
                Next

                ' Exactly one hit is always accepted and appended to the result, separated by
                ' "[改行]".
                If hit件数 = 1 Then
                    If Not String.IsNullOrWhiteSpace(strK_替) Then
                        strK_替 = strK_替 & "[改行]"
                    End If
                    strK_替 = strK_替 & str登録単価L002
                ElseIf flg多重 AndAlso hit件数 > 1 AndAlso i多重 > 1 AndAlso hit件数 <= i多重 Then
                    If Not String.IsNullOrWhiteSpace(strK_替) Then
                        strK_替 = strK_替 & "[改行]"
                    End If
                    strK_替 = strK_替 & str登録単価L002
                Else
                    ' Any other count discards the mappings already collected and records why.
                    ' Exit For skips the remaining registered prices, so the function returns an
                    ' empty string.
                    If Not String.IsNullOrWhiteSpace(strK_替) Then
                        strK_替 = String.Empty
                    End If
                    If hit件数 = 0 Then
                        ' The message carries the registered price's code, name and spec, so the
                        ' failing item can be identified from _strErrorToroku.
                        _strErrorToroku = String.Format("登録単価引当の明細が見つからない。　{0}, {1} / {2}", strコード, str名称, str規格)
                    Else
                        _strErrorToroku = String.Format("登録単価引当の明細が複数存在。　{0}, {1} / {2}", strコード, str名称, str規格)
                    End If
                    Exit For
                End If
            Next


            Return strK_替

        Catch ex As Exception
            ' On any exception an empty string is returned, the same as a failed match.
            myEventlog.WriteEntry(
                ex.Message,
                EventLogEntryType.Warning,
                1,
                Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            '障害 
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' 絞込検索を行う場合
    ''' </summary>
    ''' <param name="dicNet"></param>
    ''' <returns></returns>
    Private Function 自動積上_積上単価表_登録単価_絞込(ByRef dicNet As Dictionary(Of String, Object)) As Boolean
        ' Returns True and a non-empty dicNet("result") only when at least one registered price
        ' survives the search for some condition item.
        Dim blnResult As Boolean = False
        Dim strキー As String = Nothing
        Dim str積上表名称 As String = Nothing
        Dim str登録単価 As String = Nothing
        Dim str結果 As String = String.Empty

        Dim dicPreM900 As New Dictionary(Of String, Object)

        Dim dic As New SkClasses.Common.Dictionary '新しいディクショナリ()

        Dim dic_条件項目 As Dictionary(Of String, Object)

        Dim str単価表名称 As String = ""
        Dim strC121_検索キーワード As String = ""
        Dim strbuf As String = ""
        Dim 自動確定情報検索 As New H2Classes.ViewModel.ViewModel_Kensaku

        Dim lmodel抽出条件対象 As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Dim lst対象一覧 As List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
        Dim dic件数 As Dictionary(Of String, Integer)
        Dim sb As System.Text.StringBuilder

        Dim dic一覧名称 As New Dictionary(Of Integer, String)

        Try
            Dim j As Integer
            Dim strM900 As String

            Dim dic_dummy As New Dictionary(Of String, Object)
            dic_dummy.Clear()

            ' Keys are trimmed before matching. Besides the two required inputs, all keys except
            ' 歩掛年月 are copied into dic_dummy, which becomes the filter settings for every search
            ' call. Some keys also set shared class fields.
            For Each kvp As KeyValuePair(Of String, Object) In dicNet
                strキー = kvp.Key.Trim

                Select Case strキー
                    Case "pdf明細一覧"
                        str積上表名称 = CStr(kvp.Value)
                        If String.IsNullOrWhiteSpace(str積上表名称) Then
                            ' This early return, like the one for 全登録単価一覧, leaves dicNet("result")
                            ' unwritten, so any value from a previous call stays in place.
                            Return False
                        End If
                    Case "全登録単価一覧"
                        str登録単価 = CStr(kvp.Value)
                        If String.IsNullOrWhiteSpace(str登録単価) Then
                            Return False
                        End If
                    Case "条件_発注者"
                        H2_SP_Yobidashi.gstr条件_発注者 = CStr(kvp.Value)

                        dic_dummy.Add(strキー, kvp.Value)

                    Case "単価表コード"

                        H2_SP_Yobidashi.gstr単価表コード = CStr(kvp.Value)
                        dic_dummy.Add(strキー, kvp.Value)
                    Case "単価表名"
                        H2_SP_Yobidashi.gstr単価表名 = CStr(kvp.Value)
                        dic_dummy.Add(strキー, kvp.Value)
                    ' 歩掛年月 is neither stored nor copied into dic_dummy.
                    Case "歩掛年月"

                    Case "パラメータセンタ設定_優先順"
                        strbuf = CStr(kvp.Value)
                        dic_dummy.Add(strキー, kvp.Value)

                    Case "M900_表題"
                        H2_SP_Yobidashi.gstrM900_表題 = CStr(kvp.Value)
                        dic_dummy.Add(strキー, kvp.Value)
                    Case Else
                        dic_dummy.Add(strキー, kvp.Value)
                End Select
            Next

            dic_条件項目 = New Dictionary(Of String, Object)

            ' dic_条件項目 is filled from the pdf明細一覧 text. Further down, only entries whose value is
            ' itself a Dictionary(Of String, Object) are used as condition items.
            dic.dicserializeReverce(0, dic_条件項目, str積上表名称)

            Dim arr登録単価 As String() = Split(str登録単価, "[改行]")

            lst対象一覧 = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model)
            lst対象一覧.Clear()

            j = 0
            For Each strT_National_Guideline_Master As String In arr登録単価
                Dim newModel As New H2Classes.Model.KensakuTaisyoMeisai_Model
                ' Registered-price fields are tab-separated: A004 is the code, A011 the name, A012
                ' the spec, A014 the unit and C014 the price. A001 is copied into both A001 and
                ' 発注者コード.
                newModel.A001 = skData.PrmGet(strT_National_Guideline_Master, "A001", vbTab)
                newModel.pdfコード = skData.PrmGet(strT_National_Guideline_Master, "A004", vbTab)
                newModel.発注者コード = newModel.A001
                newModel.A006 = skData.PrmGet(strT_National_Guideline_Master, "A006", vbTab)
                newModel.A007 = skData.PrmGet(strT_National_Guideline_Master, "A007", vbTab)
                newModel.A008 = skData.PrmGet(strT_National_Guideline_Master, "A008", vbTab)

                newModel.名称 = skData.PrmGet(strT_National_Guideline_Master, "A011", vbTab)
                newModel.pdf名称 = newModel.名称
                newModel.規格 = skData.PrmGet(strT_National_Guideline_Master, "A012", vbTab)
                newModel.pdf規格 = newModel.規格

                newModel.単位 = skData.PrmGet(strT_National_Guideline_Master, "A014", vbTab)
                newModel.pdf単位 = newModel.単位

                newModel.単位_org = newModel.単位

                ' M900 holds unit and price as key=value text, so the price can be read back later
                ' with PrmGet. For example, unit m and C014 "1200" give ";単位=m;単価=1200;".
                strM900 = String.Concat(";", "単位=", newModel.単位, ";")


                Dim str見積単価 As String = skData.PrmGet(strT_National_Guideline_Master, "C014", vbTab)
                If Decimal.TryParse(str見積単価, newModel.単価) Then
                    strM900 &= String.Concat("単価=", newModel.単価, ";")
                Else
                    ' A price that does not parse is stored as -1. M900 gets an empty "単価="
                    ' instead, so the output shows a blank price rather than -1.
                    newModel.単価 = -1D
                    strM900 &= String.Concat("単価=", ";")
                End If


                newModel.M900 = strM900
                newModel.ポイント = 0

                lst対象一覧.Add(newModel)
                j += 1
            Next

            Dim l_積上_inputdata As New List(Of ListClass)

            dic一覧名称 = New Dictionary(Of Integer, String)
            Dim dic_絞込条件表 As New Dictionary(Of String, H2Classes.Model.KensakuTaisyoMeisai_Model)

            dic_絞込条件表.Clear()

            For Each kvr As KeyValuePair(Of String, Object) In dic_条件項目
                str単価表名称 = ""
                strC121_検索キーワード = ""

                If TypeOf kvr.Value Is Dictionary(Of String, Object) Then
                    strC121_検索キーワード = CStr(dic.ValueGet(kvr.Value, "コード", ""))
                    Dim str_名称 As String = CStr(dic.ValueGet(kvr.Value, "名称", ""))
                    Dim str_規格 As String = CStr(dic.ValueGet(kvr.Value, "規格", ""))
                    Dim str_単位 As String = CStr(dic.ValueGet(kvr.Value, "単位", ""))

                    str単価表名称 = str_名称 & " " & str_規格

                    If IsNothing(lst対象一覧) = False Then
                        If lst対象一覧.Count > 0 Then

                            Dim row_Select_検索キーワード = New H2Classes.Model.Row_Select_検索キーワード With {
                            .名称_規格 = str単価表名称,
                            .コード = strC121_検索キーワード,
                            .単位 = str_単位
                        }
                            Dim strautokakutei_日付用 As String = String.Empty

                            dic一覧名称.Clear()

                            ' 階層 is reset to empty in the shared filter dictionary before each
                            ' search.
                            dic.ValueSet(dic_dummy, "階層", "")


                            ' Every condition item is searched against the full list of registered
                            ' prices, not against the hits from earlier items.
                            lmodel抽出条件対象 = 自動確定情報検索.検索キーワード解析_検索実行(lst対象一覧, row_Select_検索キーワード, strautokakutei_日付用, dic_dummy, dic一覧名称)

                            If lmodel抽出条件対象.Count > 0 Then
                                For Each kvp_検索セット As H2Classes.Model.KensakuTaisyoMeisai_Model In lmodel抽出条件対象
                                    ' A condition item without a unit accepts every hit. Otherwise
                                    ' the hit's unit must equal the item's unit exactly.
                                    If String.IsNullOrWhiteSpace(str_単位) _
                                OrElse str_単位 = kvp_検索セット.単位 Then
                                        ' Hits are keyed by A001, and the first one wins. A later
                                        ' hit with the same A001 is dropped, even when it comes
                                        ' from a different condition item.
                                        If Not dic_絞込条件表.ContainsKey(kvp_検索セット.A001) Then
                                            dic_絞込条件表.Add(kvp_検索セット.A001, kvp_検索セット)
                                        End If
                                    Else

                                    End If
                                Next
                            End If
                        End If
                    End If

                End If
            Next

            If dic_絞込条件表 IsNot Nothing AndAlso dic_絞込条件表.Count > 0 Then

                sb = New System.Text.StringBuilder

                sb.Clear()
                j = 1

                ' Rows are numbered from 1 and joined by "|". For example:
                ' "1[コード]x[名称]y[規格]z[単位]m[単価]1200[備考]|2[コード]…". The 備考 slot is always left empty.
                For Each kvp_絞込条件行 As H2Classes.Model.KensakuTaisyoMeisai_Model In dic_絞込条件表.Values
                    If sb.Length > 0 Then
                        sb.Append("|")
                    End If

                    sb.Append(j)

                    sb.Append("[コード]")
                    sb.Append(kvp_絞込条件行.pdfコード)

                    sb.Append("[名称]")
                    sb.Append(kvp_絞込条件行.名称)

                    sb.Append("[規格]")
                    sb.Append(kvp_絞込条件行.規格)

                    sb.Append("[単位]")
                    sb.Append(kvp_絞込条件行.単位)

                    sb.Append("[単価]")
                    ' The price comes back from M900, so an unparsable C014 appears as an empty
                    ' value here.
                    strキー = skData.PrmGet(kvp_絞込条件行.M900, "単価")

                    sb.Append(strキー)

                    sb.Append("[備考]")

                    j += 1
                Next


                blnResult = True

            Else

            End If

            If blnResult AndAlso sb IsNot Nothing Then
                str結果 = sb.ToString
            Else
                str結果 = String.Empty
            End If

            ' On a normal finish "result" is always written, as the empty string when nothing
            ' matched, so callers can read it without checking the key first.
            If dicNet.ContainsKey("result") Then
                dicNet("result") = str結果
            Else
                dicNet.Add("result", str結果)
            End If
        Catch ex As Exception
            ' The exception is logged, "result" is set to the empty string, and False is
            ' returned.
            myEventlog.WriteEntry(
                ex.Message,
                EventLogEntryType.Warning,
                1,
                Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            If dicNet IsNot Nothing Then dicNet("result") = String.Empty
            blnResult = False
            'ハンドル
        Finally
            ' The cleanup in Finally also runs after the early returns above. It clears the
            ' working list and builder but not dicNet.
            If dic件数 IsNot Nothing Then dic件数.Clear()
            If lst対象一覧 IsNot Nothing Then lst対象一覧.Clear()
            If sb IsNot Nothing Then sb.Clear()

        End Try

        Return blnResult

    End Function



    Private Function 自動積上_積上単価表_判定_マスタリスト1件(strpdf条件 As String, lst As List(Of ListClass), str条件_発注者 As String, str条件タイトル As String, ByRef strGakusyuvalue As String) As Boolean

        Dim str文字列 As String
        Try

            ' Only a list with exactly one candidate is examined. For any other count the function
            ' still returns True and leaves strGakusyuvalue unchanged.
            If lst.Count = 1 Then
                Dim view As New H2Classes.ViewModel.ViewModel_Kensaku
                Dim auto As New H2_SP_JyokenJIdo

                ' Only the text before the first "[改行]" of strpdf条件 is used as the item name.
                Dim str名称 As String = Split(strpdf条件, "[改行]")(0)
                With view

                    ' The orderer's condition text for this item and title is fetched and
                    ' normalized before either rule is checked.
                    str文字列 = .get発注書_条件リスト(str条件_発注者, str名称, str条件タイトル, "", H2_SP_Yobidashi.gdic設定)
                    '―――前処理１
                    str文字列 = .MojiSeiri_Itigenka(str文字列)

                    ' Rule 1: the required-text check accepts the single candidate, and its
                    ' original name becomes the learned value.
                    If view.GetHacyuJyokenValue_sub_判定_必須文字("", str文字列, str名称, lst(0).Name, lst(0).Disp, str条件タイトル) Then

                        strGakusyuvalue = getLstオリジナル名称(lst(0))

                        H2_SP_Yobidashi.gstr自動確定ログ &= vbTab & "⑨選択項目1件[,]成功"
                    End If

                    ' Rule 2: with no condition text, a title containing 選択, and a candidate whose
                    ' Disp contains 一覧, the same candidate is taken. When both rules pass, the
                    ' value is set twice and two log entries are added.
                    If String.IsNullOrWhiteSpace(str文字列) AndAlso
                    str条件タイトル.Contains("選択") AndAlso
                    lst(0).Disp.Contains("一覧") Then

                        strGakusyuvalue = getLstオリジナル名称(lst(0))

                        H2_SP_Yobidashi.gstr自動確定ログ &= vbTab & "⑨選択項目1件_一覧の確定[,]成功"
                    End If
                End With
            End If

            ' True means only that no exception occurred. Callers must look at strGakusyuvalue to
            ' see whether a value was chosen.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(
                ex.Message,
                EventLogEntryType.Warning,
                1,
                Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            '障害 
            Return False
        End Try
    End Function

    Private Function 自動積上_積上単価表判定_自動確定初期値_広島(str条件項目リスト As String, str条件_発注者 As String, str労務一括割増 As String, ByRef lst As List(Of ListClass)) As Boolean
        Try
            Dim id As Integer = 0
            ' Row n of the condition list is paired with lst(n), so lst needs at least as many
            ' entries as there are rows. If it has fewer, lst(id) throws and the function returns
            ' False.
            Dim arr As String() = Split(str条件項目リスト, "[改行]")
            For Each str条件行 As String In arr
                ' M900 is read with "[タブ]" as separator, and the "説明範囲の文字=" prefix is removed
                ' before its own keys are read.
                Dim strM900 As String = skData.skReplace(skData.PrmGet(str条件行, "M900", "[タブ]"), "説明範囲の文字=", "")
                Dim strM900_自動確定初期値 As String = skData.PrmGet(strM900, "自動確定初期値")
                Dim strM900_単位 As String = skData.PrmGet(strM900, "単位")

                Dim l As New ListClass
                l.ID = id
                l.Biko = skData.PrmSet(l.Biko, "単位=" & strM900_単位)
                ' The orderer is matched as a substring of 自動確定初期値. Because String.Contains("") is
                ' True, a blank orderer selects the first row.
                If strM900_自動確定初期値.Contains(str条件_発注者.Trim) Then
                    Dim 確定 As New List(Of ListClass)
                    確定.Add(lst(id))
                    確定(0).ID = -1
                    ' lst is replaced by a one-item list holding the chosen entry with ID -1, and
                    ' the caller receives it through ByRef.
                    lst = 確定
                    Return True
                End If
                l.ID = id

                ' The labour-surcharge match is tried only when the list has more than one row.
                ' Per row, it runs after the orderer check.
                If Split(str条件項目リスト, "[改行]").Count > 1 Then
                    Dim str労務費一括割増 As String = skData.PrmGet(strM900, "労務費一括割増")
                    If Not String.IsNullOrWhiteSpace(str労務費一括割増) Then
                        ' Full-width digits become half-width, and the values are split on "[_]".
                        ' For example, "１０[_]２０" gives "10" and "20".
                        Dim str全角 As String = StrConv(str労務費一括割増, vbNarrow)
                        Dim arr数字 As String() = Split(str全角, "[_]")
                        For Each str数字 As String In arr数字
                            ' Values are compared as strings, after checking that both are
                            ' numeric. So "20" matches "20", but "20.0" does not.
                            If IsNumeric(str数字) AndAlso IsNumeric(str労務一括割増) AndAlso str数字 = str労務一括割増 Then
                                Dim 確定 As New List(Of ListClass)
                                確定.Add(lst(id))
                                確定(0).ID = -1
                                lst = 確定
                                Return True
                            End If
                        Next
                    End If
                End If
                id += 1
            Next

            ' When no row matches, lst is returned unchanged.
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(
                ex.Message,
                EventLogEntryType.Warning,
                1,
                Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            '障害 
            Return False
        End Try
    End Function

    Private Function 自動積上_積上単価表判定_自動確定初期値_神奈川(str条件項目リスト As String, str条件_発注者 As String, str労務一括割増 As String, ByRef lst As List(Of ListClass)) As Boolean
        Try
            Dim id As Integer = 0
            ' Same row-to-lst pairing as the Hiroshima version, but only the orderer's
            ' auto-confirm value is checked. There is no labour-surcharge rule.
            Dim arr As String() = Split(str条件項目リスト, "[改行]")
            For Each str条件行 As String In arr
                Dim strM900 As String = skData.skReplace(skData.PrmGet(str条件行, "M900", "[タブ]"), "説明範囲の文字=", "")
                Dim strM900_自動確定初期値 As String = skData.PrmGet(strM900, "自動確定初期値")
                Dim strM900_単位 As String = skData.PrmGet(strM900, "単位")

                Dim l As New ListClass
                l.ID = id
                l.Biko = skData.PrmSet(l.Biko, "単位=" & strM900_単位)
                ' As above, a blank orderer matches the first row because Contains("") is True.
                If strM900_自動確定初期値.Contains(str条件_発注者.Trim) Then
                    Dim 確定 As New List(Of ListClass)
                    確定.Add(lst(id))
                    確定(0).ID = -1
                    lst = 確定
                    Return True
                End If
                l.ID = id

                id += 1
            Next

            ' False means no row matched and lst is unchanged. False is also returned after a
            ' caught exception.
            Return False
        Catch ex As Exception
            myEventlog.WriteEntry(
                ex.Message,
                EventLogEntryType.Warning,
                1,
                Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            '障害 
            Return False
        End Try
    End Function
End Class
