' Chooses, by a fixed order of rules, the condition value for one condition row of a unit-price
' table during automatic stacking. There is one routine for Kanagawa, one for Kawasaki, and a
' recursive helper that searches a nested detail dictionary for a keyword. The first rule that
' decides writes "strJyokenti" (sometimes with "PDF条件_work" and "条件番号") into dicNet, appends a
' step marker to gstr自動確定ログ and returns "完了". If no rule decides, the routine returns "継続", and an
' exception returns "". The rules share the globals gstrPDF条件_Work, gstr自動確定ログ, gdic設定 and the
' level flag, and the ByRef lst, strpdf条件 and strGakusyuvalue carry narrowed candidates and
' learned values back to the caller, so earlier rules take precedence over later ones.
Option Explicit On

Imports System.Data.OleDb
Imports System.Web
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Accessories
Imports H2.Kihon
Imports H2.Kihon.Model
Imports H2.Sekisan
Imports H2.Innsatu
Imports H2Classes
Imports H2Classes.ViewModel


Partial Public Class H2_SP_Yobidashi
    Implements IDisposable


#Region "自動積上 - 積上単価表判定 - 神奈川"
    ''' <summary>
    ''' 自動積上 - 積上単価表判定 - 神奈川
    ''' </summary>
    ''' <param name="dicNet">結果出力ディクショナリ</param>
    ''' <param name="str条件_発注者">新旧単価表 or コード選行号の条件については、keyを含み、valueを除く発注者条件</param>
    ''' <param name="str条件タイトル"></param>
    ''' <param name="str歩掛年月"></param>
    ''' <param name="str条件項目リスト">共通項目262の内容</param>
    ''' <param name="str明細数量による確定">共通項目369の内容（名称取得）</param>
    ''' <param name="strM900_表題">Selectした単価表レコードのデータ(DB_Masterから取得)</param>
    ''' <param name="str一覧のリスト">共通項目365の内容(上書処理)</param>
    ''' <param name="str一覧の基準">共通項目366の内容（名称取得）</param>
    ''' <param name="str単価表コード">Selectした単価表レコードのコード列内容</param>
    ''' <param name="str夜間割増引継">共通項目352</param>
    ''' <param name="strpdf条件">共通項目347の内容</param>
    ''' <param name="str数値入力値">Noneの使用</param>
    ''' <param name="str発注者条件">空白の使用</param>
    ''' <param name="str条件タイトル_全">(SpGyo)に配置してある単価表における条件のタイトルを改行区切りで全て取得（共通項目は追加）</param>
    ''' <param name="strGakusyuvalue">'自動確定</param>
    ''' <param name="intGyo_Jyoken"></param>
    ''' <param name="intLstCnt"></param>
    ''' <param name="DicPdf明細一覧">Nothingの使用/基本ディクショナリ</param>
    ''' <param name="dicパラメータセンタ設定">基本ディクショナリ/パラメータセンターに書かれている「単価表機能設定」欄の値を読込む</param>
    ''' <returns>"": 失敗 /  「完了」の時は id = 完了として id_自動化_計上に割り振ったのち、次の行のSelectイベントへ移動</returns>
    ''' <remarks></remarks>
    Private Function 自動積上_積上単価表_判定_神奈川(ByRef dicNet As Dictionary(Of String, Object), ByVal str条件_発注者 As String, ByVal str条件タイトル As String, ByVal str歩掛年月 As String, ByVal str条件項目リスト As String, ByVal str労務一括割増 As String, ByVal str明細数量による確定 As String,
                                               ByVal strM900_表題 As String, ByVal str一覧のリスト As String, ByVal str一覧の基準 As String, ByVal str単価表コード As String, ByVal str夜間割増引継 As String, ByRef strpdf条件 As String, ByRef str数値入力値 As String, ByVal str発注者条件 As String, ByVal str条件タイトル_全 As String, ByRef strGakusyuvalue As String,
                                               ByVal intGyo_Jyoken As Integer, ByVal intLstCnt As Integer, ByVal DicPdf明細一覧 As Dictionary(Of String, Object), ByVal dicパラメータセンタ設定 As Dictionary(Of String, Object), ByRef lst As List(Of ListClass)) As String
        ' Any exception is logged as a warning and turns into an empty return, which the caller
        ' treats as failure.
        Try
            Dim ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim svData As New Dictionary

            '単価表コードOE796088
            If str単価表コード = "B0K00241-821210-00" AndAlso Not String.IsNullOrWhiteSpace(strpdf条件) AndAlso strpdf条件.StartsWith("J") = False AndAlso Split(strpdf条件, "[改行]").Count = 12 Then

                ' Applies only to this table code, when strpdf条件 has exactly 12 lines that do not
                ' already start with "J". Each line is prefixed by the label at the same index in
                ' this 12-entry list (J10 is absent). For example, a first value "無" becomes "J01
                ' 夜間作業の有無 無". Only gstrPDF条件_Work receives the labelled text, and strpdf条件 itself
                ' stays unlabelled.
                Dim strPDF条件_項目 As String = "J01 夜間作業の有無[改行]J02 施工方法区分[改行]J03 豪雪補正の有無[改行]J04 規格・仕様区分[改行]J05 時間的制約の有無[改行]J06 塗布厚[改行]J07 排水性舗装に施工する場合の補正[改行]J08 未供用区間の場合の補正[改行]J09 溶融式塗料規格[改行]J11 塗料区分[改行]J12 ﾌﾟﾗｲﾏｰ規格[改行]J13 費用の内訳"
                Dim strWork As String = ""
                ' The index runs over strpdf条件's lines, and the count check above guarantees the
                ' label list has a matching entry for each index.
                For ix As Integer = 0 To Split(strpdf条件, "[改行]").Count - 1
                    ' A separator is added before every piece except the first; every piece starts
                    ' with a label, so strWork is never blank after the first pass.
                    If String.IsNullOrWhiteSpace(strWork) = False Then
                        strWork &= "[改行]"
                    End If
                    strWork &= Split(strPDF条件_項目, "[改行]")(ix) & " " & Split(strpdf条件, "[改行]")(ix)
                Next
                ' This overwrites the shared work text that later rules and the returned
                ' "PDF条件_work" read.
                gstrPDF条件_Work = strWork
            End If


            ' The machine-operation standard check runs only for condition row 0.
            If intGyo_Jyoken = 0 Then

                '判定が標準なのか
                'mod標準.txt prm.txt
                'check(#標準#)
                For Each item In Split(gstrPDF条件_Work, "[改行]")
                    ' Checks lines about operating hours or days, and lines with 供用日 but not 供用日数,
                    ' since 供用日数 also contains 供用日 and would otherwise match.
                    If item.Contains("運転時間") OrElse
                       item.Contains("運転日数") OrElse
                       (item.Contains("供用日") AndAlso item.Contains("供用日数") = False) Then

                        ' For actual-number lines, the value is fetched into strWork with the
                        ' "実数入力" mode. A numeric value ends the routine with an empty strJyokenti
                        ' and a 失敗 log entry. Any other value moves on to the next line without
                        ' the standard check.
                        If item.Contains("実数入力") Then
                            'check_utikiri.txt
                            Dim strWork As String = ""
                            ViewModel_Kensaku.get発注書_条件リスト(str条件_発注者, item, "実数入力", "", gdic設定, strWork)
                            If IsNumeric(strWork) Then
                                gstr自動確定ログ &= vbTab & "①機械運転　実数入力[,]失敗"
                                dicNet.Clear()
                                dicNet.Add("strJyokenti", "")
                                Return "完了"
                            End If
                            Continue For
                        End If
                        ' Every other matching line must resolve to exactly "標準". Anything else
                        ' ends the routine with an empty strJyokenti but still returns "完了".
                        If ViewModel_Kensaku.get発注書_条件リスト(str条件_発注者, item, "", "", gdic設定) <> "標準" Then
                            gstr自動確定ログ &= vbTab & "①機械運転　標準[,]失敗"
                            dicNet.Clear()
                            dicNet.Add("strJyokenti", "")
                            Return "完了"
                        End If
                    End If
                Next
            End If


            ' Rules ② to ④ run unless the trimmed level flag equals "レベル１".
            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                '条件変更コード(空白)
                'm_seiri.txt
                Dim strAns As String = ""
                ' When the initial-value check confirms, the answer comes from lst(0). It is the
                ' リスト名 parameter in its Biko converted by KeywordHenkanToKey, or the item's
                ' original name when that parameter is blank. Indexing lst(0) relies on the list
                ' holding at least one entry at this point.
                If 自動積上_積上単価表判定_自動確定初期値_神奈川(str条件項目リスト, str条件_発注者, str労務一括割増, lst) = True Then

                    dicNet.Clear()
                    If String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) = False Then
                        dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))
                    Else
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                    End If
                    gstr自動確定ログ &= vbTab & "②自動積上_積上単価表判定_自動確定初期値_神奈川[,]成功"

                    Return "完了"
                ElseIf String.IsNullOrWhiteSpace(str明細数量による確定) = False Then
                    ' The quantity-based answer is stored as returned, even when empty, and the
                    ' routine still reports "完了".
                    strAns = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", strAns)
                    gstr自動確定ログ &= vbTab & "③自動積上_積上単価表判定_明細数量による確定[,]成功"
                    Return "完了"

                ElseIf String.IsNullOrWhiteSpace(str一覧のリスト) = False Then
                    'こちらもなし継続

                End If
            End If


            ' The 諸雑費 rule needs the 単価表機能設定 key in the parameter-center settings. An empty answer
            ' falls through to the later rules instead of finishing.
            If str条件タイトル.Contains("諸雑費の選択") Then
                If dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                    Dim strAns As String = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)
                    If String.IsNullOrWhiteSpace(strAns) = False Then
                        dicNet.Clear()
                        ' This outcome also returns the current work text and the condition row
                        ' number, so the caller can carry them to the next row.
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", strAns)
                        gstr自動確定ログ &= vbTab & "⑤自動積上_諸雑費の選択[,]成功"
                        Return "完了"
                    End If
                End If
            End If

            'ここの判定なのか
            If lst.Count = 1 Then
                ' A lone candidate whose Disp starts with "#" or "*#" is matched against the order
                ' documents. The call can only update the ByRef strpdf条件, str数値入力値 and
                ' strGakusyuvalue, and the routine always continues afterwards.
                If String.IsNullOrWhiteSpace(lst(0).Disp) = False Then
                    If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then

                        自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川(strpdf条件, str条件タイトル, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件_発注者)

                    End If
                End If
            End If

            ' This second level-gated block holds the skip rules, the sub-judgement and the
            ' single-item fallback.
            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                If lst.Count = 1 Then
                    ' Narrow conversion lets a full-width "－" match as well as "-".
                    If StrConv(lst(0).Disp, VbStrConv.Narrow) = "-" Then
                        ' For 補正, 有無 or 低騒音 titles, the first keyword found in both the first PDF
                        ' line and the title decides how that line is consumed.
                        If str条件タイトル.Contains("補正") OrElse str条件タイトル.Contains("有無") OrElse str条件タイトル.Contains("低騒音") Then
                            '#/置き換え
                            For Each strItem As String In Split("時間的,夜間,小型車,除去,低騒音", ",")
                                ' Only the first line of strpdf条件 is examined; later lines are
                                ' never compared against the keywords.
                                If String.IsNullOrWhiteSpace(Split(strpdf条件, "[改行]")(0)) = False Then
                                    If Split(strpdf条件, "[改行]")(0).Contains(strItem) AndAlso str条件タイトル.Contains(strItem) Then
                                        Dim strPDF条件_先頭 As String = Split(strpdf条件, "[改行]")(0)
                                        Dim strGJyoken_Zendan As String = ""
                                        ' The first PDF line is resolved against the title and
                                        ' normalised before the 有 test below.
                                        strGJyoken_Zendan = ViewModel_Kensaku.get発注書_条件リスト(str条件_発注者, strPDF条件_先頭, str条件タイトル, "", gdic設定)
                                        strGJyoken_Zendan = ViewModel_Kensaku.MojiSeiri_Itigenka(strGJyoken_Zendan)
                                        ' The master offers only "-" but the order document says
                                        ' 有, so the routine finishes with an empty answer.
                                        If getLstオリジナル名称(lst(0)).Trim = "-" AndAlso strGJyoken_Zendan.Contains("有") Then
                                            dicNet.Clear()
                                            dicNet.Add("strJyokenti", "")
                                            Return "完了"
                                        Else
                                            ' Otherwise the first PDF line is treated as consumed
                                            ' and dropped. For example, "A[改行]B[改行]C" becomes
                                            ' "B[改行]C", and this is written to both the ByRef
                                            ' strpdf条件 and the shared work text.
                                            Dim strPDF条件_kai As String = ""
                                            For ix As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                                                If String.IsNullOrWhiteSpace(strPDF条件_kai) = False Then
                                                    strPDF条件_kai &= "[改行]"
                                                End If
                                                strPDF条件_kai &= Split(strpdf条件, "[改行]")(ix)
                                            Next
                                            strpdf条件 = strPDF条件_kai
                                            gstrPDF条件_Work = strpdf条件
                                        End If
                                        ' Only the first matching keyword is processed.
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Whether or not a line was consumed, the lone "-" item becomes the
                        ' answer, together with the possibly shortened work text.
                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        gstr自動確定ログ &= vbTab & "⑦スキップの判定 -[,]成功"
                        Return "完了"
                    End If
                End If


                ' This is the second skip rule for a lone "無" or "-" item.
                If lst.Count = 1 Then
                    If lst(0).Disp.Trim = "無" OrElse lst(0).Disp.Trim = "-" Then
                        ' Reads the two digits after the first character of the first work line,
                        ' for example "J05 …" gives 5. strNo stays -1 when the line has 3
                        ' characters or fewer or the digits are not numeric, and -1 never exceeds
                        ' a title number.
                        Dim strPDF条件_先頭 As String = Split(gstrPDF条件_Work, "[改行]")(0)
                        Dim strNo As Integer = -1
                        If strPDF条件_先頭.Length > 3 AndAlso IsNumeric(strPDF条件_先頭.Substring(1, 2)) Then
                            strNo = CInt(strPDF条件_先頭.Substring(1, 2))
                        End If
                        If str条件タイトル.Length > 3 AndAlso IsNumeric(str条件タイトル.Substring(1, 2)) Then
                            '資料は20で抽出してある
                            If strNo > CInt(str条件タイトル.Substring(1, 2)) Then
                                ' If the first PDF line's number is already beyond the title's
                                ' number, for example 7 against "J05", the lone item is accepted.
                                ' The work text is reset to strpdf条件 before it is returned.
                                gstrPDF条件_Work = strpdf条件
                                dicNet.Clear()
                                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                                dicNet.Add("条件番号", intGyo_Jyoken)
                                dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                                gstr自動確定ログ &= vbTab & "⑦スキップ２の判定 -[,]成功"
                                Return "完了"
                            End If
                        End If
                    End If
                End If


                ' A False result from the sub-judgement empties the candidate list. When the
                ' sub-judgement narrowed the list from intLstCnt entries down to one, for example
                ' from 3 to 1, that item's original name becomes the learned value.
                If 自動積上_積上単価表_判定_神奈川_sub(str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) = False Then
                    lst.Clear()
                ElseIf intLstCnt > lst.Count AndAlso lst.Count = 1 Then
                    gstr自動確定ログ &= vbTab & "⑧動積上_積上単価表_判定_神奈川_sub　夜間割増無し[,]成功"
                    strGakusyuvalue = getLstオリジナル名称(lst(0))
                End If


                ' When nothing has been learned yet and exactly one candidate remains, the
                ' single-item master routine may fill strGakusyuvalue through its ByRef argument.
                If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                    Dim Zensyoyouryou_J As New H2_SP_JyokenJIdo
                    '一箇所のみ単価表の条件の中で次条件の存在を確認しその結果で条件照合に移行する
                    If String.IsNullOrWhiteSpace(strGakusyuvalue) AndAlso lst.Count = 1 Then
                        自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
                    End If
                End If
            End If

            ' Crane types, separated by "[,]". A type decides only when exactly one candidate's
            ' normalised Disp contains it and the detail tree also mentions it.
            Dim 単価表称 = "トラッククレーン[,]ラフテレーンクレーン[,]クローラクレーン"
            For Each str As String In Split(単価表称, "[,]")
                If String.IsNullOrWhiteSpace(str) = False Then

                    Dim str文 As String = ViewModel_Kensaku.MojiSeiri_Itigenka(str)
                    Dim int一致 As Integer = 0
                    Dim item一致 As ListClass = Nothing
                    For Each item As ListClass In lst
                        ' Candidate text is normalised with option 4, while the crane name above
                        ' uses the default normalisation.
                        Dim strWord = ViewModel_Kensaku.MojiSeiri_Itigenka(item.Disp, 4)
                        ' The last matching item is remembered. It is used only when the match
                        ' count ends at 1; for example, if "ラフテレーンクレーン 25t" is the only item
                        ' containing that name, it is chosen.
                        If strWord.Contains(str文) Then
                            int一致 += 1
                            item一致 = item
                        End If
                    Next

                    If int一致 = 1 Then
                        ' A Nothing DicPdf明細一覧 makes Count throw, which ends the routine through
                        ' the Catch with "".
                        If DicPdf明細一覧.Count > 0 Then
                            If TypeOf DicPdf明細一覧 Is Dictionary(Of String, Object) AndAlso DicPdf明細一覧_明細チェック(DicPdf明細一覧, str文) = True Then
                                dicNet.Clear()
                                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                                dicNet.Add("条件番号", intGyo_Jyoken)
                                dicNet.Add("strJyokenti", getLstオリジナル名称(item一致))
                                gstr自動確定ログ &= vbTab & "⑩特定キーワードによる判定 -[,]成功"
                                Return "完了"
                            End If
                        End If
                    End If
                End If
            Next

            ' No rule decided, and dicNet is left untouched, because every Clear above is followed
            ' by a return. lst, strpdf条件 and strGakusyuvalue may still have been changed.
            Return "継続"

        Catch ex As Exception
            ' The exception message goes to both the event log and the file log as warning entry
            ' 1.
            myEventlog.WriteEntry(ex.Message,
                 EventLogEntryType.Warning,
                 1)
            myFilelog.Append(ex.Message,
                             EventLogEntryType.Warning,
                             1)
            Return ""
        End Try
    End Function

#End Region
#Region "DicPdf明細一覧_明細チェック"
    ''' <summary>
    ''' Returns True as soon as any entry's 名称 or 規格, after normalisation, contains strKeyword.
    ''' Otherwise it descends depth-first into each entry's nested 明細一覧 dictionary. The keyword is
    ''' compared as given, so callers pass it already normalised.
    ''' </summary>
    Private Function DicPdf明細一覧_明細チェック(DicPdf明細一覧 As Dictionary(Of String, Object), strKeyword As String) As Boolean
        Try
            Dim ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim blnRet As Boolean = False

            ' This instance is used only for its ValueGet lookups, with "" as the default when a
            ' key is absent.
            Dim dic As New SkClasses.Common.Dictionary
            ' kvp.Value is typed Object, so ContainsKey and the indexer below are resolved late,
            ' at run time.
            For Each kvp In DicPdf明細一覧
                If ViewModel_Kensaku.MojiSeiri_Itigenka(dic.ValueGet(kvp.Value, "名称", "")).ToString.Contains(strKeyword) Then
                    blnRet = True
                End If

                If ViewModel_Kensaku.MojiSeiri_Itigenka(dic.ValueGet(kvp.Value, "規格", "")).ToString.Contains(strKeyword) Then
                    blnRet = True
                End If

                ' The recursion only happens when this entry did not match by its own name or
                ' specification.
                If blnRet = False AndAlso kvp.Value.ContainsKey("明細一覧") = True Then
                    If TypeOf kvp.Value("明細一覧") Is Dictionary(Of String, Object) AndAlso DicPdf明細一覧_明細チェック(kvp.Value("明細一覧"), strKeyword) = True Then
                        blnRet = True
                        Exit For
                    End If
                End If

                ' A match returns immediately, so later siblings are not visited.
                If blnRet = True Then
                    Return blnRet
                End If
            Next
            Return blnRet


        Catch ex As Exception
            ' Any failure while walking the tree counts as "not found".
            myEventlog.WriteEntry(ex.Message,
                EventLogEntryType.Warning,
                1)
            myFilelog.Append(ex.Message,
                            EventLogEntryType.Warning,
                            1)
            Return False
        End Try
    End Function

