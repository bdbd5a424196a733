' Resolves a base unit-price record for each key in dicCode and replaces the dictionary's contents
' with a tab-separated parameter string per key. Each code goes through svm.CodeOkikae and
' svm.KisoKensaku. If nothing is found, the standard code from dicCode_Kijyun is tried, and a
' single distinct A001 must remain. The record supplies names, units and a default comparison
' price. When lstTankahyoMeisai has rows, the row whose SPKubun equals the key overrides that
' price through Cal_M014 according to its spTanka mode. Tire-wear settings may then rewrite
' dicAtaiKijyun. dicAtaiTiku, dicMitumoritnkaOrg and dicAtaiKijyun are updated in place and read
' back when each result string is built.
Option Explicit On
Imports SkClasses.Common
Imports SkClasses.WPF
Imports H2Classes.ViewModel.Service
Imports SkClasses.WPF.Calculator
Imports SkClasses.Common.SkLog
Imports System.Windows
Imports H2CommonClassLibrary

Partial Public Class H2_SP_Keisan

#Region "▼基礎単価"
    ''' <summary>
    ''' Preconditions: dicAtaiKijyun must hold every processed key, plus key &amp; "_org1" whenever
    ''' a tire class is detected. dic設定 must hold "歩掛年月" and "タイヤ損耗費自動設定機能使用フラグ". dicCode_Kijyun
    ''' must hold a key whenever the first search fails. A missing entry throws and is handled by
    ''' the Catch below.
    ''' </summary>
    Private Sub GetKisoTanka_New(ByRef dicCode As Dictionary(Of String, String),
                             dicCode_Kijyun As Dictionary(Of String, String),
                             ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                             ByRef dicAtaiTiku As Dictionary(Of String, Decimal),
                             ByRef lstKisoTanka As List(Of KisoTanka), lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                             ByRef dicMitumoritnkaOrg As Dictionary(Of String, Decimal),
                             dicHosei As Dictionary(Of String, Decimal),
                             dic設定 As Dictionary(Of String, Object))
        ' dicCode is only replaced after the loop completes, so any exception leaves the caller's
        ' dicCode as it was. dicAtaiTiku and dicMitumoritnkaOrg may already hold entries written
        ' for earlier keys.
        Try
            ' Collects the result string per key. Keys skipped below (blank code, no hit,
            ' ambiguous hit) get no entry and so disappear from dicCode after the swap.
            Dim dicCode_Ret As New Dictionary(Of String, String)

            Dim svm As New H2_ViewModelClass

            ' item.Key identifies the cost slot used in every dictionary. item.Value is the code
            ' to look up and stays unchanged, while the local variable code may be rewritten.
            For Each item In dicCode
                Dim code As String = item.Value
                If Trim(code) = "" Then Continue For

                Dim obj As IEnumerable(Of KisoTanka)
                Dim M900 As String = ""

                ' Searches gdict421 for an entry whose A012 field equals the code. A found entry
                ' with an empty A011 stops the scan. The search result made here is always
                ' overwritten by the KisoKensaku call after CodeOkikae below.
                For Each kvp In H2_SP_Yobidashi.gdict421
                    'T0EA_M900(対応ID)=T41_モデル情報 M900対応ID
                    If skData.PrmGet(kvp.Value, "A012", vbTab) = code Then
                        If skData.PrmGet(kvp.Value, "A011", vbTab) = "" Then
                            Exit For
                        End If
                        obj = svm.KisoKensaku(skData.PrmGet(kvp.Value, "A011", vbTab), lstKisoTanka, M900, dic設定)
                        code = skData.PrmGet(kvp.Value, "A012", vbTab)
                        Exit For
                    End If
                Next

                ' The code is normalised through the gdicT041 table before searching. The message
                ' below therefore shows the converted code, not item.Value.
                code = svm.CodeOkikae(H2_SP_Yobidashi.gdicT041, code)
                obj = svm.KisoKensaku(code, lstKisoTanka, M900, dic設定)

                ' Fallback: when the converted code finds nothing and the entry differs from its
                ' standard code in dicCode_Kijyun, the standard code is converted and searched
                ' instead. If that also fails, the key is skipped after a message.
                If obj.Count = 0 Then
                    'dicCode Org(1)のコードで検索してみる
                    If item.Value <> dicCode_Kijyun(item.Key) Then
                        code = svm.CodeOkikae(H2_SP_Yobidashi.gdicT041, dicCode_Kijyun(item.Key))
                        obj = svm.KisoKensaku(code, lstKisoTanka, M900, dic設定)
                    End If

                    If obj.Count = 0 Then
                        'コードの存在チェックでエラーにしているので、エラーだよ
                        MessageBox.Show("基礎単価の取得に失敗しました。getkisotanka⇒" & code)
                        Continue For
                    End If
                End If

                ' Default M010, M011 and M013 values from the master record. They are replaced by
                ' the matching meisai row's converted values when a code-matched row is found
                ' below.
                Dim M010 As String = obj.First.M010
                Dim M011 As String = obj.First.M011
                Dim M013 As String = obj.First.M013
                Dim M014 As String = obj.First.M014

                ' Seeds the comparison price with the master 比較単価 only when the caller has not
                ' supplied one. Later branches overwrite it by indexer, which relies on this entry
                ' existing.
                If dicAtaiTiku.ContainsKey(item.Key) = False Then
                    dicAtaiTiku.Add(item.Key, obj.First.比較単価)
                Else
                End If

                ' Stays empty unless a meisai row is used. The empty state is tested further down
                ' to decide between the master M900 and the enriched copy.
                Dim M900Save As String = ""

                ' Repeats the search with the final code so the uniqueness check runs on the exact
                ' set that will be used.
                obj = svm.KisoKensaku(code, lstKisoTanka, M900, dic設定)
                Dim flget As Boolean = True
                ' Several hits are accepted only if they all share the first hit's A001. For
                ' example, hits with A001 values X, X, Y set flget to False and the key is
                ' skipped.
                If obj.Count > 1 Then
                    Dim mydata As String = obj.First.A001
                    For Each dataitem In obj
                        If dataitem.A001 <> mydata Then
                            flget = False
                            Exit For
                        End If
                    Next
                End If

                If obj.Count = 0 OrElse flget = False Then
                    MessageBox.Show("コード" & code & "が見つかりません。(GetKisoTanka)件数⇒" & obj.Count)
                Else
                    ' Marks the code as exempt from the long-term rent discount. In the exempt
                    ' case, Cal_M014 is fed the master record's C014 (mygetlist.C014) instead of
                    ' the meisai row's C014.
                    Dim flgTokubetu As Boolean = False

                    Dim mygetlist As KisoTanka = obj.First

                    Dim c2 As String = ""
                    '賃料長期割引なしコード対応
                    If dic設定.ContainsKey("賃料長期割引なしコード") AndAlso dic設定("賃料長期割引なしコード").ToString.Contains("なし") Then
                        ' Microsoft.VisualBasic Split treats "[,]" as one literal delimiter. For
                        ' example, "なしX1[,]なしX2" yields "なしX1" and "なしX2", and Substring(2) strips
                        ' the two-character なし prefix to leave X1. Both sides are then passed
                        ' through svm.コード_先頭3バイト削除 before comparison.
                        For Each ksplst In Split(dic設定("賃料長期割引なしコード").ToString, "[,]")
                            If String.IsNullOrWhiteSpace(ksplst) = False AndAlso ksplst.StartsWith("なし") Then
                                c2 = ksplst.Substring(2)
                                If svm.コード_先頭3バイト削除(c2) = svm.コード_先頭3バイト削除(code) Then
                                    flgTokubetu = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' M014 is cleared so that only a meisai row can supply it. If no row matches,
                    ' the result string carries an empty M014.
                    If lstTankahyoMeisai.Count > 0 Then
                        M014 = ""
                        For Each tr As Tankahyou_Meisai In lstTankahyoMeisai
                            ' Only meisai rows tagged with this key's SPKubun take part. A row
                            ' counts as a code match if item.Value equals either the code rebuilt
                            ' by MakeKisoCode or the row's SPKijyun_Code.
                            If skData.PrmGet(tr.M900, "SPKubun") = item.Key Then
                                Dim kijyunCode As String = skData.PrmGet(tr.M900, "SPKijyun_Code")

                                If item.Value.Length > 0 Then
                                    Dim コード変換 As String = svm.MakeKisoCode(tr)
                                    If item.Value = コード変換 OrElse item.Value = kijyunCode Then
                                        'コード一致
                                        M900Save = tr.M900
                                        ' A code-matched row supplies the values and ends the row
                                        ' loop with Exit For. Any later rows for the same key are
                                        ' ignored, although earlier non-matching rows may already
                                        ' have written dicAtaiTiku.
                                        M010 = skData.KeywordHenkanToWord(tr.M010) '編集基礎単価から持ってきたコードを変換する
                                        M011 = skData.KeywordHenkanToWord(tr.M011) '編集基礎単価から持ってきたコードを変換する
                                        M013 = skData.KeywordHenkanToWord(tr.M013) '編集基礎単価から持ってきたコードを変換する
                                        'スーパー直拾いのみは、210円(比較単価)と登録されている
                                        'スーパー直拾いは「マンHの拾いと資材費の拾いの複合」が一般的
                                        '比較単価には備考が登録されているため、スーパー直拾いの判別は、比較単価か比較単価備考の文字列で判定する
                                        If tr.A001.StartsWith("B") Then
                                            ' For A001 codes starting with B, the row's plain 単価
                                            ' becomes the price. Two cases are excluded: ICT
                                            ' tables with K keys, and EH projects with package
                                            ' detail aggregation. Both fall through to the general
                                            ' logic below.
                                            If H2_SP_Yobidashi.gstr単価表コード.EndsWith("-ICT") AndAlso item.Key.StartsWith("K") Then
                                                'ICT工事では、スーパー直拾いは維持管理費にある。
                                            ElseIf H2_SP_Yobidashi.gblnEH公土研 AndAlso skData.PrmGet(tr.M900, "施工パッケージ明細集計").Contains("する") Then
                                            Else
                                                dicAtaiTiku(item.Key) = tr.単価
                                                ' Add throws if the key already exists. The Catch
                                                ' would then abort the whole run, leaving dicCode
                                                ' unchanged.
                                                dicMitumoritnkaOrg.Add(item.Key, tr.単価)
                                                M014 = tr.M014
                                                Exit For
                                            End If
                                        End If
                                        ' With package detail aggregation enabled, the order of
                                        ' precedence is: numeric direct input first, then numeric
                                        ' estimate, then the row's C014 or the C014元 value. Each
                                        ' chosen source is recorded in M900Save's spTanka.
                                        If skData.PrmGet(tr.M900, "施工パッケージ明細集計").Contains("する") Then
                                            If IsNumeric(skData.PrmGet(tr.M900, "直接単価入力")) Then
                                                dicAtaiTiku(item.Key) = Cal_M014(skData.PrmGet(tr.M900, "直接単価入力"), tr.C014, M900Save, dic設定, tr.A001)
                                                tr.M014 = skData.PrmGet(tr.M900, "直接単価入力")
                                                M900Save = skData.PrmSet(M900Save, "spTanka=直接単価入力")
                                            ElseIf IsNumeric(skData.PrmGet(tr.M900, "見積単価")) Then
                                                '見積単価
                                                dicAtaiTiku(item.Key) = Cal_M014("", CType(skData.PrmGet(tr.M900, "見積単価"), Decimal), M900Save, dic設定, tr.A001)
                                                M900Save = skData.PrmSet(M900Save, "spTanka=見積単価")
                                            Else
                                                ' For EH projects with a B standard code, the
                                                ' original estimate is refreshed from the row's 単価.
                                                ' A parseable C014元 in M900Save takes priority over
                                                ' C014 as the Cal_M014 input. Otherwise, flgTokubetu
                                                ' decides between the master C014 and the row's
                                                ' C014.
                                                If H2_SP_Yobidashi.gblnEH公土研 AndAlso kijyunCode.StartsWith("B") Then
                                                    If dicMitumoritnkaOrg.ContainsKey(item.Key) Then
                                                        dicMitumoritnkaOrg.Item(item.Key) = tr.単価
                                                    Else
                                                        dicMitumoritnkaOrg.Add(item.Key, tr.単価)
                                                    End If

                                                    Dim c014M As String = skData.PrmGet(M900Save, "C014元")
                                                    Dim dc014 As Decimal = -1
                                                    If Decimal.TryParse(c014M, dc014) Then
                                                        If flgTokubetu Then
                                                            dicAtaiTiku(item.Key) = Cal_M014("",
                                                            dc014, M900Save, dic設定, tr.A001)
                                                        Else
                                                            dicAtaiTiku(item.Key) = Cal_M014("",
                                                             dc014, M900Save, dic設定, tr.A001)
                                                        End If
                                                    Else
                                                        If flgTokubetu Then
                                                            dicAtaiTiku(item.Key) = Cal_M014("",
                                                           mygetlist.C014, M900Save, dic設定, tr.A001)
                                                        Else
                                                            dicAtaiTiku(item.Key) = Cal_M014("",
                                                           tr.C014, M900Save, dic設定, tr.A001)
                                                        End If
                                                    End If
                                                Else
                                                    If flgTokubetu Then
                                                        dicAtaiTiku(item.Key) = Cal_M014("",
                                                       mygetlist.C014, M900Save, dic設定, tr.A001)
                                                    Else
                                                        dicAtaiTiku(item.Key) = Cal_M014("",
                                                       tr.C014, M900Save, dic設定, tr.A001)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            '「する」でない場合、内部の代価表から探した単価を表示。
                                            If skData.PrmGet(tr.M900, "spTanka") = "計算単価" Then
                                                ' Calculated-price mode passes the row's M014
                                                ' expression to Cal_M014. When that expression is
                                                ' blank, spTanka is cleared instead of marked, so
                                                ' the saved parameters do not claim a calculation.
                                                dicAtaiTiku(item.Key) = Cal_M014(tr.M014, tr.C014, M900Save, dic設定, tr.A001)
                                                If String.IsNullOrWhiteSpace(tr.M014) Then
                                                    M900Save = skData.PrmSet(M900Save, "spTanka=")
                                                Else
                                                    M900Save = skData.PrmSet(M900Save, "spTanka=計算単価")
                                                End If
                                            ElseIf skData.PrmGet(tr.M900, "spTanka") = "直接単価入力" _
                                               AndAlso IsNumeric(skData.PrmGet(tr.M900, "直接単価入力")) Then
                                                M014 = tr.M014
                                                ' Rows flagged IsTyokusetuTankaAndHosei keep their
                                                ' own M014 as the Cal_M014 input. Otherwise, the
                                                ' direct input value is used and also written back
                                                ' into tr.M014, which mutates the caller's list
                                                ' item.
                                                If tr.IsTyokusetuTankaAndHosei Then
                                                    dicAtaiTiku(item.Key) = Cal_M014(M014, tr.C014, M900Save, dic設定, tr.A001)
                                                Else
                                                    dicAtaiTiku(item.Key) = Cal_M014(skData.PrmGet(tr.M900, "直接単価入力"), tr.C014, M900Save, dic設定, tr.A001)
                                                    tr.M014 = skData.PrmGet(tr.M900, "直接単価入力")
                                                End If
                                                M900Save = skData.PrmSet(M900Save, "spTanka=直接単価入力")
                                            ElseIf skData.PrmGet(tr.M900, "spTanka") = "見積単価" _
                                              AndAlso IsNumeric(skData.PrmGet(tr.M900, "見積単価")) Then
                                                '見積単価
                                                If tr.IsMeisaiTankaKeisansiki Then
                                                    ' Estimate mode keeps the row's M014 formula only
                                                    ' when IsMeisaiTankaKeisansiki is set. Otherwise, an
                                                    ' empty expression is passed with the estimate as
                                                    ' the base value.
                                                    dicAtaiTiku(item.Key) = Cal_M014(tr.M014, CType(skData.PrmGet(tr.M900, "見積単価"), Decimal), M900Save, dic設定, tr.A001)
                                                Else
                                                    dicAtaiTiku(item.Key) = Cal_M014("", CType(skData.PrmGet(tr.M900, "見積単価"), Decimal), M900Save, dic設定, tr.A001)
                                                End If
                                                M900Save = skData.PrmSet(M900Save, "spTanka=見積単価")
                                            Else
                                                ' Fallback when no mode applies: Cal_M014 runs on
                                                ' the row's M014, using the master C014 for exempt
                                                ' codes and the row's C014 otherwise.
                                                If flgTokubetu Then
                                                    dicAtaiTiku(item.Key) = Cal_M014(tr.M014, mygetlist.C014, M900Save, dic設定, tr.A001)
                                                Else
                                                    dicAtaiTiku(item.Key) = Cal_M014(tr.M014, tr.C014, M900Save, dic設定, tr.A001)
                                                End If
                                            End If
                                        End If
                                        ' M014 carries the row's labour-cost expression into the
                                        ' result string.
                                        M014 = tr.M014
                                        '施工パッケージの労務費を戻したかったので追加する。
                                        Exit For
                                    End If
                                End If

                                'コード指定ではない比較単価の場合
                                M900Save = tr.M900

                                ' Reached for rows of this key that did not code-match. The loop
                                ' continues, so the last such row decides the price unless a later
                                ' row code-matches. These branches pass the master record's M900
                                ' to Cal_M014 instead of M900Save.
                                If dicAtaiTiku.ContainsKey(item.Key) = False Then
                                    dicAtaiTiku.Add(item.Key, 0)
                                Else
                                End If

                                If skData.PrmGet(tr.M900, "spTanka") = "直接単価入力" _
                                                  AndAlso IsNumeric(skData.PrmGet(tr.M900, "直接単価入力")) Then
                                    dicAtaiTiku(item.Key) = Cal_M014(skData.PrmGet(tr.M900, "直接単価入力"), tr.C014, obj.First.M900, dic設定, tr.A001)

                                    ' Writes the direct input back into the caller's meisai row,
                                    ' as in the code-matched branch.
                                    tr.M014 = skData.PrmGet(tr.M900, "直接単価入力")

                                    M900Save = skData.PrmSet(M900Save, "spTanka=直接単価入力")
                                ElseIf skData.PrmGet(tr.M900, "spTanka") = "見積単価" _
                                              AndAlso IsNumeric(skData.PrmGet(tr.M900, "見積単価")) Then
                                    dicAtaiTiku(item.Key) = Cal_M014("", CType(skData.PrmGet(tr.M900, "見積単価"), Decimal), obj.First.M900, dic設定, tr.A001)
                                    M900Save = skData.PrmSet(M900Save, "spTanka=見積単価")
                                ElseIf skData.PrmGet(tr.M900, "spTanka") = "計算単価" Then
                                    dicAtaiTiku(item.Key) = Cal_M014(tr.M014, tr.C014, obj.First.M900, dic設定, tr.A001)
                                    M900Save = skData.PrmSet(M900Save, "spTanka=計算単価")
                                Else
                                    dicAtaiTiku(item.Key) = Cal_M014(tr.M014, tr.C014, obj.First.M900, dic設定, tr.A001)
                                End If
                            End If
                        Next

                        If M014 = "" Then
                        End If
                    Else
                        'dicAtaiTikuには2,4,10のタイヤ分は登録済み
                        If dicAtaiTiku.ContainsKey(item.Key) = False Then
                            dicAtaiTiku.Add(item.Key, obj.First.比較単価)
                        Else
                        End If
                    End If
                    ' Hosei_Hantei_Sub fills the ByRef strings 保証該当, 対象外該当, 他事例該当 and sw for the
                    ' "タイヤ損耗費" check. Only 対象外該当 is used afterwards.
                    Dim sw As String = ""

                    '何も操作をしてなくても、最初の工程でcOrgとcに値が入るようにする
                    Dim 保証該当 As String = ""
                    Dim 他事例該当 As String = ""
                    Dim 対象外該当 As String = ""
                    Dim datiku As Decimal = 0
                    Dim s As String = item.Value
                    Dim key As String = item.Key
                    Dim svm2 = svm
                    svm2.Hosei_Hantei_Sub("タイヤ損耗費", 保証該当, 対象外該当, key, s, dic設定, 他事例該当, sw)
                    '適応年月が2015年3月24日(日本建設機械施工協会から「タイヤ損耗率に関する経過措置」が適用された日)以降の適応年月を含む単価表の積算の場合には
                    'タイヤ損耗出費の自動計算の判定を別処理へ分岐させる
                    '直接入力値に「経過措置前の値」を保持させるため
                    '利用環境によっては、2015年月日の条件で複数のモジュール内の分岐設定を変更する必要が有る。
                    Dim fl2015年3 As Boolean
                    fl2015年3 = True
                    ' The automatic tire-wear addition applies only when 歩掛年月 is not a date after
                    ' the cutoff in CDate. A non-date value keeps the flag True.
                    If IsDate(dic設定("歩掛年月")) AndAlso dic設定("歩掛年月") > CDate("2015/3/24") Then
                        fl2015年3 = False
                    End If
                    ' Example with the auto flag equal to 1: 対象外該当 "4t級", _org1 = 1000 and
                    ' dicHosei("4t級タイヤ損耗費_基準") = 50 give a base price of 1050. For an unlisted
                    ' class, datiku stays Nothing, i.e. 0. A base price marked 手入力基準単価 in
                    ' gdicGakusyu is never overwritten.
                    If fl2015年3 AndAlso dic設定("タイヤ損耗費自動設定機能使用フラグ") = 1 Then
                        Select Case 対象外該当
                            Case "2t級"
                                datiku = dicHosei("2t級タイヤ損耗費_基準")
                            Case "4t級"
                                datiku = dicHosei("4t級タイヤ損耗費_基準")
                            Case "10t級"
                                datiku = dicHosei("10t級タイヤ損耗費_基準")
                            Case Else
                                datiku = Nothing
                        End Select
                        If 対象外該当 <> "" Then
                            If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(item.Key & "_基準") AndAlso
                           H2_SP_Yobidashi.gdicGakusyu(item.Key & "_基準").Contains("手入力基準単価") Then
                            Else
                                dicAtaiKijyun(item.Key) = dicAtaiKijyun(item.Key & "_org1") + datiku
                            End If
                        End If
                    ElseIf 対象外該当 <> "" Then
                        If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(item.Key & "_基準") AndAlso
                       H2_SP_Yobidashi.gdicGakusyu(item.Key & "_基準").Contains("手入力基準単価") Then
                        Else
                            ' Outside the auto-add case, a detected tire class resets the base
                            ' price to its _org1 value and mirrors it into the _org slot, again
                            ' unless it was entered manually.
                            dicAtaiKijyun(item.Key) = dicAtaiKijyun(item.Key & "_org1")
                            dicAtaiKijyun(item.Key & "_org") = dicAtaiKijyun(item.Key)
                        End If
                    End If

                    ' An empty M900Save means no meisai row was applied, so the master parameters
                    ' are used as they are. Otherwise, descriptive fields from the master record
                    ' are copied into the row's parameters.
                    If String.IsNullOrWhiteSpace(M900Save) Then
                        M900Save = obj.First.M900
                    Else
                        mygetlist = obj.First
                        M900Save = skData.PrmSet(M900Save, "対応名称=" & skData.PrmGet(mygetlist.M900, "対応名称"))
                        M900Save = skData.PrmSet(M900Save, "対応規格=" & skData.PrmGet(mygetlist.M900, "対応規格"))
                        M900Save = skData.PrmSet(M900Save, "対応単位=" & skData.PrmGet(mygetlist.M900, "対応単位"))
                        M900Save = skData.PrmSet(M900Save, "対応コード=" & skData.PrmGet(mygetlist.M900, "対応コード"))
                        M900Save = skData.PrmSet(M900Save, "資料=" & skData.PrmGet(mygetlist.M900, "資料"))
                        M900Save = skData.PrmSet(M900Save, "作元=" & skData.PrmGet(mygetlist.M900, "作元"))
                        M900Save = skData.PrmSet(M900Save, "採用単価名=" & skData.PrmGet(mygetlist.M900, "採用単価名"))
                        M900Save = skData.PrmSet(M900Save, "採用単価種類=" & skData.PrmGet(mygetlist.M900, "採用単価種類"))
                        M900Save = skData.PrmSet(M900Save, "率掛額率=" & skData.PrmGet(mygetlist.M900, "率掛額率"))
                        '編集単価表コード コードの可能性もあり
                        If H2_SP_Yobidashi.gstrMode <> "再計算" Then
                            '再計算のときは、資料や、作元などの最新の単価表のデータに差替えてしまうため、施工パッケージ明細集計が有効ではなくなってしまうため。
                            '施工パッケージ労務単価
                            If H2_SP_Yobidashi.gblnEH公土研 AndAlso skData.PrmGet(M900Save, "SPKijyun_Code").StartsWith("B") AndAlso
                                skData.PrmGet(M900Save, "施工パッケージ明細集計") = "する" AndAlso
                                Not String.IsNullOrWhiteSpace(skData.PrmGet(M900Save, "明細ユーザー集計区分")) Then
                                'EH積算の機械経費の労務費で有る場合、個別に上書き保存した明細集計区分を移し変えないようにする。
                                M900Save = M900Save
                            Else
                                ' A 明細ユーザー集計区分 registered on the master record wins. Otherwise,
                                ' the master's plain 明細ユーザー集計区分 is copied, possibly as an empty
                                ' value.
                                If Not String.IsNullOrWhiteSpace(skData.PrmGet(mygetlist.M900, "登録単価明細ユーザー集計区分")) Then
                                    '●登録単価に設定された「明細ユーザー集計区分」があり、保存上書き対象で有れば、この情報を使用する
                                    M900Save = skData.PrmSet(M900Save, "明細ユーザー集計区分=" & skData.PrmGet(mygetlist.M900, "登録単価明細ユーザー集計区分"))
                                Else
                                    '登録単価の「明細ユーザー集計区分」値がない場合
                                    '●基礎単価シートを更新する場合に保存される「明細ユーザー集計区分」情報を使用する
                                    '施工パッケージシート内で単価を個別変更した場合も、更新時は「明細ユーザー集計区分」値はシート毎に保存されている
                                    '「登録単価」へ入力された、タイヤ・鉄板の特殊文字追加の為に「明細ユーザー集計区分」をドラッグ編集単価表を開いている最中に選択保存する場合には、現状この情報は消失する。
                                    M900Save = skData.PrmSet(M900Save, "明細ユーザー集計区分=" & skData.PrmGet(mygetlist.M900, "明細ユーザー集計区分"))
                                End If
                                ' Any non-empty aggregation category forces 施工パッケージ明細集計=する, so
                                ' later processing treats the entry as package-aggregated.
                                If Not String.IsNullOrWhiteSpace(skData.PrmGet(M900Save, "明細ユーザー集計区分")) Then
                                    '明細ユーザー集計区分が、施工パッケージ時の 施工パッケージ明細集計が有るならして保持。
                                    'サンプルで明細ユーザー集計区分があり、施工パッケージ明細集計を持たないため。
                                    M900Save = skData.PrmSet(M900Save, "施工パッケージ明細集計=する")

                                End If

                            End If
                        End If
                    End If
                    ' Decides the C014 written to the result. A numeric estimate in the saved
                    ' parameters wins. An existing entry for a B code (super direct pick) is kept.
                    ' Otherwise, the master record's C014 is stored.
                    If skData.PrmGet(M900Save, "spTanka") = "見積単価" _
                                                      AndAlso IsNumeric(skData.PrmGet(M900Save, "見積単価")) Then
                        dicMitumoritnkaOrg(item.Key) = CType(skData.PrmGet(M900Save, "見積単価"), Decimal)
                    Else
                        If item.Value.StartsWith("B") AndAlso dicMitumoritnkaOrg.ContainsKey(item.Key) Then
                            'スーパー直拾いのみは、すでに単価が入っているので、見積もり単価３は更新しない
                        Else
                            If dicMitumoritnkaOrg.ContainsKey(item.Key) Then
                                dicMitumoritnkaOrg(item.Key) = obj.First.C014
                            Else
                                dicMitumoritnkaOrg.Add(item.Key, obj.First.C014)
                            End If
                        End If
                    End If


                    ' Result format is tab-separated key=value pairs. dicAtaiKijyun(item.Key) and
                    ' dicMitumoritnkaOrg(item.Key) are read by indexer here, so both must hold the
                    ' key at this point.
                    dicCode_Ret.Add(item.Key, "dicNo=" & obj.First.dicNo &
                                             vbTab & "コード=" & code &
                                             vbTab & "基準単価=" & dicAtaiKijyun(item.Key) &
                                             vbTab & "比較単価=" & dicAtaiTiku(item.Key) &
                                              vbTab & "単位=" & obj.First.単位 &
                                              vbTab & "名称=" & obj.First.名称 &
                                              vbTab & "規格=" & obj.First.規格 &
                                              vbTab & "対象年月日=" & obj.First.対象年月日 &
                                              vbTab & "C014=" & dicMitumoritnkaOrg(item.Key) &
                                              vbTab & "M010=" & M010 &
                                              vbTab & "M011=" & M011 &
                                              vbTab & "M013=" & M013 &
                                              vbTab & "M014=" & M014 &
                                              vbTab & "単価コード=" & obj.First.単価コード &
                                              vbTab & "M900=" & M900Save)
                End If

            Next

            ' Because dicCode is ByRef, the caller's variable now points to the new dictionary,
            ' which holds only successfully resolved keys.
            dicCode = dicCode_Ret

        Catch ex As Exception
            ' Any exception, including a missing dictionary key, is logged to both logs, and the
            ' user sees one generic message. dicCode keeps its original contents, but in-place
            ' changes already made to the other dictionaries remain.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("GetKisoTankaに失敗しました")

        End Try
    End Sub

#End Region

End Class
