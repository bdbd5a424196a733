' Picks the condition row of an Osaka cumulative unit-price table automatically. It tries a fixed
' sequence of strategies and stops at the first one that succeeds. Each successful strategy writes
' the chosen row to dicNet under strJyokenti, usually after clearing dicNet and sometimes together
' with the reworked PDF condition text and the condition number. It then appends a numbered step
' marker to gstr自動確定ログ and returns 完了; two strategies also rewrite the shared gstrPDF条件_Work text
' first. When no strategy succeeds, the candidate list lst is narrowed in place and 継続 is
' returned, and any exception is logged and yields an empty string.
Imports SkClasses
Imports H2Classes
Imports SkClasses.WPF
Imports H2.Kihon
Imports SkClasses.Common
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region "自動積上_積上単価表_判定_大阪"
    ''' <summary>
    ''' /大阪の手順書内容で求められている道路土工の様に数値入力条件が無い為その様な単価表の物に関しては時間的制約優先判定にする
    ''' </summary>
    ''' <param name="dicNet"></param>
    ''' <param name="str条件_発注者"></param>
    ''' <param name="str条件タイトル"></param>
    ''' <param name="str歩掛年月"></param>
    ''' <param name="str条件項目リスト"></param>
    ''' <param name="str労務一括割増"></param>
    ''' <param name="str明細数量による確定"></param>
    ''' <param name="strM900_表題"></param>
    ''' <param name="str一覧のリスト"></param>
    ''' <param name="str一覧の基準"></param>
    Private Function 自動積上_積上単価表_判定_大阪(ByRef dicNet As Dictionary(Of String, Object),
                         str条件_発注者 As String,
                         str条件タイトル As String,
                         str歩掛年月 As String,
                         str条件項目リスト As String,
                         str労務一括割増 As String,
                         str明細数量による確定 As String,
                         strM900_表題 As String,
                         str一覧のリスト As String,
                         str一覧の基準 As String,
                         str一覧の指定コード As String,
                         str単価表コード As String,
                         str夜間割増引継 As String,
                         ByRef strpdf条件 As String,
                         ByRef str数値入力値 As String,
                         ByVal str発注者条件 As String,
                         ByVal str条件タイトル_全 As String,
                         ByRef strGakusyuvalue As String,
                         ByVal intGyo_Jyoken As Integer,
                         ByVal intLstCnt As Integer,
                         ByVal DicPdf明細一覧 As Dictionary(Of String, Object),
                         dicパラメータセンタ設定 As Dictionary(Of String, Object),
                         ByRef lst As List(Of ListClass),
                         ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                         str区分 As String) As String

        ' The return value tells the caller what happened: 完了 means dicNet holds the decision, 継続
        ' means the caller must keep resolving with the narrowed lst, and an empty string means an
        ' exception was logged.
        Try
            Dim myDictionary As New SkClasses.Common.Dictionary
            Dim dbKensaku As New ViewModel.ViewModel_Kensaku
            Dim dbH2JyokenJIdo As New H2_SP_JyokenJIdo

            '作業用のディクショナリの宣言と初期化**
            Dim dicSetteiSakusei As New Dictionary(Of String, Object)
            'ディクショナリの逆シリアル化_優先順(2020/10/08)
            myDictionary.dicserializeReverce(0, dicSetteiSakusei, myDictionary.ValueGet(dicNet, "パラメータセンタ設定_優先順", ""))

            '2022/07/26 条件付複合完全一致判定を追加
            Dim str条件付複合完全一致判定条件タイトル指定機能 As String = myDictionary.valueGet2(dicSetteiSakusei, "自動計上設定[,]条件付合完全一致判定条件タイトル指定機能", "")
            ' Only the first line of the shared PDF condition work text is used here, as the
            ' supplementary condition for the exact-match lookup and for the crane-spec parse
            ' further down.
            Dim strPDF条件用_分割 As String() = Split(gstrPDF条件_Work, "[改行]")
            Dim strPDF条件用_補足条件1 As String = strPDF条件用_分割(0)

            Dim str発注図書_条件リスト As String
            ' The conditional composite exact-match strategy runs only when the parameter-center
            ' priority settings configure a title-designation value for it.
            If Not String.IsNullOrWhiteSpace(str条件付複合完全一致判定条件タイトル指定機能) Then
                str発注図書_条件リスト = dbKensaku.get発注書_条件リスト(str条件_発注者, strPDF条件用_補足条件1, str条件タイトル, "", gdic設定, "")  '(2022/02/10)

                ' Records are separated by "|". The attribute definition taken from the first
                ' record is used to read the values of every record.
                Dim strRecode As String() = Split(str条件付複合完全一致判定条件タイトル指定機能, "|")

                Dim str属性定義 As String() = skData.ParameterCenter属性名配列(strRecode(0))

                For Each str属名_内親 As String In strRecode
                    Dim str属名 As String = skData.Delimita_Keyword_Nrrow(str属名_内親)
                    str属名 = skData.KeywordHenkanToKey(str属名)
                    Dim str属性値() As String = skData.ParameterCenter値取出(str属名, str属性定義)

                    ' A record is considered only when the unit-price month falls inside the
                    ' validity range stored in its attribute values.
                    If (skData.ParameterCenter値取出_有効範囲判定(str歩掛年月, str属性値)) Then
                        Dim str条件タイトル_Target As String = skData.ParameterCenter値取出(str属名, str属性定義, "条件タイトル")       '２０２１年１２月２９日'
                        ' Once a record's title matches the current title (both trimmed), this
                        ' strategy always ends the determination, either with the matching list
                        ' name or with an empty strJyokenti. It uses Add without first clearing
                        ' dicNet, so an existing strJyokenti key would raise an exception and end
                        ' in the empty-string return.
                        If Not String.IsNullOrWhiteSpace(str条件タイトル_Target) AndAlso str条件タイトル_Target.Trim = str条件タイトル.Trim Then     '２０２１年１２月２９日'
                            Dim strJyokenti3 As String
                            Dim strArray As String() = Split(str条件項目リスト, "[改行]")
                            For Each strvalue As String In strArray
                                strJyokenti3 = skData.PrmGet(strvalue, "リスト名", "[タブ]")
                                ' Each line of the condition item list is a tab-separated
                                ' parameter string. Its list name must equal the order-document
                                ' condition list exactly.
                                If strJyokenti3 = str発注図書_条件リスト Then
                                    dicNet.Add("strJyokenti", strJyokenti3)
                                    gstr自動確定ログ += vbTab & "①文字列完全一致[,]成功"
                                    Return "完了"
                                End If
                            Next
                            dicNet.Add("strJyokenti", "")
                            Return "完了"
                        End If
                    End If
                Next
            End If

            '初期値を設定(str単価表コード)
            If 自動積上_積上単価表判定_自動確定初期値_大阪(str条件項目リスト, str条件_発注者, str労務一括割増, lst) Then
                ' An initial value that begins with # or *# is a numeric-input keyword and is not
                ' accepted here; it is left for the keyword match below. Otherwise the Biko list
                ' name, converted from keyword form, is preferred over the entry's original name.
                If String.IsNullOrWhiteSpace(lst(0).Disp) OrElse (Not lst(0).Disp.Trim.StartsWith("#") AndAlso Not lst(0).Disp.Trim.StartsWith("*#")) Then
                    dicNet.Clear()
                    If Not String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) Then
                        dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))
                    Else
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                    End If
                    gstr自動確定ログ += vbTab & "②自動積上_積上単価表判定_自動確定初期値_大阪[,]成功"
                    Return "完了"
                End If
            End If

            '明細数量による確定
            str明細数量による確定 = skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "明細数量による確定"))
            ' The value tested here was just re-read from the first entry's Biko, replacing the
            ' argument passed in. This also means lst must contain at least one entry, or the
            ' index fails and the catch returns an empty string.
            If Not String.IsNullOrWhiteSpace(str明細数量による確定) Then
                Dim strMeisaijudge As String = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                dicNet.Clear()
                dicNet.Add("strJyokenti", strMeisaijudge)
                gstr自動確定ログ += vbTab & "③自動積上_積上単価表判定_明細数量による確定[,]成功"
                Return "完了"
            End If

            '条件一覧のリスト' 広域版[内空断面読み取り機能応用 118]
            If Not String.IsNullOrWhiteSpace(str一覧のリスト) Then
                ' With no designated code, the list is matched against the design-document detail
                ' items. With a designated code, it is matched against that code instead.
                If String.IsNullOrWhiteSpace(str一覧の指定コード) Then
                    Dim strListValue As String = 自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島(str一覧のリスト, str一覧の基準, DicPdf明細一覧, str条件_発注者)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", strListValue)
                    gstr自動確定ログ += vbTab & "④自動積上_条件一覧を開かずに設計書の明細と照合し計上する_広島[,]成功"
                    Return "完了"
                Else
                    Dim strListValue As String = 自動積上_条件一覧を開かず指定コードと照合し計上する(str一覧のリスト, str一覧の指定コード)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", strListValue)
                    gstr自動確定ログ += vbTab & "④_1自動積上_条件一覧を開かずに指定コードと照合し計上する[,]成功"
                    Return "完了"
                End If
            End If

            ' The miscellaneous-cost selection runs only when the parameter-center settings
            ' include 単価表機能設定. An empty result falls through to the later strategies.
            If str条件タイトル.Contains("諸雑費の選択") AndAlso dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                Dim str積上総数表号 As String = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)
                If Not String.IsNullOrWhiteSpace(str積上総数表号) Then
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", str積上総数表号)
                    gstr自動確定ログ += vbTab & "⑤自動積上_諸雑費の選択[,]成功"
                    Return "完了"
                End If
            End If

            '2022/09/26
            If str単価表コード = "B0K00231-813010-02" AndAlso StrConv(StrConv(str条件タイトル, VbStrConv.Wide), VbStrConv.Uppercase).Contains("厚メッキ") Then      '２０２０年９月１２日
                ' Text is widened and uppercased before comparing, so half-width or lowercase
                ' spellings also match. Matching entries are renamed to one fixed text so that the
                ' keyword pass below compares uniform wording.
                For Each item1 In lst
                    If StrConv(StrConv(item1.Disp, VbStrConv.Wide), VbStrConv.Uppercase).Contains("厚メッキ") Then      '２０２０年９月１２日
                        item1.Disp = "厚メッキあり"
                    End If
                Next
            End If

            '記号発注図書とマスター電卓入力キーワードの一致判定
            If lst.Count = 1 AndAlso Not String.IsNullOrWhiteSpace(lst(0).Disp) Then
                ' The keyword match is called only for a single candidate marked with # or *#. It
                ' can set strGakusyuvalue by reference, but it does not end the method.
                If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then
                    '数量による選択単価表の自動確定
                    自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_大阪(strpdf条件, str条件タイトル, str条件_発注者, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件タイトル_全)
                End If
            End If

            '<2020年4月21日時点 大阪は特定のキーワードを含む場合発注者条件をを入れ替え(リストのみ)>
            Dim str値Array As String() = Split("時間的制約,夜間作業,支柱加算,間隔保持,厚メッキ", ",")
            ' For each special keyword found in the title, the PDF condition lines that contain
            ' the keyword are resolved through the order-condition lookup. Lines without it, and
            ' keyword lines whose lookup came back blank, are kept in strPDF条件_入替.
            For Each str特別条件除 As String In str値Array
                Dim str補正条件 As String = ""
                Dim strPDF条件_入替 As String = ""

                If StrConv(StrConv(str条件タイトル, VbStrConv.Wide), VbStrConv.Uppercase).Contains(str特別条件除) Then
                    Dim strPDF条件2分割 As String() = Split(strpdf条件, "[改行]")
                    For Each str発注者条件_順 As String In strPDF条件2分割
                        If StrConv(StrConv(str発注者条件_順, VbStrConv.Wide), VbStrConv.Uppercase).Contains(StrConv(StrConv(str特別条件除, VbStrConv.Wide), VbStrConv.Uppercase)) Then    '２０２０年６月２２日 追加
                            Dim strPDF条件にこの条件Work As String = gstrPDF条件_Work
                            ' The night-work "none" wording is rewritten to the no-correction
                            ' wording before the lookup, so that it can map to the corresponding
                            ' list entry.
                            If str特別条件除 = "夜間作業" Then
                                str発注者条件_順 = skData.skReplace(str発注者条件_順, "夜間作業（２０時～６時）なし", "補正なし(通常勤務時間帯)")
                            End If

                            ' This lookup uses the global orderer, table name and title values,
                            ' not the parameters. str補正条件 is overwritten for each matching line,
                            ' so only the last keyword line's result is checked below.
                            str補正条件 = dbH2JyokenJIdo.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, str発注者条件_順, gstrM900_表題, lst, intGyo_Jyoken, intGyo_Jyoken, str条件タイトル, gdic設定, lstJyokenMeisai)       '２０２１年１１月１２日 変更　　' 2024/01/25 intGyo_Jyoken => intGyo_Jyoken, intGyo_Jyoken
                            If String.IsNullOrWhiteSpace(str補正条件) Then
                                If Not String.IsNullOrWhiteSpace(strPDF条件_入替) Then strPDF条件_入替 += "[改行]"    '２０２１年１１月１２日 変更
                                strPDF条件_入替 += str発注者条件_順
                            End If

                        Else
                            If Not String.IsNullOrWhiteSpace(strPDF条件_入替) Then strPDF条件_入替 += "[改行]"    '２０２１年１１月１２日 変更
                            strPDF条件_入替 += str発注者条件_順
                        End If
                    Next

                    ' Example: if strpdf条件 is "A[改行]夜間作業あり[改行]B" and the lookup returns a value,
                    ' gstrPDF条件_Work becomes "A[改行]B", so the resolved line is removed from the
                    ' shared text.
                    If Not String.IsNullOrWhiteSpace(str補正条件) Then

                        gstrPDF条件_Work = strPDF条件_入替

                        'add 2019年11月28日()
                        For Each itemValue1 As ListClass In lst
                            ' The matched display text is mapped back to the entry's original
                            ' name. If several entries share the text, the last one wins.
                            If itemValue1.Disp.Trim = str補正条件.Trim Then str補正条件 = getLstオリジナル名称(itemValue1)
                        Next

                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", str補正条件)
                        gstr自動確定ログ += vbTab & "⑥特定キーワードによる発注者条件順入れ替による判定[,]成功"
                        Return "完了"       '２０２１年１１月１２日 変更
                    End If
                End If
            Next

            ' The first supplementary line is parsed as "label[イコール]value" only when exactly one
            ' separator is present. Text up to the first space on each side is dropped.
            Dim strDspslash As String() = Split(strPDF条件用_補足条件1, "[イコール]")
            Dim strDisp As String = ""
            Dim strData As String = ""

            If strDspslash.Count = 2 Then
                strDisp = Split(strPDF条件用_補足条件1, "[イコール]")(0)
                ' Example: "K クローラクレーン規格[イコール]1 クローラクレーン" gives strDisp "クローラクレーン規格" and strData
                ' "クローラクレーン". A part that starts with a space (IndexOf returns 0) is not trimmed:
                ' strDisp becomes blank and strData keeps its full text.
                If strDisp.IndexOf(" ") > 0 Then
                    strDisp = strDisp.Substring(strDisp.IndexOf(" ")).Trim
                Else
                    strDisp = ""
                End If
                strData = Split(strPDF条件用_補足条件1, "[イコール]")(1)
                If strData.IndexOf(" ") > 0 Then
                    strData = strData.Substring(strData.IndexOf(" ")).Trim
                End If
            End If

            If strDisp = "クローラクレーン規格" AndAlso strData = "クローラクレーン" Then
                Dim strJyoukenti黄色 As String = ""
                ' The child-table spec check returns the learned value and also fills
                ' strJyoukenti黄色 by reference. That text is appended to the new PDF condition line
                ' below.
                strGakusyuvalue = 子単価表規格チェック(DicPdf明細一覧, str条件タイトル, strDisp, strData, "クレーン", lst, str条件_発注者, str区分, strJyoukenti黄色)

                If Not String.IsNullOrWhiteSpace(strGakusyuvalue) Then
                    'ご本番時PDF条件_workへ追記を確認する
                    Dim strPDF条件_Work_new As String = ""
                    ' The loop starts at 1, so it drops the first line of the work text, which is
                    ' the supplementary crane line just parsed, before the replacement line is
                    ' appended.
                    For i As Integer = 1 To Split(gstrPDF条件_Work, "[改行]").Count - 1
                        Dim strPDF条件_Work改行 As String = Split(gstrPDF条件_Work, "[改行]")(i)
                        If Not String.IsNullOrWhiteSpace(strPDF条件_Work_new) Then strPDF条件_Work_new += "[改行]"
                        strPDF条件_Work_new += strPDF条件_Work改行
                    Next
                    gstrPDF条件_Work = strPDF条件_Work_new '<2020年4月16日>
                    If Not String.IsNullOrWhiteSpace(gstrPDF条件_Work) Then gstrPDF条件_Work += "[改行]"
                    gstrPDF条件_Work += "Z 排ガス対策]  [イコール]  1 " & strJyoukenti黄色
                    dicNet.Clear()
                    dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                    dicNet.Add("条件番号", intGyo_Jyoken)
                    dicNet.Add("strJyokenti", strGakusyuvalue)
                    gstr自動確定ログ += vbTab & "⑦=クローラクレー規格の子孫単価表明細による判定[,]成功"
                    Return "完了"
                End If
            End If

            '②	ユーザーが全角で入力した文字数とマネピーで使用されていて単価表に搭載している実際の文字数が異なるため文字数を併合し丸める。
            '③	ユーザーのPDF条件項目は「2m3」で単価表に搭載済みの条件項目は「2 m3」空白により一致とならない。
            '④	型式(規格)をユーザーは揚程の数値から精査してしないと条件イテム数と単価表の搭載単価条件イテム数が合わないと数値不一致となっている。

            '工事用水中ポンプ規格の選択=ユーザーは数値精査による単価表を選択するのではなく「型式」よる名称で選択している為この違いを統合する。
            'ただし条件イテム数がユーザーと単価表で一致する為「規格」条件による選択確定でこの条件を削除している今後その旨基幹事項へ伝える必要有り(ここでは黄色文字を変換したり、詳細設定のオン、オフに関係なく型式から精査された単価表を自動選択させる)
            If StrConv(str条件タイトル, VbStrConv.Wide) = "工事用水中ポンプ規格の選択" Then
                ' Only detail items that are dictionaries and whose spec contains 全揚程 are
                ' considered. Both sides are normalised by the same character-cleanup routine
                ' before the containment test.
                For Each pair1 In DicPdf明細一覧
                    Dim str明細値 As String = ""
                    If TypeOf pair1.Value Is Dictionary(Of String, Object) Then
                        str明細値 = myDictionary.ValueGet(pair1.Value, "規格", "")
                    End If
                    If str明細値.Contains("全揚程") Then
                        str明細値 = dbKensaku.GetHacyuJyokenValue_MojiSeiri(str明細値)
                        For Each itemValue1 In lst
                            Dim strList値 As String = dbKensaku.GetHacyuJyokenValue_MojiSeiri(itemValue1.Disp)
                            ' The first list entry whose normalised text is contained in a detail
                            ' spec wins, and the search stops there.
                            If str明細値.Contains(strList値) Then
                                dicNet.Clear()
                                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                                dicNet.Add("条件番号", intGyo_Jyoken)
                                dicNet.Add("strJyokenti", getLstオリジナル名称(itemValue1))
                                gstr自動確定ログ += vbTab & "⑧=工事用水中ポンプ規格の選択条件タイトル時の判定[,]成功"
                                Return "完了"
                            End If
                        Next
                    End If
                Next
            End If

            ' The sub-check filters lst in place. A false result empties lst entirely, which
            ' leaves the caller no candidates after 継続.
            If Not 自動積上_積上単価表_判定_大阪_sub(str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) Then
                lst.Clear()
            Else
                ' When filtering reduced the original intLstCnt candidates to exactly one, that
                ' entry's original name is recorded as the learned value.
                If intLstCnt > lst.Count AndAlso lst.Count = 1 Then
                    gstr自動確定ログ += vbTab & "⑩=自動積上_積上単価表_判定_大阪_sub　夜間割増無し[,]成功"
                    strGakusyuvalue = getLstオリジナル名称(lst(0))
                End If
            End If

            ' Final fallback: a single remaining candidate that still has no learned value goes to
            ' the one-item master-list check, which can fill strGakusyuvalue.
            If String.IsNullOrWhiteSpace(strGakusyuvalue) AndAlso lst.Count = 1 Then
                自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
            End If

            Return "継続"
        Catch ex As Exception
            ' The error is written to both the event log and the file log as a warning, and
            ' control falls through to the empty-string return.
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
        Return ""
    End Function
#End Region

End Class