#End Region

    '◇川崎市対応　共通項目347=J04

#Region "自動積上 - 積上単価表判定 - 川崎市"
    ''' <summary>
    ''' Kawasaki variant of the Kanagawa routine. It starts with two table-code-specific rules and
    ''' adds a 指定コード match inside the 一覧 branch. Its calculator-keyword rule also accepts a two-item
    ''' list ending in "－". It has no J-label rewriting, no row-0 standard check, no second skip
    ''' rule and no crane rule.
    ''' </summary>
    Private Function 自動積上_積上単価表_判定_川崎市(ByRef dicNet As Dictionary(Of String, Object),
                                              ByVal str条件_発注者 As String,
                                              ByVal str条件タイトル As String,
                                              ByVal str歩掛年月 As String,
                                              ByVal str条件項目リスト As String,
                                              ByVal str労務一括割増 As String,
                                              ByVal str明細数量による確定 As String,
                                              ByVal strM900_表題 As String,
                                              ByVal str一覧のリスト As String,
                                              ByVal str一覧の基準 As String,
                                              ByVal str一覧の指定コード As String,
                                              ByVal str単価表コード As String,
                                              ByVal str夜間割増引継 As String,
                                              ByRef strpdf条件 As String,
                                              ByRef str数値入力値 As String,
                                              ByVal str発注者条件 As String,
                                              ByVal str条件タイトル_全 As String,
                                              ByRef strGakusyuvalue As String,
                                              ByVal intGyo_Jyoken As Integer,
                                              ByVal intLstCnt As Integer,
                                              ByVal DicPdf明細一覧 As Dictionary(Of String, Object),
                                              ByVal dicパラメータセンタ設定 As Dictionary(Of String, Object),
                                              ByRef lst As List(Of ListClass)
                                              ) As String
        ' As in the Kanagawa routine, an exception is logged and turns into an empty return.
        Try
            Dim ViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku

            skData.PrmGet(strM900_表題, "pdf条件")


            '単価表コードOE796088
            If str単価表コード = "B0K00001-CB210560-01" AndAlso
               String.IsNullOrWhiteSpace(str条件タイトル) = False AndAlso
               str条件タイトル.Contains("残土等処分費") AndAlso
               str条件タイトル.Contains("選択") AndAlso
               lst IsNot Nothing AndAlso
               lst.Count > 1 Then

                ' For this table code with a 残土等処分費 selection title and more than one candidate,
                ' the rule runs only when strpdf条件 is blank or already "完了".
                If String.IsNullOrWhiteSpace(strpdf条件) OrElse strpdf条件 = "完了" Then

                    ' flg is True when exactly one candidate containing 川崎市 has been seen so far.
                    ' A second match clears flg and the learned value and stops the scan, so
                    ' ambiguity decides nothing.
                    Dim flg As Boolean = False
                    For Each item As ListClass In lst
                        If item.Disp.Contains("川崎市") Then
                            If flg Then
                                flg = False
                                ' strGakusyuvalue is ByRef, so the caller sees it cleared even
                                ' though the routine carries on to later rules.
                                strGakusyuvalue = ""
                                Exit For
                            Else
                                strGakusyuvalue = getLstオリジナル名称(item)
                                flg = True
                            End If

                        End If
                    Next
                    If flg = False Then

                    Else

                        ' dicNet is not cleared first, so if it already holds "strJyokenti", Add
                        ' throws and the Catch returns "".
                        dicNet.Add("strJyokenti", strGakusyuvalue)
                        gstr自動確定ログ &= vbTab & "⑩自動積上_積上単価表判定_残土等処分費_川崎市自動確定[,]成功"
                        Return "完了"
                    End If
                End If
            End If


            '単価表コードOE815159
            If str単価表コード = "B0K00011-CB420841-00" AndAlso
               String.IsNullOrWhiteSpace(str条件タイトル) = False AndAlso
                str条件タイトル.Contains("材料使用区分") AndAlso
               str条件タイトル.Contains("選択") AndAlso
                String.IsNullOrWhiteSpace(skData.PrmGet(strM900_表題, "pdf参照単価")) = False Then
                ' The same unique-match rule is applied to 持込 items for this table code. It needs
                ' a 材料使用区分 selection title and a non-blank pdf参照単価 parameter in strM900_表題.
                Dim flg As Boolean = False

                For Each item As ListClass In lst
                    If item.Disp.Contains("持込") Then
                        If flg Then
                            flg = False
                            strGakusyuvalue = ""
                            Exit For
                        Else
                            strGakusyuvalue = getLstオリジナル名称(item)
                            flg = True
                        End If

                    End If
                Next

                ' A single 持込 candidate is stored without clearing dicNet first. When there is no
                ' unique match, the learned value may have been cleared and the routine falls
                ' through.
                If flg Then
                    dicNet.Add("strJyokenti", strGakusyuvalue)
                    gstr自動確定ログ &= vbTab & "⑩自動積上_積上単価表判定_材料使用区分_川崎市自動確定[,]成功"
                    Return "完了"
                Else

                End If
            End If


            ' The same level-gated chain as in the Kanagawa routine, with an extra outcome for the
            ' 一覧 list.
            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                '条件変更コード(空白)
                'm_seiri.txt
                Dim strAns As String = ""
                If 自動積上_積上単価表判定_自動確定初期値_神奈川(str条件項目リスト, str条件_発注者, str労務一括割増, lst) = True Then

                    dicNet.Clear()
                    If String.IsNullOrWhiteSpace(skData.PrmGet(lst(0).Biko, "リスト名")) = False Then
                        dicNet.Add("strJyokenti", skData.KeywordHenkanToKey(skData.PrmGet(lst(0).Biko, "リスト名")))
                    Else
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                    End If
                    gstr自動確定ログ &= vbTab & "②自動積上_積上単価表判定_自動確定初期値_神奈川[,]成功"

                    Return "完了"
                ElseIf String.IsNullOrWhiteSpace(str明細数量による確定) = False Then
                    strAns = 自動積上_積上単価表判定_明細数量による確定(str条件_発注者, str明細数量による確定, strM900_表題)
                    dicNet.Clear()
                    dicNet.Add("strJyokenti", strAns)
                    gstr自動確定ログ &= vbTab & "③自動積上_積上単価表判定_明細数量による確定[,]成功"
                    Return "完了"

                ElseIf String.IsNullOrWhiteSpace(str一覧のリスト) = False Then

                    ' When both the 一覧 list and a 指定コード are given, the code is matched without
                    ' opening the list, and the result is stored even if empty. Without a code,
                    ' the routine falls through.
                    If String.IsNullOrWhiteSpace(str一覧の指定コード) = False Then
                        Dim ans As String = 自動積上_条件一覧を開かず指定コードと照合し計上する(str一覧のリスト, str一覧の指定コード)
                        dicNet.Clear()
                        dicNet.Add("strJyokenti", ans)
                        gstr自動確定ログ &= vbTab & "④自動積上_条件一覧を開かずに指定コードと照合し計上する[,]成功"
                        Return "完了"

                    End If

                End If
            End If


            ' Same 諸雑費 rule as in the Kanagawa routine: an empty answer continues to the later
            ' rules.
            If str条件タイトル.Contains("諸雑費の選択") Then

                If dicパラメータセンタ設定.ContainsKey("単価表機能設定") Then
                    Dim strAns As String = 自動積上_諸雑費の選択(str条件タイトル, lst, dicパラメータセンタ設定, str単価表コード, str歩掛年月)
                    If String.IsNullOrWhiteSpace(strAns) = False Then
                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", strAns)
                        gstr自動確定ログ &= vbTab & "⑤自動積上_諸雑費の選択[,]成功"
                        Return "完了"
                    End If
                End If
            End If

            ' A trailing full-width "－" second item is ignored here, so a two-item list can still
            ' reach the calculator-keyword match through its first item.
            If lst.Count = 1 OrElse (lst.Count = 2 AndAlso lst(1).Disp = "－") Then
                If String.IsNullOrWhiteSpace(lst(0).Disp) = False Then
                    If lst(0).Disp.StartsWith("#") OrElse lst(0).Disp.StartsWith("*#") Then

                        自動積上_積上単価表判定_発注図書とマスター電卓入力キーワードの一致判定_神奈川(strpdf条件, str条件タイトル, str数値入力値, lst, strGakusyuvalue, str発注者条件, str条件_発注者)

                    End If
                End If
            End If

            ' The skip rule, the sub-judgement and the single-item fallback below behave as in the
            ' Kanagawa routine, including dropping the consumed first PDF line.
            If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                If lst.Count = 1 Then
                    If StrConv(lst(0).Disp, VbStrConv.Narrow) = "-" Then
                        If str条件タイトル.Contains("補正") OrElse str条件タイトル.Contains("有無") OrElse str条件タイトル.Contains("低騒音") Then
                            '#/置き換え
                            For Each strItem As String In Split("時間的,夜間,小型車,除去,低騒音", ",")
                                If String.IsNullOrWhiteSpace(Split(strpdf条件, "[改行]")(0)) = False Then
                                    If Split(strpdf条件, "[改行]")(0).Contains(strItem) AndAlso str条件タイトル.Contains(strItem) Then
                                        Dim strPDF条件_先頭 As String = Split(strpdf条件, "[改行]")(0)
                                        Dim strGJyoken_Zendan As String = ""
                                        strGJyoken_Zendan = ViewModel_Kensaku.get発注書_条件リスト(str条件_発注者, strPDF条件_先頭, str条件タイトル, "", gdic設定)
                                        strGJyoken_Zendan = ViewModel_Kensaku.MojiSeiri_Itigenka(strGJyoken_Zendan)
                                        If getLstオリジナル名称(lst(0)).Trim = "-" AndAlso strGJyoken_Zendan.Contains("有") Then
                                            dicNet.Clear()
                                            dicNet.Add("strJyokenti", "")
                                            Return "完了"
                                        Else
                                            Dim strPDF条件_kai As String = ""
                                            For ix As Integer = 1 To Split(strpdf条件, "[改行]").Count - 1
                                                If String.IsNullOrWhiteSpace(strPDF条件_kai) = False Then
                                                    strPDF条件_kai &= "[改行]"
                                                End If
                                                strPDF条件_kai &= Split(strpdf条件, "[改行]")(ix)
                                            Next
                                            strpdf条件 = strPDF条件_kai
                                            gstrPDF条件_Work = strpdf条件
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        dicNet.Clear()
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        dicNet.Add("strJyokenti", getLstオリジナル名称(lst(0)))
                        gstr自動確定ログ &= vbTab & "⑦スキップの判定 -[,]成功"
                        Return "完了"
                    End If
                End If

                ' A False sub-judgement empties lst. Narrowing to one item records its original
                ' name as the learned value.
                If 自動積上_積上単価表_判定_神奈川_sub(str条件_発注者, lst, str条件タイトル, str夜間割増引継, str労務一括割増, strpdf条件, strM900_表題, dicパラメータセンタ設定, DicPdf明細一覧) = False Then
                    lst.Clear()
                ElseIf intLstCnt > lst.Count AndAlso lst.Count = 1 Then
                    gstr自動確定ログ &= vbTab & "⑧動積上_積上単価表_判定_神奈川_sub　夜間割増無し[,]成功"
                    strGakusyuvalue = getLstオリジナル名称(lst(0))
                End If


                ' The fallback applies only while nothing is learned and exactly one candidate
                ' remains.
                If gstr自動計上時の条件照合レベル指定フラグ.Trim <> "レベル１" Then
                    Dim Zensyoyouryou_J As New H2_SP_JyokenJIdo
                    '一箇所のみ単価表の条件の中で次条件の存在を確認しその結果で条件照合に移行する
                    If String.IsNullOrWhiteSpace(strGakusyuvalue) AndAlso lst.Count = 1 Then
                        自動積上_積上単価表_判定_マスタリスト1件(strpdf条件, lst, str条件_発注者, str条件タイトル, strGakusyuvalue)
                    End If
                End If
            End If


            ' No Kawasaki rule decided. The caller proceeds with the possibly narrowed lst and
            ' updated ByRef values.
            Return "継続"


        Catch ex As Exception
            ' Logged to the event log and the file log like the other routines in this file.
            myEventlog.WriteEntry(ex.Message,
                                                EventLogEntryType.Warning,
                                                1)
            myFilelog.Append(ex.Message,
                             EventLogEntryType.Warning,
                             1)
            Return ""
        End Try
    End Function

#End Region

End Class
