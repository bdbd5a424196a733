' Picks, for one condition title of a unit-price table, which list entry to select automatically
' from the order document's value, trying a fixed sequence of rules and stopping at the first that
' succeeds. A successful rule fills dicNet with the chosen entry under "strJyokenti" (most rules
' also add the working PDF condition and row number) and returns "完了". If no rule decides, the
' function returns "継続", and any exception is logged and yields an empty string. Along the way it
' rewrites shared state: the Disp and Name of items in lst, the ByRef strpdf条件 and the class-wide
' gstrPDF条件_Work, so later rules and the caller see the normalised values.
Option Strict Off
Imports System.Text.RegularExpressions
Imports H2.Tankahyo.H2_SP_Yobidashi_Statistics
Imports H2.Tankahyo.H2_SP_Yobidashi_TANKA
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF.Calculator
Imports System.Text.RegularExpressions.Regex
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    ''' <summary>
    ''' The rules run in this order: a title-specific list-name match from parameter-centre
    ''' settings, the labour lump-sum premium default, lone "-" entries, numeric range matching, the
    ''' night-work helpers, day/night keywords, miscellaneous-cost selection and finally "#"
    ''' calculator entries.
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_東京都水道(ByRef dicNet As Dictionary(Of String, Object), str条件_発注者 As String, str条件タイトル As String, str歩掛年月 As String,
                                     str条件項目リスト As String, ByVal str労務一括割増 As String, str明細数量による確定 As String, ByVal strM900_表題 As String, ByVal str一覧のリスト As String, str一覧の基準 As String, str単価表コード As String, str夜間割増引継 As String, ByRef strpdf条件 As String, ByRef str数値入力値 As String,
                                     ByVal str発注者条件 As String,
                                     ByVal str条件タイトル_全 As String, ByRef strGakusyuvalue As String, intGyo_Jyoken As Integer,
                                     ByVal intLstCnt As Integer,
                                     ByVal DicPdf明細一覧 As Dictionary(Of String, Object), dicパラメータセンタ設定 As Dictionary(Of String, Object), str週休補正区分 As String, ByRef lst As List(Of ListClass)) As String
        Dim stropr As String = ""
        Dim intResult As Integer = 0
        Dim bln夜間条件検索ダイアログ表示判定 As Boolean = Nothing
        ' Stays Nothing unless a night-work helper below fills it; only a non-blank value is
        ' accepted as a selection.
        Dim Captionjyokensyo As String = Nothing
        Dim idxLst As Integer = -1
        Try
            Dim d As New SkClasses.Common.Dictionary
            Dim D_Kensaku As New ViewModel_Kensaku

            ' Only the first [改行]-separated line of the working PDF condition is used to look up
            ' the order document's value, and stri発注書の値 is what all later matching compares
            ' against.
            Dim strJyokenti As String = Split(gstrPDF条件_Work, "[改行]")(0)

            Dim stri発注書の値 As String = D_Kensaku.get発注書_条件リスト(str条件_発注者, strJyokenti, str条件タイトル, "", gdic設定)

            Dim DicNet_Jyokenti2 As New Dictionary(Of String, Object)

            ' The priority-ordered parameter-centre settings arrive serialised inside dicNet and
            ' are expanded into a separate dictionary, so dicNet is not touched yet.
            d.dicserializeReverce(0, DicNet_Jyokenti2, d.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))

            Dim PRM自動確定_条件付完全一致_条件タイトル As String = d.valueGet2(DicNet_Jyokenti2, "自動計上設定[,]条件付合完全一致判定条件タイトル指定機能")

            ' The setting is a "|"-separated list whose first entry also supplies the attribute
            ' names used to read every entry.
            If Not String.IsNullOrWhiteSpace(PRM自動確定_条件付完全一致_条件タイトル) Then
                Dim strs = Split(PRM自動確定_条件付完全一致_条件タイトル, "|")

                Dim 優先順位 = skData.ParameterCenter属性名配列(strs(0))

                ' Each entry is narrowed and converted to key form, then skipped unless its
                ' validity range covers str歩掛年月.
                For Each strList In strs
                    strList = skData.Delimita_Keyword_Nrrow(strList)
                    strList = skData.KeywordHenkanToKey(strList)

                    Dim d_優先順位 = skData.ParameterCenter値取出(strList, 優先順位)
                    If Not skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, d_優先順位) Then Continue For

                    Dim str条件タイトル_包含 = skData.ParameterCenter値取出(strList, 優先順位, "条件タイトル")
                    If Not String.IsNullOrWhiteSpace(str条件タイトル_包含) Then
                        ' Once the title matches, the rule is final: the first 条件項目リスト line whose
                        ' リスト名 equals the order value is selected, and if none does, an empty
                        ' selection is still recorded and no later rule runs.
                        If str条件タイトル_包含.Trim = str条件タイトル.Trim Then
                            Dim 条件項目リスト = Split(str条件項目リスト, "[改行]")
                            For Each str文字 In 条件項目リスト
                                Dim strリスト名 = skData.PrmGet(str文字, "リスト名", "[タブ]")
                                If strリスト名 = stri発注書の値 Then
                                    dicNet.Add("strJyokenti", strリスト名)
                                    Return "完了"
                                End If
                            Next
                            dicNet.Add("strJyokenti", "")
                            Return "完了"
                        End If
                    End If
                Next
            End If

            ' Applies only when the first entry is not a "#" or "*#" calculator entry, since those
            ' are left to the last rule.
            If 自動積上_積上単価表判定_自動確定初期値_労務費一括割増(str条件項目リスト, str条件_発注者, str労務一括割増, lst) Then
                If String.IsNullOrWhiteSpace(lst(0).Disp) OrElse Not (lst(0).Disp.Trim.StartsWith("#") OrElse lst(0).Disp.Trim.StartsWith("*#")) Then
                    dicNet.Clear()

                    ' The リスト名 carried in Biko, converted to key form, is preferred; Name is the
                    ' fallback when Biko has none.
                    Dim strリスト名 = skData.PrmGet(lst(0).Biko, "リスト名")
                    If Not String.IsNullOrWhiteSpace(strリスト名) Then
                        dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(strリスト名))
                    Else
                        dicNet.Add("strJyokenti", lst(0).Name)
                    End If
                    gstr自動確定ログ &= (vbTab & "②自動積上_積上単価表判定_自動確定初期値_労務費一括割増[,]成功")

                    Return "完了"
                End If
            End If

            ' Half-width "ﾄﾗｯｸﾚｰﾝ" is normalised to "ﾄﾗｯｸｸﾚｰﾝ" in the PDF condition and in every
            ' entry's Disp so both sides use one spelling; only the working copy receives the
            ' normalised condition, while strpdf条件 keeps its text.
            Dim str条件 = skData.skReplace(strpdf条件, "ﾄﾗｯｸﾚｰﾝ", "ﾄﾗｯｸｸﾚｰﾝ")

            For Each stu条件 As ListClass In lst
                stu条件.Disp = skData.skReplace(stu条件.Disp, "ﾄﾗｯｸﾚｰﾝ", "ﾄﾗｯｸｸﾚｰﾝ")
            Next
            gstrPDF条件_Work = str条件

            ' A condition led by the pavement-thickness auto-judgement line keeps that line only
            ' when the order value starts with it and some entry carries it; otherwise the first
            ' line is dropped from strpdf条件 (seen by the caller through ByRef) and from the
            ' working copy.
            If strpdf条件.StartsWith("既設舗装厚さによる自動判定") Then

                Dim bln = False
                For Each stu条件 As ListClass In lst
                    If stri発注書の値.StartsWith("既設舗装厚さによる自動判定") Then
                        If stu条件.Name = stri発注書の値 OrElse stu条件.Name.StartsWith("既設舗装厚さによる自動判定") Then
                            bln = True
                        End If
                    End If
                Next
                If Not bln Then
                    Dim strpdf条件2 = ""
                    ' Rebuilds from index 1, e.g. "既設舗装厚さによる自動判定[改行]A[改行]B" becomes "A[改行]B"; a
                    ' single-line condition becomes empty.
                    For ii = 1 To Split(strpdf条件, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strpdf条件2) Then
                            strpdf条件2 &= ("[改行]")
                        End If
                        strpdf条件2 &= Split(strpdf条件, "[改行]")(ii)
                    Next
                    strpdf条件 = strpdf条件2
                    gstrPDF条件_Work = strpdf条件
                End If
            End If

            ' A lone "-" entry (after narrowing and trimming) needs no matching and is selected at
            ' once under its original name; the next check does the same when both the entry and
            ' the title contain "--".
            If lst.Count = 1 AndAlso StrConv(lst(0).Disp, VbStrConv.Narrow).Trim = "-" Then
                dicNet.Clear()
                dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                Return "完了"
            End If
            If lst.Count = 1 AndAlso StrConv(lst(0).Disp, VbStrConv.Narrow).Contains("--") AndAlso StrConv(str条件タイトル, VbStrConv.Narrow).Contains("--") Then
                dicNet.Clear()
                dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                Return "完了"
            End If

            Dim strSuchi As String() = {}
            ' The numeric rule below applies only when exactly one number can be extracted from
            ' the order value.
            D_Kensaku.GetHacyuJyokenValue_数値取り出し(stri発注書の値, strSuchi)

            'marketから取り出した数値が抽出項目に含まれているか
            If strSuchi.Count = 1 AndAlso IsNumeric(strSuchi(0)) Then
                Dim sti発注書から取り出した数値 As Decimal = CDec(strSuchi(0))

                ' intResult encodes the bound direction: -1 for "below" wording, 1 for "above"
                ' wording, 0 for a bare number, and -2 when both kinds occur, which no case below
                ' handles, so no entry is hit.
                If Regex.IsMatch(stri発注書の値, "以下|より小|より少|より狭|未満") Then
                    intResult = -1
                    If Regex.IsMatch(stri発注書の値, "以上|より大|より多|より広|超") Then
                        intResult = -2
                    End If
                ElseIf Regex.IsMatch(stri発注書の値, "以上|より大|より多|より広|超") Then
                    intResult = 1
                End If

                Dim stuHit As ListClass = Nothing
                For Each stu条件 As ListClass In lst

                    ' Only entries of the form "a～b" (half-width ~ normalised first) with one
                    ' number on each side take part.
                    Dim strStu条件 As String = skData.skReplace(stu条件.Disp, "~", "～")

                    If strStu条件.Contains("～") AndAlso Split(strStu条件, "～").Count = 2 Then
                        Dim strSuchi1 As String() = {}
                        D_Kensaku.GetHacyuJyokenValue_数値取り出し(Split(strStu条件, "～")(0), strSuchi1)
                        Dim strSuchi2 As String() = {}
                        D_Kensaku.GetHacyuJyokenValue_数値取り出し(Split(strStu条件, "～")(1), strSuchi2)

                        If strSuchi1.Count = 1 AndAlso IsNumeric(strSuchi1(0)) AndAlso strSuchi2.Count = 1 AndAlso IsNumeric(strSuchi2(0)) Then
                            Select Case intResult
                                Case -1 '以下
                                    ' With v from the order value, a "below" bound hits when a < v
                                    ' <= b; e.g. v=10 "以下" hits "5～10" but not "10～20", since a >=
                                    ' v excludes it.
                                    If CDec(strSuchi1(0)) = sti発注書から取り出した数値 OrElse CDec(strSuchi1(0)) >= sti発注書から取り出した数値 OrElse CDec(strSuchi2(0)) < sti発注書から取り出した数値 Then
                                    Else
                                        ' Hits must be unique: a second hit clears stuHit and
                                        ' stops the scan, so ambiguous ranges lead to no rewrite.
                                        If stuHit Is Nothing Then
                                            stuHit = stu条件
                                        Else
                                            stuHit = Nothing
                                            Exit For
                                        End If
                                    End If
                                Case 1 '以上
                                    ' An "above" bound hits when a <= v < b; e.g. v=10 "以上" hits
                                    ' "10～20" but not "5～10", because b <= v excludes it.
                                    If CDec(strSuchi2(0)) = sti発注書から取り出した数値 OrElse CDec(strSuchi1(0)) > sti発注書から取り出した数値 OrElse CDec(strSuchi2(0)) <= sti発注書から取り出した数値 Then
                                    Else
                                        If stuHit Is Nothing Then
                                            stuHit = stu条件
                                        Else
                                            stuHit = Nothing
                                            Exit For
                                        End If
                                    End If
                                Case 0 '直下
                                    ' A bare number hits any range containing it inclusively, e.g.
                                    ' 10 hits both "5～10" and "10～20", which then cancel each
                                    ' other as a duplicate hit.
                                    If CDec(strSuchi1(0)) <= sti発注書から取り出した数値 AndAlso CDec(strSuchi2(0)) >= sti発注書から取り出した数値 Then
                                        If stuHit Is Nothing Then
                                            stuHit = stu条件
                                        Else
                                            stuHit = Nothing
                                            Exit For
                                        End If
                                    End If
                            End Select
                        End If

                    ElseIf stu条件.Disp = stri発注書の値 Then
                        ' An entry whose Disp already equals the order value wins over ranges: any
                        ' earlier hit is dropped and the scan ends, leaving every Disp untouched.
                        stuHit = Nothing
                        Exit For
                    End If
                Next

                If stuHit IsNot Nothing Then
                    ' The unique hit's Disp is replaced by the order value so that the entry now
                    ' matches that value exactly.
                    stuHit.Disp = stri発注書の値
                End If

            End If

            ' Unlike the earlier check, this one compares Disp without narrowing or trimming.
            If lst.Count = 1 AndAlso lst(0).Disp = "-" Then
                dicNet.Clear()
                dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                Return "完了"
            End If
            ' Bare sizes are expanded to the full label; e.g. Disp "0.13m3" loses "m3", becomes
            ' "0.13" and is rewritten to "山積0.13m3(平積0.1m3)". Strings other than the five listed
            ' stay unchanged.
            If str条件タイトル.Contains("山積") Then
                For Each stu条件 As ListClass In lst
                    Dim strStu条件 As String = skData.skReplace(stu条件.Disp, "m3", "")
                    Select Case strStu条件
                        Case "0.08"
                            stu条件.Disp = "山積0.08m3(平積0.06m3)"
                        Case "0.13"
                            stu条件.Disp = "山積0.13m3(平積0.1m3)"
                        Case "0.28"
                            stu条件.Disp = "山積0.28m3(平積0.2m3)"
                        Case "0.45"
                            stu条件.Disp = "山積0.45m3(平積0.35m3)"
                        Case "0.80"
                            stu条件.Disp = "山積0.8m3(平積0.6m3)"
                    End Select
                Next
            End If

            If str条件タイトル.Contains("夜間作業") AndAlso (str条件タイトル.Contains("補正") OrElse str条件タイトル.Contains("有無")) Then
                ' The entry list is stored on the instance before the night-work helper runs. Its
                ' result counts only when it returns True and also supplies a non-blank caption;
                ' otherwise the function falls through to the remaining rules.
                Me.条件_追加_new = lst

                bln夜間条件検索ダイアログ表示判定 = 自動積上_積上単価表判定_東京都局別注夜間条件判定(stropr, dicNet, Captionjyokensyo, str条件タイトル, str条件, strpdf条件, str単価表コード,
                                                                             dicパラメータセンタ設定, str条件_発注者,
                                                               str歩掛年月)

                If bln夜間条件検索ダイアログ表示判定 AndAlso Not (String.IsNullOrWhiteSpace(Captionjyokensyo)) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", Captionjyokensyo)
                    Return "完了"
                End If

            ElseIf str条件タイトル.Contains("夜間割増") AndAlso (str条件タイトル.Contains("選択") OrElse str条件タイトル.Contains("有無")) Then
                Me.条件_追加_new = lst
                ' Same acceptance rule as the night-work branch, using the night-premium helper,
                ' which is not given the ordering party.
                bln夜間条件検索ダイアログ表示判定 = 自動積上_積上単価表判定_東京都局別注夜割夜間割増(stropr, dicNet, Captionjyokensyo, str条件タイトル, str条件, strpdf条件, str単価表コード,
                                                                    dicパラメータセンタ設定, str歩掛年月)

                If bln夜間条件検索ダイアログ表示判定 AndAlso Not (String.IsNullOrWhiteSpace(Captionjyokensyo)) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", Captionjyokensyo)
                    Return "完了"
                End If

            ElseIf Not str条件タイトル.Contains("賃料補正") AndAlso (str条件タイトル.Contains("夜間") OrElse str条件タイトル.Contains("機械賃料") OrElse
                    str条件タイトル.Contains("作業条件") OrElse str条件タイトル.Contains("施工条件")) Then
                ' Remaining night, machine-rental and work or construction-condition titles
                ' (rental correction excluded) take the first entry sharing "夜間" or "昼間" with the
                ' pdf備考 of the M900 title; if none shares either word, nothing is selected here.
                For Each stu条件 As ListClass In lst
                    Dim str条件_M900 As String = skData.PrmGet(strM900_表題, "pdf備考")
                    If (str条件_M900.Contains("夜間") AndAlso stu条件.Disp.Contains("夜間")) OrElse
                       (str条件_M900.Contains("昼間") AndAlso stu条件.Disp.Contains("昼間")) Then
                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", getLstオリジナル名称(stu条件))
                        Return "完了"
                    End If
                Next
            End If

            ' For this one table code the parenthesised text is stripped from each Disp and Name
            ' is overwritten with it, so Name and Disp end up identical.
            If str単価表コード = "P1K200300100" Then
                For Each st条件 As ListClass In lst
                    st条件.Disp = D_Kensaku.名称_カッコ内文字削除(st条件.Disp, "")
                    st条件.Name = st条件.Disp
                Next
            End If

            ' Runs only when the parameter-centre settings include "単価表機能設定"; a blank result from
            ' the helper means no decision and the function goes on.
            If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                Dim symJyokenti = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)

                If Not String.IsNullOrWhiteSpace(symJyokenti) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", symJyokenti)
                    Return "完了"
                End If
            End If

            ' The last rule covers a single calculator entry marked "#" or "*#".
            If lst.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(lst(0).Disp) AndAlso (lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#")) Then
                ' Traffic-guard titles not mentioned in the M900 PDF条件 are selected outright with
                ' a numeric input of "0".
                If str条件タイトル = "交通誘導員A" OrElse str条件タイトル = "交通誘導員B" Then
                    Dim strBiko As String = skData.PrmGet(strM900_表題, "PDF条件")
                    If Not strBiko.Contains(str条件タイトル) Then
                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("数値入力値", "0")
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        Return "完了"
                    End If

                End If
                自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_東京都その他(strpdf条件, str条件タイトル, str数値入力値, lst,
                              strGakusyuvalue,
                              str発注者条件, str条件_発注者)
            End If

            ' "継続" tells the caller that no rule here decided a selection.
            Return "継続"
        Catch ex As Exception
            ' Errors go as warnings with event id 1 to both the event log and the file log, and
            ' the empty return keeps failure distinct from "完了" and "継続".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return ""
        End Try

    End Function

End Class
