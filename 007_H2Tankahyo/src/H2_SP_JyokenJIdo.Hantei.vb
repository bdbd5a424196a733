' Picks which row of a condition combo list (ListClass items, Name as the result value and Disp as
' display text whose segments are separated by "[:]") matches an orderer's condition value. The
' entry point runs up to four passes: a code match against each Disp, string comparison, numeric
' comparison, and a containment check that only counts when exactly one row hits. The 東京都 orderer
' takes its own path through a mapping table and PDF condition lines. Shared state is global:
' gstrMode, gdic設定, gstrPDF条件, gstr単価表コード and flags are read, and gstr自動確定ログ gets tab-prefixed
' entries ending in "[,]成功" or "[,]失敗". On an exception each function logs a warning and returns
' "" (False for 排ガス判定), the same value as no match.
Option Explicit On
Option Strict Off

Imports H2.Kihon
Imports H2.Kiniri
Imports H2.Sekisan
Imports H2.Select
Imports H2.Innsatu
Imports SkClasses
Imports System.Windows.Input
Imports H2.Tankahyo.Printing_Common
Imports System.Data.SqlTypes
Imports System.Linq

Partial Public Class H2_SP_JyokenJIdo

#Region "判定処理共通"

    ''' <summary>
    ''' Returns the chosen row's Name, or "" when nothing or more than one row matches, and sets the
    ''' ByRef recListClass to the chosen row or Nothing. The passes run in order and each later pass
    ''' runs only while earlier ones left the result empty. lstCombo itself is not reordered or
    ''' replaced.
    ''' </summary>
    Public Function GetHacyuJyokenValue_sub_判定_sub(ByVal str区分 As String, ByVal str発注者_条件 As String, ByRef lstCombo As List(Of ListClass), ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str選択値 As String, str選択値_org As String, ByRef recListClass As ListClass) As String
        Try
            Dim vm_k As New H2Classes.ViewModel.ViewModel_Kensaku

            Dim dic設定 As New SkClasses.Common.Dictionary
            Dim b = gstr自動計上時の条件照合レベル指定フラグ
            Dim str判定 = ""
            Dim selstr As String = str選択値_org


            ' The 東京都 path returns directly, so recListClass is left as the caller passed it.
            If str発注者_条件 = "東京都" Then
                Return GetHacyuJyokenValue_sub_判定_東京都(str区分, str発注者_条件, lstCombo, SentakuJyokenTitle, str発注者条件値, str選択値, str判定)
            End If


            If String.IsNullOrWhiteSpace(str発注者条件値) Then Return ""


            Dim temp = SentakuJyokenTitle

            If String.IsNullOrWhiteSpace(SentakuJyokenTitle) = False AndAlso
               SentakuJyokenTitle.Length > 3 Then
                If SentakuJyokenTitle.StartsWith("J0") OrElse SentakuJyokenTitle.StartsWith("J1") Then
                    ' A title such as "J01施工量補正" becomes "施工量補正", and the same dash substitutions
                    ' are then applied to both sides so that selstr and temp compare consistently.
                    temp = temp.Substring(3) '条件タイトル先頭の記号を除去

                    selstr = str選択値_org.Replace("ー", "－").Replace("ｰ", "-") '選択値の長音記号を全て全角ハイフンに変換
                    temp = temp.Replace("ー", "－").Replace("ｰ", "-") '条件タイトルの長音記号を全て全角ハイフンに変換
                End If

            End If

            ' This keyword gate runs only when the stripped title is not already contained in the
            ' selection value.
            If String.IsNullOrWhiteSpace(SentakuJyokenTitle) = False AndAlso
                selstr.Contains(temp) = False Then
                ' Each entry is a group of keywords separated by "_". If the selection value
                ' contains any keyword of a group but the title contains none, the row set is
                ' rejected. For example, selection "夜間作業あり" with title "J01規格" returns "".
                For Each x In Split("時間的制約,夜間作業_作業時間_作業種別_諸雑費率_細別規格", ",")
                    Dim jyoukenに含む = False
                    Dim ba_condに含む = False
                    For Each y In Split(x, "_")
                        If str選択値_org.Contains(y) Then jyoukenに含む = True
                        If SentakuJyokenTitle.Contains(y) Then ba_condに含む = True
                    Next

                    If jyoukenに含む AndAlso ba_condに含む = False Then
                        '２つ目、３つ目の条件PDF条件にキーワードが含まっていたら、マスター条件タイトルにもそのキーワードが含まれることを必須にする
                        gstr自動確定ログ &= vbTab & "マスター条件タイトルにそのキーワードが含まれることを必須にする[,]失敗"
                        Return "" ' 次の積算条件へ
                    End If

                Next
            End If

            If gbln積上単価表の直接照合に継続を適用する単価表 AndAlso
               SentakuJyokenTitle.Length > 2 Then
                ' With the flag set, a title such as "W2幅員" requires "W2" to appear in the
                ' original selection value.
                If str選択値_org.Contains(SentakuJyokenTitle.Substring(0, 2)) = False Then
                    '実施設計の積算条件ごとに、コード行が連番になっているため
                    '例）発注者条件が「短徑40未満」で選択値が「集計」の条件でも、
                    '単価表の条件行が「A W600超1000迄」であれば、
                    '　　判定すると自動選択できてしまう場合がある
                    '　⇒発注者条件と、選択値に、カテゴリを表す値（W2などの）が含まれていない場合、次へ
                    gstr自動確定ログ &= vbTab & "マスターの条件タイトル先頭2文字が、発注者条件値に含まれていない[,]失敗"
                    Return "" ' 次の積算条件へ
                End If
            End If

            If gstrMode = "自動積上_引継判定" Then
                str発注者条件値 = 条件比較専用のキーワード置換(SentakuJyokenTitle, str発注者条件値)
            End If

            ' The returned code is normalised to wide, lower-case text with full-width spaces
            ' removed, so it can be compared with each row's first Disp segment normalised the
            ' same way. An empty code never matches.
            Dim cd As String = vm_k.get発注書_条件リスト(str発注者_条件, str選択値_org, SentakuJyokenTitle, "", gdic設定, "")

            cd = StrConv(cd, VbStrConv.Wide, 0).ToLower.Replace("　", "")

            Dim nameOfconditi As String = Nothing
            Dim listClassByCode As ListClass = Nothing
            Dim strJyokenti As String = ""
            Dim sougouJyokenti As String = ""

            For Each x In lstCombo
                ' Only the first "[:]" segment of Disp is treated as the row's code.
                Dim dispCode As String = Split(x.Disp, "[:]")(0)
                dispCode = StrConv(dispCode, VbStrConv.Wide, 0).ToLower.Replace("　", "")
                If String.IsNullOrWhiteSpace(cd) = False AndAlso cd = dispCode Then
                    'もともと共通分類が入っているデータにおいて、
                    '　共通分類に一致する選択値が存在した場合、
                    '文字列比較による判定結果がその他行になってしまう場合があるため、特別扱い

                    nameOfconditi = x.Name '（参考情報として待避しておく
                    ' A code hit is remembered separately and overrides the string-pass result
                    ' after the loop.
                    listClassByCode = x    '　　　選択エラーの不具合対策の候補に寄せる前確定）
                    strJyokenti = x.Name
                Else
                    ' The strJyokenti argument is overwritten inside the comparison, so only this
                    ' row's own result is used.
                    strJyokenti = 文字列比較による判定(x, str区分, SentakuJyokenTitle, str発注者条件値, str発注者_条件, strJyokenti, lstCombo)
                End If
                If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                    ' A second distinct hit clears the result and recListClass and stops the scan,
                    ' so an ambiguous set yields no choice.
                    If String.IsNullOrWhiteSpace(sougouJyokenti) = False Then
                        'No2925 不具合対応（その他仕様）_比較関数_手戻り.xlsx
                        '　概要：有効値が２つヒットしており、先頭で判定してしまっている

                        sougouJyokenti = ""
                        recListClass = Nothing
                        Exit For    ''総合条件がからむ条件判定で、総合条件①の判定結果が有効でも、総合条件②で判定が重複する場合がある
                    Else
                        sougouJyokenti = strJyokenti
                        recListClass = x
                        ' Outside 引継判定 mode the second comparison for this row is skipped and
                        ' scanning continues to detect duplicates. In 引継判定 mode the first hit ends
                        ' the scan.
                        If gstrMode = "自動積上_引継判定" = False Then Continue For
                        Exit For    ''Exit Forは、先頭の総合条件で判定して、もう上へ
                                    ''　No3697 要望（全般）_「引継条件_抜出」シートの自動選択確定_手戻り (1).xlsx
                    End If
                End If

                ' The same comparison is repeated with the raw selection value instead of the
                ' orderer's condition value. Duplicate handling matches the first comparison, but
                ' here only 引継判定 mode stops at the first hit.
                strJyokenti = 文字列比較による判定(x, str区分, SentakuJyokenTitle, str選択値, str発注者_条件, strJyokenti, lstCombo)
                If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                    If String.IsNullOrWhiteSpace(sougouJyokenti) = False Then
                        '総合条件がからむ条件判定で、総合条件①の判定結果が有効でも、総合条件②で判定結果が存在する場合
                        sougouJyokenti = ""
                        recListClass = Nothing
                        Exit For    ''総合条件がからむ条件判定で、総合条件①の判定結果が有効でも、総合条件②で判定が重複する場合がある
                    Else
                        sougouJyokenti = strJyokenti
                        recListClass = x

                        If gstrMode = "自動積上_引継判定" Then Exit For    ''Exit Forは、先頭の総合条件で判定して、もう上へ
                        ''　No3697 要望（全般）_「引継条件_抜出」シートの自動選択確定_手戻り (1).xlsx

                    End If
                End If

            Next

            strJyokenti = sougouJyokenti

            ' A code match always wins. It replaces an empty result, a different row, or a result
            ' that was cleared as a duplicate.
            If listClassByCode IsNot Nothing Then
                If recListClass Is Nothing Then
                    strJyokenti = nameOfconditi
                    recListClass = listClassByCode
                ElseIf recListClass Is listClassByCode = False Then
                    strJyokenti = nameOfconditi
                    recListClass = listClassByCode
                End If
            End If

            If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                gstr自動確定ログ &= vbTab & "共通①文字列比較による判定[,]成功"
            End If
            str判定 = strJyokenti

            ' Numeric pass. The selection value is normalised once, and each row's value is
            ' normalised inside 数値比較による判定.
            If String.IsNullOrWhiteSpace(strJyokenti) = True Then

                ' Both dash widths become "_" before the text is widened. The later parenthesis
                ' replacements map full-width to half-width first, so "（" and "(" both end as "_".
                Dim str選択値_数値比較 = skData.skReplace(str選択値, "－", "_")
                str選択値_数値比較 = skData.skReplace(str選択値_数値比較, "-", "_")

                str選択値_数値比較 = vm_k.GetHacyuJyokenValue_MojiSeiri(StrConv(str選択値_数値比較, VbStrConv.Wide, 0))
                str選択値_数値比較 = vm_k.MojiSeiri_Itigenka_単位削除(str選択値_数値比較)
                str選択値_数値比較 = 条件比較専用のキーワード置換(SentakuJyokenTitle, str選択値_数値比較)

                str選択値_数値比較 = skData.skReplace(str選択値_数値比較, " ", "_")
                str選択値_数値比較 = skData.skReplace(skData.skReplace(str選択値_数値比較, "（", "("), "(", "_")
                str選択値_数値比較 = skData.skReplace(skData.skReplace(str選択値_数値比較, "）", ")"), ")", "_")
                str選択値_数値比較 = StrConv(str選択値_数値比較, vbLowerCase)

                ' For each row, the compared text defaults to the first Disp segment, and the
                ' first segment for which PrmGet with the orderer name is non-empty replaces it.
                For Each x In lstCombo
                    Dim str発注者条件値_r = Split(x.Disp, "[:]")(0)

                    For Each y In Split(x.Disp, "[:]")
                        If String.IsNullOrWhiteSpace(skData.PrmGet(y, str発注者_条件)) = False Then
                            str発注者条件値_r = skData.PrmGet(y, str発注者_条件)
                            Exit For
                        End If
                    Next

                    Dim str発注者条件値_数値比較 = vm_k.GetHacyuJyokenValue_MojiSeiri(str発注者条件値_r)
                    ' Rows that fail the required-character check are not compared numerically.
                    If vm_k.GetHacyuJyokenValue_sub_判定_必須文字(str発注者条件値, str選択値, str選択値_org, str発注者条件値_数値比較, str発注者条件値_r, SentakuJyokenTitle) Then

                        strJyokenti = 数値比較による判定(strJyokenti, str選択値_数値比較, str選択値, str選択値_org, SentakuJyokenTitle, x, recListClass, str発注者_条件)
                        ' A second numeric hit makes the whole pass fail, with no row chosen,
                        ' instead of keeping the first hit.
                        If strJyokenti = "判定の重複" Then
                            str判定 = "" : recListClass = Nothing
                            gstr自動確定ログ &= vbTab & "共通③数値比較による判定 判定の重複[,]失敗"
                            Exit For
                        End If
                        If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                            str判定 = strJyokenti
                        End If
                    End If

                Next

            End If

            Dim hohuFlg As Integer = 0
            Dim bunrui As String = ""
            Dim rec As New ListClass

            '④包含関係での判定 '未判定の場合、最後に実施 __ タイトルによる一致も実施

            If String.IsNullOrWhiteSpace(str判定) = True Then
                ' Builds a "[,]"-joined list of every row's normalised value, so that the detail
                ' check can see all candidates while it examines one row.
                Dim lstCD As String = ""
                '共通項
                For Each x In lstCombo
                    Dim str発注者条件値_r = Split(x.Disp, "[:]")(0)

                    For Each y In Split(x.Disp, "[:]")
                        If String.IsNullOrWhiteSpace(skData.PrmGet(y, str発注者_条件)) = False Then
                            str発注者条件値_r = skData.PrmGet(y, str発注者_条件)
                            Exit For
                        End If
                    Next

                    Dim str発注者条件値_整理 = vm_k.GetHacyuJyokenValue_MojiSeiri(str発注者条件値_r)

                    If String.IsNullOrWhiteSpace(lstCD) = False Then
                        lstCD &= "[,]"
                    End If
                    lstCD &= str発注者条件値_整理
                Next
                Dim lstCDA() As String = Split(lstCD, "[,]")

                For Each x In lstCombo
                    Dim str発注者条件値_r = Split(x.Disp, "[:]")(0)
                    For Each y In Split(x.Disp, "[:]")
                        If String.IsNullOrWhiteSpace(skData.PrmGet(y, str発注者_条件)) = False Then
                            str発注者条件値_r = skData.PrmGet(y, str発注者_条件)
                            Exit For
                        End If
                    Next
                    Dim str発注者条件値_整理 = vm_k.GetHacyuJyokenValue_MojiSeiri(str発注者条件値_r)
                    If vm_k.GetHacyuJyokenValue_sub_判定_必須文字(str発注者条件値, str選択値, str選択値_org, str発注者条件値_整理, str発注者条件値_r, SentakuJyokenTitle) Then

                        ' Each hit increments hohuFlg and remembers the row. Only hohuFlg = 1 is
                        ' accepted, so zero hits and two or more hits both clear the result.
                        str判定 = vm_k.GetHacyuJyokenValue_条件詳細チェック(str発注者条件値_整理, str発注者条件値, x.Name, SentakuJyokenTitle, str選択値, lstCDA)

                        If String.IsNullOrWhiteSpace(str判定) = False Then
                            bunrui = str判定 : rec = x
                            hohuFlg += 1
                        End If
                    End If

                Next

                If hohuFlg = 1 Then
                    gstr自動確定ログ &= vbTab & "共通④タイトルを除いて包含関係[,]成功"
                    strJyokenti = bunrui : recListClass = rec
                Else
                    strJyokenti = ""
                    recListClass = Nothing
                End If
            End If

            ' When the numeric pass succeeded, strJyokenti and str判定 hold the same value here.
            Return strJyokenti

        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' SP_条件判定の一致検索部を独立
    ''' </summary>
    Public Function 文字列比較による判定(ByVal rec As ListClass, ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str発注者_条件 As String, ByVal strJyokenti As String, ByRef lst As List(Of ListClass)) As String
        ' Overload without a category, which passes "" as Kubun.
        Return 文字列比較による判定(rec, "", SentakuJyokenTitle, str発注者条件値, str発注者_条件, strJyokenti, lst)
    End Function

    ''' <summary>
    ''' If the first comparison finds nothing and Disp collapses to exactly two space-separated
    ''' words, the words are swapped and the comparison is retried. For example, "A W600超" is
    ''' retried as "W600超 A".
    ''' </summary>
    Public Function 文字列比較による判定(ByVal rec As ListClass, ByVal Kubun As String, ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str発注者_条件 As String, ByVal strJyokenti As String, ByRef lst As List(Of ListClass)) As String

        strJyokenti = 文字列比較による判定_sub(rec, Kubun, SentakuJyokenTitle, str発注者条件値, str発注者_条件, strJyokenti, lst)

        If String.IsNullOrWhiteSpace(strJyokenti) Then
            Dim tempStr = rec.Disp

            ' Full-width spaces become half-width and runs of spaces are squeezed to one, so the
            ' two-word test is not thrown off by spacing.
            tempStr = skData.skReplace(tempStr, "　", " ")
            While tempStr.Contains("  ")
                tempStr = skData.skReplace(tempStr, "  ", " ")
            End While

            If Split(tempStr, " ").Count = 2 Then
                Dim orgDisp = rec.Disp
                rec.Disp = Split(tempStr, " ")(1) & " " & Split(tempStr, " ")(0)

                strJyokenti = 文字列比較による判定_sub(rec, Kubun, SentakuJyokenTitle, str発注者条件値, str発注者_条件, strJyokenti, lst)
                ' rec.Disp is set back to the text it had on entry.
                rec.Disp = orgDisp
            End If
        End If

        Return strJyokenti
    End Function

    ''' <summary>
    ''' SP_条件判定の一致検索部を独立
    ''' </summary>
    Public Function 文字列比較による判定_sub(ByVal rec As ListClass, ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str発注者_条件 As String, ByVal strJyokenti As String, ByRef lst As List(Of ListClass)) As String
        ' Overload without a category, which passes "" as Kubun.
        Return 文字列比較による判定_sub(rec, "", SentakuJyokenTitle, str発注者条件値, str発注者_条件, strJyokenti, lst)
    End Function

    ''' <summary>
    ''' Tries to match the normalised selection value first against the row's Disp and then against
    ''' its Name. Each comparison uses the keyword-substituted form of Disp or Name, and the first
    ''' non-empty result is returned.
    ''' </summary>
    Public Function 文字列比較による判定_sub(ByVal rec As ListClass, ByVal Kubun As String, ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str発注者_条件 As String, ByVal strJyokenti As String, ByRef lst As List(Of ListClass)) As String
        Try
            Dim vm_k As New H2Classes.ViewModel.ViewModel_Kensaku

            '名称比較
            Dim tempRecDisp = 条件比較専用のキーワード置換チェック(lst, SentakuJyokenTitle, rec.Disp, str発注者_条件, "Disp")
            Dim recDisp As String = vm_k.GetHacyuJyokenValue_MojiSeiri(tempRecDisp)

            Dim str選択値 As String = str発注者条件値
            str選択値 = 条件比較専用のキーワード置換(SentakuJyokenTitle, str選択値)
            str選択値 = vm_k.GetHacyuJyokenValue_MojiSeiri(str選択値)

            Dim checkjyouken As String

            ' vm_k is a new instance for each call, so the category set here never carries over to
            ' another call.
            vm_k.HikitugiKubun = Kubun

            ' The log string is passed so the comparison can append to gstr自動確定ログ.
            strJyokenti = vm_k.GetHacyuJyokenValue_条件値一致(SentakuJyokenTitle, recDisp, str選択値, rec.Name, gstr自動確定ログ)
            If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                Return strJyokenti
            End If

            'コードでの判定
            checkjyouken = 条件比較専用のキーワード置換チェック(lst, SentakuJyokenTitle, rec.Name, str発注者_条件, "Name")
            strJyokenti = vm_k.GetHacyuJyokenValue_条件値一致(SentakuJyokenTitle, recDisp, str選択値, checkjyouken, gstr自動確定ログ)

            vm_k.HikitugiKubun = Nothing

            Return strJyokenti

        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Compares one row numerically. strJyokenti carries any earlier hit from the caller, and the
    ''' ByRef rec_jyoukennti receives the row on a first hit or Nothing on a duplicate.
    ''' </summary>
    Public Function 数値比較による判定(ByVal strJyokenti As String, ByVal str選択値_数値比較 As String, ByVal str選択値 As String, ByVal str選択値_org As String, ByVal SentakuJyokenTitle As String, ByVal rec As ListClass, ByRef rec_jyoukennti As ListClass, ByVal str発注者_条件 As String) As String
        Try
            Dim vm_k As New H2Classes.ViewModel.ViewModel_Kensaku

            ' Defaults to the first Disp segment, as in the caller.
            Dim str発注者条件値 = Split(rec.Disp, "[:]")(0)

            For Each x In Split(rec.Disp, "[:]")
                ' The segment is chosen with the authority name as the PrmGet key, as the caller
                ' chooses it.
                If String.IsNullOrWhiteSpace(skData.PrmGet(x, str発注者_条件)) = False Then
                    str発注者条件値 = skData.PrmGet(x, str発注者_条件)
                    Exit For
                End If
            Next


            Dim str発注者条件値_数値比較 As String = ""
            str発注者条件値_数値比較 = vm_k.GetHacyuJyokenValue_MojiSeiri(str発注者条件値)
            ' This value replaces the one from the line above, and the chain continues from the
            ' widened raw value.
            str発注者条件値_数値比較 = vm_k.MojiSeiri_Itigenka_単位削除(StrConv(str発注者条件値, VbStrConv.Wide, 0))

            str発注者条件値_数値比較 = 条件比較専用のキーワード置換(SentakuJyokenTitle, str発注者条件値_数値比較)

            ' Spaces, parentheses of either width and full-width dashes become "_", in step with
            ' the caller's normalisation of the selection value.
            str発注者条件値_数値比較 = skData.skReplace(str発注者条件値_数値比較, " ", "_")
            str発注者条件値_数値比較 = skData.skReplace(skData.skReplace(str発注者条件値_数値比較, "（", "("), "(", "_")
            str発注者条件値_数値比較 = skData.skReplace(skData.skReplace(str発注者条件値_数値比較, "）", ")"), ")", "_")
            str発注者条件値_数値比較 = skData.skReplace(str発注者条件値_数値比較, "－", "_")

            str発注者条件値_数値比較 = vm_k.GetHacyuJyokenValue_MojiSeiri(str発注者条件値_数値比較)

            ' On no numeric match, strJyokenti is returned unchanged, which keeps any earlier hit.
            If vm_k.GetHacyuJyokenValue_数値比較(str選択値_数値比較, str発注者条件値_数値比較) Then
                If String.IsNullOrWhiteSpace(strJyokenti) = False Then
                    ' If exactly one of the earlier hit and the selection value contains "再生",
                    ' this row is ignored and the earlier hit is kept. For example, an earlier hit
                    ' "再生材" with selection "新材" is not a duplicate.
                    If (strJyokenti.Contains("再生") AndAlso str選択値.Contains("再生") = False) OrElse
                       (strJyokenti.Contains("再生") = False AndAlso str選択値.Contains("再生")) Then  '再生　判定による不整合発生
                        '判定処理をスキップ
                    Else
                        ' The marker "判定の重複" is what makes the caller abandon the numeric pass.
                        strJyokenti = "判定の重複" : rec_jyoukennti = Nothing
                        Return strJyokenti
                    End If

                Else
                    gstr自動確定ログ &= vbTab & "③数値比較による判定[,]成功"
                    strJyokenti = rec.Name : rec_jyoukennti = rec
                End If
            End If

            Return strJyokenti

        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Handles the 東京都 orderer using a single-row shortcut, the 条件対応表 mapping with PDF condition
    ''' lines, a 施工量補正 numeric-entry rule and a number-prefix match on Disp. Returns a row Name, a
    ''' "実数入力:" value, the selection value, or "".
    ''' </summary>
    Public Function GetHacyuJyokenValue_sub_判定_東京都(ByVal str区分 As String, ByVal str発注者_条件 As String, ByVal lstCombo As List(Of ListClass), ByVal SentakuJyokenTitle As String, ByVal str発注者条件値 As String, ByVal str選択値 As String, ByVal strJyokenti As String) As String
        Dim bl_条件対応表 As Boolean = False
        Try
            If str発注者_条件 = "東京都" Then
                ' A list whose only row is "入力必要なし" is chosen without any further checks.
                If lstCombo.Count = 1 AndAlso lstCombo(0).Name.Trim = "入力必要なし" Then
                    strJyokenti = lstCombo(0).Name
                    Return strJyokenti
                End If

                ' The mapping table is used only when the setting exists and is a Dictionary(Of
                ' String, Object); otherwise both mapping-based blocks are skipped.
                Dim dic設定条件 As New Dictionary(Of String, Object)
                'dic設定を元に処理する
                If gdic設定.ContainsKey("東京都_条件対応表") AndAlso
                    TypeOf (gdic設定("東京都_条件対応表")) Is Dictionary(Of String, Object) Then
                    dic設定条件 = gdic設定("東京都_条件対応表")
                    bl_条件対応表 = True
                End If

                Dim jyoukenNnum As String = ""
                Dim shoukeibikakusyusei_flag = False

                If bl_条件対応表 _
                    And String.IsNullOrWhiteSpace(SentakuJyokenTitle) = False _
                    AndAlso SentakuJyokenTitle.Contains("小型車割増") Then
                    '"小型車割増区分:２車線未満　（小型車割増）,大型車"

                    Dim stitle = "小型車割増区分"
                    ' An entry matches when the second "[,]" part of its value, read from its
                    ' third character, equals "小型車割増区分" or the title. The first character of its
                    ' key is taken as the PDF condition number.
                    For Each ko In dic設定条件
                        If Split(ko.Value, "[,]").Count > 1 AndAlso
                           Split(ko.Value, "[,]")(1).Length > 2 AndAlso
                           (Split(ko.Value, "[,]")(1).Substring(2) = stitle OrElse
                            Split(ko.Value, "[,]")(1).Substring(2) = SentakuJyokenTitle) Then

                            jyoukenNnum = ko.Key.Substring(0, 1)

                            ' gstrPDF条件 holds lines separated by "[改行]"; a line belongs to a
                            ' condition when it starts with that number.
                            For Each line In Split(gstrPDF条件, "[改行]")
                                If String.IsNullOrWhiteSpace(line) = False AndAlso
                                            line.Substring(0, 1) = jyoukenNnum Then

                                    shoukeibikakusyusei_flag = True
                                    Exit For
                                End If
                            Next

                        End If

                    Next

                    '一致する条件がPDFになかったが、リストコンボは小型車割増あり
                    If shoukeibikakusyusei_flag = False Then
                        ' With no matching PDF line, the result is the first row whose Disp
                        ' contains "無". When the first row's Disp contains "なし", the first row is
                        ' returned.
                        For Each line In lstCombo
                            If line.Disp.Contains("無") OrElse
                               lstCombo(0).Disp.Contains("なし") Then
                                strJyokenti = line.Name
                                Return strJyokenti
                            End If
                        Next
                    End If
                End If

                '施工量補正_2車線未満
                'J02ヒット時のJ01判定をパスする場合に通る
                If bl_条件対応表 _
                    And SentakuJyokenTitle.Contains("施工量補正") Then
                    ' For entries whose value is a string mentioning 施工量区分 or 施工量補正, the first PDF
                    ' line that starts with the key's first character and is numeric after it
                    ' decides the result.
                    For Each ko In dic設定条件
                        If TypeOf ko.Value Is String AndAlso
                           (ko.Value.contains("施工量区分") = True OrElse ko.Value.contains("施工量補正") = True) Then

                            Dim lineNumStr = ko.Key.Substring(0, 1)

                            For Each line In Split(gstrPDF条件, "[改行]")
                                If String.IsNullOrWhiteSpace(line) = False AndAlso line.Length > 0 AndAlso
                                   line.Substring(0, 1) = lineNumStr AndAlso
                                   IsNumeric(line.Substring(1)) Then
                                    str発注者条件値 = line

                                    ' For example, line "3120" gives "実数入力:120", while "30" gives
                                    ' "", meaning no quantity correction.
                                    If line.Length > 1 AndAlso
                                       IsNumeric(line.Substring(1)) AndAlso
                                       CDec(line.Substring(1)) = 0 Then
                                        Return ""
                                    Else
                                        Return "実数入力:" & line.Substring(1)
                                    End If

                                End If

                            Next
                        End If

                        If shoukeibikakusyusei_flag = True Then Exit For
                    Next
                End If

                ' Narrowed and upper-cased so the letter prefix compares regardless of width or
                ' case. For example, title "A1施工量補正" with selection "a5" returns "a5" unchanged.
                Dim selectvalue As String = StrConv(StrConv(str選択値, VbStrConv.Narrow, 0), VbStrConv.Uppercase, 0)
                If SentakuJyokenTitle.Length > 2 AndAlso
                    SentakuJyokenTitle.Substring(2).Contains("施工量補正") AndAlso
                    selectvalue.Length > 1 AndAlso
                    selectvalue.Substring(0, 1) = SentakuJyokenTitle.Substring(0, 1) AndAlso
                    IsNumeric(selectvalue.Substring(1)) Then

                    Return str選択値
                End If

                ' When the 単価表 code is longer than three characters and does not start with "B3",
                ' a selection and title that both start with letters must share that letter. For
                ' example, title "A…" with selection "B2" skips the row search.
                Dim isHit As Boolean = True
                If gstr単価表コード.Length > 3 AndAlso
                   gstr単価表コード.StartsWith("B3") = False AndAlso
                   SentakuJyokenTitle.Length > 1 AndAlso
                   skData.Isアルファベット(SentakuJyokenTitle.Substring(0, 1)) AndAlso
                   str選択値.Length > 1 AndAlso
                   skData.Isアルファベット(str選択値.Substring(0, 1)) AndAlso
                   StrConv(StrConv(str選択値.Substring(0, 1), VbStrConv.Narrow, 0), VbStrConv.Uppercase, 0) <> StrConv(StrConv(SentakuJyokenTitle.Substring(0, 1), VbStrConv.Narrow, 0), VbStrConv.Uppercase, 0) Then

                    isHit = False
                End If

                If isHit Then

                    For Each ko In lstCombo
                        Dim key = StrConv(ko.Disp, VbStrConv.Narrow, 0)

                        ' The separator is the first of ".", ":", "_", " " found in the first
                        ' three characters. If none is found it stays "", and Split then returns
                        ' the whole text, which must then be numeric.
                        Dim key_s As String = ""
                        If ko.Disp.Length >= 3 AndAlso key.Substring(0, 3).Contains(".") Then
                            key_s = "."
                        ElseIf ko.Disp.Length >= 3 AndAlso key.Substring(0, 3).Contains(":") Then
                            key_s = ":"
                        ElseIf ko.Disp.Length >= 3 AndAlso key.Substring(0, 3).Contains("_") Then
                            key_s = "_"
                        ElseIf ko.Disp.Length >= 3 AndAlso key.Substring(0, 3).Contains(" ") Then
                            key_s = " "
                        End If

                        ' The number before the separator is compared as an integer with the
                        ' selection value after its first character. For example, Disp "2.幅員"
                        ' matches selection "A2".
                        If IsNumeric(Split(key, key_s)(0)) AndAlso
                           str選択値.Length > 1 AndAlso
                           IsNumeric(str選択値.Substring(1)) AndAlso
                           CInt(str選択値.Substring(1)) = CInt(Split(key, key_s)(0)) Then

                            strJyokenti = ko.Name
                            Return strJyokenti

                        End If
                    Next

                End If

            End If

            Return ""

        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' True when any element from splitting the master value with 排ガス判定_sub equals any element from
    ''' the orderer value. An exception gives False.
    ''' </summary>
    Public Function 排ガス判定(ByVal str発注者 As String, ByVal strマスタ As String) As Boolean
        Try
            Dim lstArray発注者 As String() = 排ガス判定_sub(str発注者)
            Dim lstArrayマスタ As String() = 排ガス判定_sub(strマスタ)

            For Each strマスタ値 In lstArrayマスタ
                For Each str発注者値 In lstArray発注者
                    If strマスタ値 = str発注者値 Then
                        Return True
                    End If
                Next
            Next
            Return False
        Catch ex As System.Exception
            Return False
        End Try
    End Function

#End Region

End Class
