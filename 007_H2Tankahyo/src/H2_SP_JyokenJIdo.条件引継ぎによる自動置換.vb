' Matches conditions carried over from earlier rows and order names against master data, then
' writes the resulting prices back into price-table rows. GetHikitugiJyokenValue looks up the
' current row's condition history in a carried-over condition dictionary and returns the matched
' value, or a distance band when the title concerns distance. 条件引継ぎによる自動置換 walks the status
' categories, finds each one's price row, and applies T424 settings, either as a direct price or
' by pruning gdict421 and calling Chikan_Jiko; it reports the follow-up work through resultMode.
' The comparison helpers normalise text through MojiSeiri_Itigenka and then require every
' full-width-space-separated keyword token to appear in the target. Option Strict Off is what lets
' the untyped normalisation parameters and late-bound conversions compile.
Option Strict Off
Imports System.Windows
Imports System.Windows.Controls
Imports SkClasses.Common
Imports Dictionary = SkClasses.Common.Dictionary
Imports SkClasses.Common.SkLog
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports System.Windows.Input
Imports H2.Kiniri
Imports H2.Select
Imports H2.Common.Kihon
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Calculator

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' 現在行の根拠単価に引き継ぎ条件があれば、条件に合致する単価を取り出す
    ''' </summary>
    ''' <param name="intCurrentGyo"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="strHikitugiKey">Return 選択項目のキー値</param>
    ''' <returns></returns>
    Public Function GetHikitugiJyokenValue(ByVal intCurrentGyo As Integer, ByVal SentakuJyokenTitle As String, ByRef strHikitugiKey As String,
                                           ByVal lst As List(Of ListClass),
                                           ByVal dicHikitugiJoken As Dictionary(Of String, String),
                                           ByRef strJyoken() As String, ByRef intMaxRow_Jyoken As Integer,
                                           ByRef lstJyoken As List(Of JyokenClass),
                                           ByRef lstJyokenMeisai As List(Of Jyoken_Meisai),
                                           ByVal bln条件付合F As Boolean) As String

        Try
            ' The search goes ahead only if at least one of the two global auto settings is
            ' nonzero or the caller passes bln条件付合F True; otherwise "" means no carried-over
            ' value.
            If gintautotan = 0 AndAlso gintautotan_新規 = 0 AndAlso Not bln条件付合F Then Return ""

            ' A blank title, a negative row index, an empty dictionary, a zero gintHikitugiJyoken,
            ' or gintgakusyujoken nonzero with gintjyoukensentaku equal to 2 each end the search
            ' with "".
            If String.IsNullOrWhiteSpace(SentakuJyokenTitle) OrElse intCurrentGyo < 0 Then Return ""
            If dicHikitugiJoken Is Nothing OrElse dicHikitugiJoken.Count = 0 Then Return ""

            If gintHikitugiJyoken = 0 Then Return ""

            If gintgakusyujoken <> 0 AndAlso gintjyoukensentaku = 2 Then Return ""

            'まず履歴で一致するか？ 一致するヤツの次の値を予測する
            '（完全一致を前提とする。前方、後方、部分一致はで承知してはならない。ダメだったらフラグを立てて置かなければ）
            'そうしないと、
            '「引継ぎ単価あり」リストで全部候補に出てしまう
            Dim Select_jouken = 0
            Dim strCurrentHistory As String = ""
            Dim vm As New H2_ViewModelClass
            ' The condition history for the current row and title is fetched as one string, with
            ' the selection mode fixed at 0; the ByRef condition arrays and lists are handed
            ' straight through to the view model.
            strCurrentHistory = vm.GetSentakuJokenRireki(Select_jouken, intCurrentGyo, SentakuJyokenTitle, strJyoken, intMaxRow_Jyoken, lstJyoken, lstJyokenMeisai)

            Dim strResult As String = ""

            For Each kvp As KeyValuePair(Of String, String) In dicHikitugiJoken
                Dim strKey As String

                strKey = StrConv(StrConv(Split(kvp.Key, "(実数入力_")(0), VbStrConv.Narrow), VbStrConv.Uppercase)
                strKey = skData.skReplace(strKey, "　", "")
                strKey = skData.skReplace(strKey, " ", "")
                ' The history gets the same normalisation; repeating it on every pass leaves the
                ' result unchanged after the first.
                strCurrentHistory = StrConv(StrConv(strCurrentHistory, VbStrConv.Narrow), VbStrConv.Uppercase)
                strCurrentHistory = skData.skReplace(strCurrentHistory, "　", "")
                strCurrentHistory = skData.skReplace(strCurrentHistory, " ", "")
                ' The key must be a suffix of the history, not just appear anywhere in it. With
                ' history "土砂/10KM" and key "10KM", LastIndexOf gives 5, and 5+4 equals the length
                ' 9, so the suffix test passes.
                If strCurrentHistory.Length >= strKey.Length AndAlso strCurrentHistory.LastIndexOf(strKey) > -1 AndAlso
                    strCurrentHistory.Length = strCurrentHistory.LastIndexOf(strKey) + strKey.Length Then

                    ' The suffix must also start a segment: it is either the whole history or
                    ' follows a "/". Key "0KM" against "土砂/10KM" fails because the character
                    ' before it is "1". When the history is longer, the suffix test forces the
                    ' index to be at least 1, so Substring never gets -1.
                    If strKey.Length = strCurrentHistory.Length OrElse (strCurrentHistory.Length > strKey.Length AndAlso strCurrentHistory.Substring(strCurrentHistory.LastIndexOf(strKey) - 1, 1) = "/") Then
                        ' The first matching entry in dictionary enumeration order wins, and its
                        ' original, unnormalised key goes back through strHikitugiKey.
                        strResult = kvp.Value
                        strHikitugiKey = kvp.Key
                        Exit For
                    End If
                End If
            Next

            '最後の数字が取得できる場合は、その値からの「単価なし条件」を探す
            Dim vmKensaku As New ViewModel_Kensaku
            ' Fallback for distance titles: a numeric carried-over distance is mapped onto the
            ' candidate list's "以下"/"未満" bands.
            If String.IsNullOrWhiteSpace(strResult) AndAlso SentakuJyokenTitle.Contains("距離") Then
                For Each kvp As KeyValuePair(Of String, String) In dicHikitugiJoken
                    If kvp.Key.Contains("距離") Then
                        ' A non-numeric value under a distance key abandons the whole fallback,
                        ' not just this entry.
                        If Not IsNumeric(kvp.Value) Then Exit For

                        Dim dcm_kyori = CDec(kvp.Value)
                        For Each kvp3 In lst
                            Dim strkey As String
                            'カッコ内削除とは別に、jouken_outputメソッドがある
                            strkey = vmKensaku.名称_カッコ内文字削除(kvp3.Disp, "")
                            Dim work() As String = {""}
                            ' Each candidate's display text is stripped of bracketed parts before
                            ' its numbers are extracted into work.
                            vmKensaku.数値取り出し(strkey, work)
                            ' A candidate that does not yield exactly one numeric value stops the
                            ' scan of lst for this key and clears any result.
                            If work.Count <> 1 OrElse Not IsNumeric(work(0)) Then
                                strResult = ""
                                Exit For
                            End If
                            Dim decval = CDec(work(0))

                            ' Candidates are checked in list order. At distance 12, "10km以下" fails
                            ' (10<12) and "15km以下" is chosen. "12km未満" would not be chosen,
                            ' because 未満 needs a bound strictly above the distance.
                            If strkey.Contains("以下") AndAlso decval >= dcm_kyori Then
                                strResult = kvp3.Disp
                                Exit For
                            ElseIf strkey.Contains("未満") AndAlso decval > dcm_kyori Then
                                strResult = kvp3.Disp
                                Exit For
                            End If
                        Next
                        ' On a hit, the distance key is reported; otherwise the loop moves on to
                        ' the next key that contains "距離".
                        If Not String.IsNullOrWhiteSpace(strResult) Then
                            strHikitugiKey = kvp.Key
                            Exit For
                        End If


                    End If
                Next

            End If


            ' No direct or distance match means there is no carried-over value.
            If String.IsNullOrWhiteSpace(strResult) Then

                'gdict除外条件・先行セットから同じキーがあれば、入れればいいではないか！それをbymodeにかけて、再計算するイメージ

                Return ""
            End If

            ' A value containing "単価の選択" is treated as no value, although strHikitugiKey may
            ' already have been overwritten by the match.
            If strResult.Contains("単価の選択") Then
                Return ""
            End If

            Return strResult
        Catch ex As Exception

            ' Exceptions are logged to both the event log and the file log, and "" is returned,
            ' which callers cannot tell apart from no match.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' For each status category in Dic施工P明細, finds its price-table row and applies every T424 entry
    ''' whose A011 matches the row's standard code. Returns False only on an exception; resultMode
    ''' ends as "chikan", "再計算" or "".
    ''' </summary>
    Public Function 条件引継ぎによる自動置換(ByVal Dic施工P明細 As Dictionary(Of String, String), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal lstJyoken As List(Of JyokenClass), ByVal TabControl1 As TabControl, ByVal dgrMeisai As DataGrid, ByVal lstKisoTanka As List(Of KisoTanka), ByVal dicT424 As Dictionary(Of String, String), ByRef resultMode As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean

        Try
            Dim vm = New H2_ViewModelClass
            Dim cDicUtil As New Dictionary
            Dim chikanFlag As String = ""   '戻り値
            ' resultMode is cleared up front so that a value from an earlier call cannot leak
            ' through.
            resultMode = ""

            '施工Ｐ明細の単価から、根拠単価・付属単価を更新する。パラメータから直接ではなく、根拠単価から引き継ぐタイプ
            For Each JyoutaiKbn As KeyValuePair(Of String, String) In Dic施工P明細
                skData.PrmGet(JyoutaiKbn.Value, "CT_A001")
                '対象状態区分から施工Ｐの実体情報（定価、類似率等）を取得
                Dim tanka_schCode As String = ""   '単価を検索するための運用規格基準

                Dim indexTanka的行 As Integer = -1

                '施工Ｐ数分に対応・・状態区分（CD）→でいいのか？施工Pの区分で見るといいんじゃね？
                Dim i As Integer
                ' The first row whose M900 SPkubun equals the category key is used; later rows
                ' with the same key are ignored.
                For i = 0 To lstTankahyoMeisai.Count - 1
                    If JyoutaiKbn.Key = skData.PrmGet(lstTankahyoMeisai(i).M900, "SPkubun") Then
                        indexTanka的行 = i
                        tanka_schCode = skData.PrmGet(lstTankahyoMeisai(i).M900, "SPKijyun_Code")
                        Dim lst = vm.KisoKensaku(tanka_schCode, lstKisoTanka, "", dic設定)
                        ' The SPKijyun_Code is swapped for the master's A001 only when the master
                        ' search returns exactly one entry; otherwise the raw code is used for the
                        ' T424 comparison.
                        If lst.Count <> 1 Then Exit For

                        tanka_schCode = lst.First.A001
                        Exit For
                    End If
                Next

                ' A missing row shows a message and stops the whole category loop, so later
                ' categories are skipped, yet the method still returns True.
                If indexTanka的行 = -1 Then
                    MessageBox.Show("区分" & JyoutaiKbn.Key & "が見つかりませんでした。")
                    Exit For
                End If

                'tanka_schCode（対象状態区分の運用規格基準・・・とするもの）を使って、出力し直す。タンカ
                'これは、さんしょうのCT_A001タグのこと
                '表示単価が自動になる状態でないとダメ
                '対象状態区分に対するT424プロパティ 運用規格基準と一致するものを、gdictTankaから取得して、単価を上書き

                'T424の列A011に対する基準は設定　運用規格基準のキーワードと同じである必要がある　【土砂等運搬】
                'T424の集計対象とする単価取得する基準はA010 【覆工板設置工】　⇒　これが、T186の対象種類となっている
                '単価用の単価検索キー・・基準（A006）
                For Each kvpT424 As KeyValuePair(Of String, String) In dicT424
                    ' A010 may hold several "[区切]"-separated items. Items of the form "単価<number>"
                    ' are price overrides; every other item goes to the replacement branch.
                    Dim arrT424 = Split(skData.PrmGet(kvpT424.Value, "A010"), "[区切]")
                    'CT_A001とarr424の比較で・・・一致してるならOK
                    For Each item In arrT424
                        ' For the item "単価1500", removing "単価" leaves "1500", which is numeric, so
                        ' 1500 becomes the price when A011 matches the row's code.
                        If item.Contains("単価") AndAlso IsNumeric(skData.skReplace(item, "単価", "")) Then

                            ''土砂等運搬''の比較をｔ424の検索キーを基準にして考える（判定基準はすべて検索キーでの比較）

                            '財源等の（）内にも対応必須
                            '列A011の(財源等)を含めるものとして考える　項目A006と一致する前提
                            If vm.CompareKisoCode(skData.PrmGet(kvpT424.Value, "A011"), tanka_schCode) Then

                                '対象となる単価は？T424を使うべし
                                Dim Tanka As Decimal = CDec(skData.skReplace(item, "単価", ""))

                                'T424検索キー
                                Dim SearchKey As String = Split(skData.PrmGet(kvpT424.Value, "A011"), "[区切]")(0)
                                Dim TaniSyubetu As String = ""  'T424による更新

                                ' The master is searched with only the first "[区切]" segment of
                                ' A011, and only the first hit's 採用単価種類 is consulted.
                                Dim lst = vm.KisoKensaku(SearchKey, lstKisoTanka, "", dic設定)
                                If Not IsNothing(lst) AndAlso lst.Count > 0 Then
                                    ' For an estimate price, C014 receives the value and M014 is
                                    ' cleared; otherwise M014 carries the value as text. Either
                                    ' way the kind is remembered for the tags written below.
                                    If skData.PrmGet(lst.First.M900, "採用単価種類") = "見積単価" Then
                                        lstTankahyoMeisai(indexTanka的行).C014 = Tanka
                                        lstTankahyoMeisai(indexTanka的行).M014 = ""
                                        lstTankahyoMeisai(indexTanka的行).単価 = Tanka
                                        TaniSyubetu = "見積単価"

                                    Else
                                        lstTankahyoMeisai(indexTanka的行).M014 = Tanka.ToString
                                        lstTankahyoMeisai(indexTanka的行).単価 = Tanka
                                        TaniSyubetu = "直接単価入力"
                                    End If
                                End If


                                ' 単価 is written even when the master search finds nothing.
                                ' TaniSyubetu then stays empty: no price tag is written, and
                                ' spTanka is cleared so an older kind no longer overrides 単価.
                                lstTankahyoMeisai(indexTanka的行).単価 = Tanka
                                If TaniSyubetu <> "" Then
                                    lstTankahyoMeisai(indexTanka的行).M900 = skData.PrmSet(lstTankahyoMeisai(indexTanka的行).M900, TaniSyubetu & "=" & Tanka.ToString)
                                End If
                                ' spTanka is always rewritten, so the row's recorded price kind
                                ' follows this latest override.
                                lstTankahyoMeisai(indexTanka的行).M900 = skData.PrmSet(lstTankahyoMeisai(indexTanka的行).M900, "spTanka=" & TaniSyubetu)


                                ' The gdicGakusyu key is the trimmed full A011, replaced by the
                                ' master's A001 only when the search returns exactly one entry.
                                Dim key = skData.PrmGet(kvpT424.Value, "A011").Trim
                                Dim lst2 = vm.KisoKensaku(key, lstKisoTanka, "", dic設定)
                                If lst2.Count = 1 Then
                                    key = lst2.First.A001
                                End If

                                'gdicを再構築
                                If gdicGakusyu.ContainsKey(key) Then
                                    ' The entry is stored as "kind=price", for example
                                    ' "見積単価=1500", and replaces any earlier value under the same
                                    ' key.
                                    gdicGakusyu(key) = TaniSyubetu & "=" & Tanka.ToString
                                Else
                                    gdicGakusyu.Add(key, TaniSyubetu & "=" & Tanka.ToString)
                                End If

                                ' A companion entry "<key>_<kind>" is set to "False"; when no kind
                                ' was found, this key ends in a bare "_".
                                cDicUtil.ValueSet(gdicGakusyu, key & "_" & TaniSyubetu, "False")

                                ' resultMode tells the caller a recalculation is needed, unless a
                                ' later replacement sets "chikan".
                                resultMode = "再計算"
                            End If

                        ElseIf vm.CompareKisoCode(skData.PrmGet(kvpT424.Value, "A011"), tanka_schCode) Then

                            'A011・・・運用規格基準＞（）抽出＞T213・キーワードと一致

                            'キーの場合は、立米数量の依存があるため、立米数量を引き連れる読み替え判定とする

                            'キー名称を更新
                            Dim prevMode As String = resultMode
                            ' resultMode is cleared so that the result of Chikan_Jiko alone can be
                            ' seen; the previous mode is restored afterwards if Chikan_Jiko leaves
                            ' it empty.
                            resultMode = ""
                            Dim dict As New Dictionary(Of String, String)
                            ' The loop runs over a copy because removing entries from gdict421
                            ' while enumerating it directly would throw.
                            cDicUtil.dicCopy(dict, gdict421)
                            For Each kvp As KeyValuePair(Of String, String) In dict
                                Dim A011 = skData.PrmGet(kvp.Value, "A011")
                                Dim A012 = skData.PrmGet(kvp.Value, "A012")

                                Dim CT_A011 = skData.PrmGet(kvpT424.Value, "A011")
                                Dim CT_A010 = skData.PrmGet(kvpT424.Value, "A010")
                                ' An entry of gdict421 with the same A011 as this T424 entry but
                                ' an A012 that does not match the T424 A010 is dropped. This runs
                                ' again for every non-price item, with the same outcome.
                                If vm.CompareKisoCode(A011, CT_A011) Then
                                    If Not vm.CompareKisoCode(A012, CT_A010) Then
                                        gdict421.Remove(kvp.Key)
                                    End If
                                End If
                            Next

                            ' The replacement runs once per non-price A010 item, with that item
                            ' passed through; only a True result that sets "chikan" is remembered.
                            If vm.Chikan_Jiko(lstTankahyoMeisai, lstJyoken, indexTanka的行, TabControl1.SelectedIndex, lstKisoTanka, resultMode, dic設定, lstJyokenMeisai, item, "", "", "") Then

                                If resultMode = "chikan" Then
                                    chikanFlag = resultMode
                                End If

                            End If
                            ' If Chikan_Jiko sets no mode, the earlier "再計算" or "" is restored
                            ' instead of being lost.
                            If String.IsNullOrEmpty(resultMode) Then
                                resultMode = prevMode
                            End If
                        End If
                    Next
                Next

            Next

            ' If "chikan" appeared at any point, it overrides whatever mode the last iteration
            ' left behind.
            If Not String.IsNullOrWhiteSpace(chikanFlag) Then
                resultMode = chikanFlag
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' True only when every non-blank token of the keyword appears in both names after
    ''' normalisation; a blank keyword therefore gives True.
    ''' </summary>
    Public Function 発注と施工Ｐの比較(ByVal strA As String, ByVal strB As String, ByVal strkeyWord As String) As Boolean
        Try
            '全角・半角を統一
            strA = 名称_規格標準化_除くスペース(strA)
            ' The two names lose all spaces, so spacing differences in the names cannot block a
            ' token match.
            strB = 名称_規格標準化_除くスペース(strB)
            ' The keyword keeps its spaces because its full-width spaces are what separate it into
            ' tokens.
            strkeyWord = 名称_規格標準化(strkeyWord)

            '最初にキーワードを分解して、すべてが一致してるかどうか

            Return 名称_規格比較(strA, strB, strkeyWord)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    '発注者と地区単価の突合せ
    Public Function 発注者から土木マスターの検索(ByVal strHacyu_Name_Kikaku As String, ByVal dic地区単価 As Dictionary(Of String, String), ByRef strCode As String, ByRef strKeyWord As String) As Boolean

        Try
            ' The order name is normalised but keeps its spaces, unlike the names compared in
            ' 発注と施工Ｐの比較.
            strHacyu_Name_Kikaku = 名称_規格標準化(strHacyu_Name_Kikaku)

            Dim Kouho As String = ""
            strCode = ""
            strKeyWord = ""
            For Each kvp As KeyValuePair(Of String, String) In dic地区単価
                Dim jiku As String = 名称_規格標準化_除くスペース(skData.PrmGet(kvp.Value, "名称") & " " & skData.PrmGet(kvp.Value, "規格"))
                ' Each entry's keyword is widened and lower-cased before normalisation. strKeyWord
                ' serves as scratch space here and is reset or reassigned before the method
                ' returns.
                strKeyWord = LCase(StrConv(skData.PrmGet(kvp.Value, "キーワード"), VbStrConv.Wide))

                '同列の3つの項目を結合したものとの一致を見る
                strKeyWord = 名称_規格標準化(strKeyWord)

                ' An entry becomes a candidate when every keyword token appears in the order name;
                ' an entry with a blank keyword matches any name.
                If 名称_規格比較(strHacyu_Name_Kikaku, strKeyWord) Then

                    '複数の一致であればエラー
                    If Kouho <> "" Then
                        Kouho = Kouho & vbCrLf & skData.PrmGet(kvp.Value, "A004") & vbTab & skData.PrmGet(kvp.Value, "キーワード")
                    Else
                        ' Candidates are gathered as "A004<TAB>raw keyword" lines, so the count of
                        ' lines is the count of matches.
                        Kouho = skData.PrmGet(kvp.Value, "A004") & vbTab & skData.PrmGet(kvp.Value, "キーワード")
                    End If

                End If
            Next

            If Kouho = "" Then
                MessageBox.Show("キーワードの照合でデータが見つかりませんでした" & strHacyu_Name_Kikaku)
                strCode = ""
                strKeyWord = ""
                Return False
            End If

            ' Exactly one candidate is required; zero or several show a message and return False
            ' with both outputs cleared.
            If Split(Kouho, vbCrLf).Count > 1 Then
                MessageBox.Show("キーワードの照合で複数のデータが抽出されました" & Kouho)
                strCode = ""
                strKeyWord = ""
                Return False
            End If

            ' The single candidate's code and raw, unnormalised keyword are returned through the
            ' ByRef parameters.
            strCode = Split(Kouho, vbTab)(0)
            strKeyWord = Split(Kouho, vbTab)(1)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            MessageBox.Show("発注者から土木マスターの検索 " & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' A keyword is split on full-width spaces; tokens that are blank after trimming are skipped,
    ''' so an empty keyword returns True. A Nothing text fails only if some non-blank token exists.
    ''' </summary>
    Private Function 名称_規格比較(ByVal strA As String, ByVal strKeyWord As String) As Boolean

        Try
            For Each item In Split(strKeyWord, "　")
                If Trim(skData.skReplace(item, "　", "")) <> "" Then
                    If strA Is Nothing OrElse Not strA.Contains(item) Then Return False
                End If
            Next

            '遂に来た
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same token rule as the two-argument overload, but each token must appear in both texts; the
    ''' first token missing from either one returns False.
    ''' </summary>
    Private Function 名称_規格比較(ByVal strA As String, ByVal strB As String, ByVal strKeyWord As String) As Boolean

        Try
            For Each item In Split(strKeyWord, "　")
                If Trim(skData.skReplace(item, "　", "")) <> "" Then
                    If strA Is Nothing OrElse Not strA.Contains(item) Then Return False
                    If strB Is Nothing OrElse Not strB.Contains(item) Then Return False
                End If
            Next

            '遂に来た
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 全角統一＆スペース削除
    ''' </summary>
    ''' <param name="str文字列"></param>
    ''' <returns></returns>
    Public Function 名称_規格標準化_除くスペース(ByVal str文字列) As String
        '発注・名称　規格　の標準化を行う

        Try
            ' Normalisation comes first, then every full- and half-width space is removed; on an
            ' exception "" is returned.
            str文字列 = 名称_規格標準化(str文字列)
            str文字列 = skData.skReplace(str文字列, "　", "")
            str文字列 = skData.skReplace(str文字列, " ", "")

            Return str文字列
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function
    Public Function 名称_規格標準化(ByVal str文字列) As String
        '発注・名称　規格　の標準化を行う

        Try

            ' Normalisation is delegated entirely to MojiSeiri_Itigenka on a new
            ' ViewModel_Kensaku, with "" returned if it throws.
            Dim vm = New ViewModel_Kensaku
            str文字列 = vm.MojiSeiri_Itigenka(str文字列)

            Return str文字列
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function
End Class
