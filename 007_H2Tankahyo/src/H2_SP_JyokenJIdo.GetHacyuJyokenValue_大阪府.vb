' Resolves one order-document condition value for the current unit-price row from condition lines
' joined by "[改行]" and passed by reference in strPDF条件. Each line is matched through
' ViewModel_Kensaku.get発注書_条件リスト and handed to GetHacyuJyokenValue_sub, which decides the value
' from the unit-price table. Lines that yield nothing are set aside, and the next line is tried.
' GetHacyuJyokenValue_大阪府 first handles numeric search words and, for table codes starting with
' "B3K", merges companion spec, type and presence lines into one condition before calling the sub.
' On success strPDF条件 is rewritten to the lines still unused; on failure a message box is shown or
' the error is logged, and "" is returned.
Imports H2.Kiniri.[sub]
Imports SkClasses.Common
Imports System.Data.SqlClient

Partial Public Class H2_SP_JyokenJIdo

#Region "宣言"

#Region "/* 宣言 */"

#End Region


#End Region


    ''' <summary>
    ''' Walks the condition lines in order and returns a value only when exactly one line produced a
    ''' non-empty result from GetHacyuJyokenValue_sub. A success on the very first line stops the
    ''' walk at once. The ByRef strPDF条件 is rebuilt as lines are consumed and set aside, and it must
    ''' hold at least one line for the first lookup.
    ''' </summary>
    Private Function GetHacyuJyokenValue_東京都_その他(str発注者_条件 As String, strTankahyoMei As String, ByRef strPDF条件 As String, strM900_表題 As String, lstCombo As List(Of ListClass), intCurrentGyo As Integer, intGyo_JyokenOld_自動積上 As Integer, SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), intGyo_Jyoken As Integer, dic設定 As Dictionary(Of String, Object)) As String
        Try
            Dim objKensaku As New H2Classes.ViewModel.ViewModel_Kensaku()
            ' Split always gives at least one element, so index 0 exists even for an empty
            ' strPDF条件. This first line is only used to check that a selectable value exists
            ' before the loop starts.
            Dim strTargetPDF条件() As String = Split(strPDF条件, "[改行]")
            Dim str確認条件 As String = strTargetPDF条件(0)
            Dim str検索語 As String = ""
            ' str検索語 starts empty and is passed into each lookup. It is reset to empty before
            ' every later lookup, so each call starts from a clean search word.
            Dim strResGenbaJyoken As String = objKensaku.get発注書_条件リスト(str発注者_条件, str確認条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
            ' With no condition text and no match there is nothing to resolve, so the method
            ' returns quietly. A condition that is present but unmatched is reported to the user
            ' instead.
            If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                Return ""
            Else
                If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                    System.Windows.MessageBox.Show("1条件選択値が抽出できません")
                    Return ""
                End If
            End If

            ' The loop bound and each line index come from this snapshot of the original text.
            ' strPDF条件 itself is rewritten inside the loop.
            Dim strジュウマン As String = strPDF条件
            Dim strPDF_除外後 As String = ""
            Dim num該当件数 As Integer = 0
            Dim str該当値 As String = ""
            ' The line count is taken from the snapshot, so rebuilding strPDF条件 never changes how
            ' many iterations run. Each pass re-derives the line with the same Split.
            For i As Integer = 0 To Split(strジュウマン, "[改行]").Count - 1
                strResGenbaJyoken = Split(strジュウマン, "[改行]")(i)

                ' Unlike the pre-check, each line here is looked up again under the same title.
                ' This fresh result is what the sub receives.
                strResGenbaJyoken = objKensaku.get発注書_条件リスト(str発注者_条件, strResGenbaJyoken, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
                Dim strHacyuJyokenValue As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                ' A hit is counted and remembered, and the loop moves on. num該当件数 then decides
                ' whether the result is unambiguous.
                If Not String.IsNullOrWhiteSpace(strHacyuJyokenValue) Then
                    ' "完了" is treated as a marker meaning no lines remain, so it is cleared rather
                    ' than kept as condition text.
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso strPDF条件.Trim = "完了" Then strPDF条件 = ""
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso Not String.IsNullOrWhiteSpace(strPDF_除外後) Then strPDF条件 &= "[改行]"
                    num該当件数 += 1
                    str該当値 = strHacyuJyokenValue
                    ' On i = 0 the first line wins outright, with num該当件数 = 1. The tail then
                    ' returns str該当値 without scanning the remaining lines.
                    If i = 0 AndAlso Not String.IsNullOrWhiteSpace(strHacyuJyokenValue) Then Exit For
                    Continue For
                Else
                    ' On a miss, strPDF条件 becomes only the lines after i, and the failed line i
                    ' joins strPDF_除外後. For "A[改行]B[改行]C" failing at A, strPDF条件 becomes "B[改行]C"
                    ' and strPDF_除外後 becomes "A".
                    strPDF条件 = ""
                    For j As Integer = i + 1 To Split(strジュウマン, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strPDF条件) Then strPDF条件 &= "[改行]"
                        strPDF条件 &= Split(strジュウマン, "[改行]")(j)
                    Next
                    ' Set-aside lines are joined with the same "[改行]" separator. On success they
                    ' can then be appended back onto strPDF条件 as ordinary lines.
                    If Not String.IsNullOrWhiteSpace(strPDF_除外後) Then strPDF_除外後 &= "[改行]"
                    strPDF_除外後 &= Split(strジュウマン, "[改行]")(i)

                    ' When the failed line was the last one, nothing is left to check, and the
                    ' loop ends with the count as it stands.
                    If String.IsNullOrWhiteSpace(strPDF条件) Then Exit For
                    str確認条件 = Split(strPDF条件, "[改行]")(0)

                    str検索語 = ""
                    ' The next remaining line is looked up in advance. An unmatched line aborts
                    ' the whole method, so the loop never calls the sub with an empty match.
                    strResGenbaJyoken = objKensaku.get発注書_条件リスト(str発注者_条件, str確認条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
                    ' When no lines remain, or only the "完了" marker, a missing match just ends the
                    ' search without a message.
                    If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                        If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                            Return ""
                        End If
                    End If
                    If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then '条件リストから該当選択肢が存在しない場合
                        System.Windows.MessageBox.Show("2条件選択値が抽出できません")
                        Return ""
                    End If
                End If
            Next
            ' A single hit is accepted, and the set-aside lines are added back after the remaining
            ' ones. Zero hits or more than one hit both give "", so an ambiguous document resolves
            ' to nothing.
            If num該当件数 = 1 Then
                If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso Not String.IsNullOrWhiteSpace(strPDF_除外後) Then strPDF条件 &= "[改行]"
                strPDF条件 &= strPDF_除外後
                Return str該当値
            End If
            Return ""
        Catch ex As Exception
            ' Any exception is written to the event log and to the file log as a warning. The
            ' caller then gets "", which is the same as no match.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Resolves a condition in three stages: a numeric search word may be settled by carrying over
    ''' a distance or by relabelling a combo item; for "B3K" table codes, certain titles collect
    ''' several related lines into one combined condition for the sub; otherwise the generic
    ''' line-by-line retry runs. Each early return rewrites strPDF条件 from lstPDF条件, so lines
    ''' consumed by the title-specific stage drop out of the caller's text.
    ''' </summary>
    Private Function GetHacyuJyokenValue_大阪府(str発注者_条件 As String, strTankahyoMei As String, ByRef strPDF条件 As String, strM900_表題 As String, lstCombo As List(Of ListClass), intCurrentGyo As Integer, intGyo_JyokenOld_自動積上 As Integer, SentakuJyokenTitle As String, ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), intGyo_Jyoken As Integer, dic設定 As Dictionary(Of String, Object)) As String
        Dim lstPDF条件 As List(Of String) = Nothing
        Dim str発注書条件 As String = Nothing
        Dim strTarget発注書条件 As String = Nothing
        Dim str種類 As String = Nothing
        Dim str有無 As String = Nothing
        Dim str規格 As String = Nothing
        Dim str確認Old条件 As String = Nothing
        Try
            Dim objKensaku As New H2Classes.ViewModel.ViewModel_Kensaku()
            ' lstPDF条件 is a working copy that the title-specific branches shrink with RemoveAt.
            ' strPDF条件 changes only when a branch returns a value or during the generic retry.
            lstPDF条件 = Split(strPDF条件, "[改行]").ToList
            Dim strKakuninPDF条件() As String = Split(strPDF条件, "[改行]")
            Dim str確認条件 As String = strKakuninPDF条件(0)
            ' The original first line is kept so that the generic "規格" branch can drop it
            ' afterwards if it is still at the head of the list.
            str確認Old条件 = str確認条件
            Dim str検索語 As String = ""      '20190802 add
            ' This first match is the starting result for every later stage. Several branches
            ' clear it or extend it.
            Dim strResGenbaJyoken As String = objKensaku.get発注書_条件リスト(str発注者_条件, str確認条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
            ' Applies only when the title is not itself a numeric-input title and the search word
            ' read from the first line is a number, such as "12".
            If Not SentakuJyokenTitle.Contains("(実数入力") AndAlso IsNumeric(str検索語) Then
                ' A numeric distance is passed to GetHikitugiJyokenValue under the key
                ' "運搬距離(実数入力_", with fresh, empty companion arguments. A non-empty answer is
                ' returned at once; otherwise the normal stages continue.
                If strResGenbaJyoken.Contains("運搬距離") Then
                    Dim dic対象エリア As New Dictionary(Of String, String)
                    dic対象エリア.Add("運搬距離(実数入力_", str検索語)
                    Dim strSentakuJyokenTitle2 As String = ""
                    Dim strPDF条件2() As String = {}
                    Dim num引継 As Integer = 0
                    Dim lstJeokenMeisai2 As New List(Of Jyoken_Meisai)
                    Dim lstJyoken As New List(Of H2Classes.Model.JyokenClass)
                    ' The final True argument and the throw-away lists mean that only the returned
                    ' value is used here. lstJeokenMeisai and strPDF条件 are untouched on this path.
                    Dim strHacyuJyokenValue As String = GetHikitugiJyokenValue(intCurrentGyo, SentakuJyokenTitle, strSentakuJyokenTitle2, lstCombo, dic対象エリア, strPDF条件2, num引継, lstJyoken, lstJeokenMeisai2, True)
                    If String.IsNullOrWhiteSpace(strHacyuJyokenValue) Then
                    Else
                        Return strHacyuJyokenValue
                    End If
                ElseIf strResGenbaJyoken.Contains("不足分弁償金") AndAlso str検索語.Trim = "0" Then
                    For Each objListItem As ListClass In lstCombo
                        If objListItem.Disp.Contains("無") OrElse objListItem.Disp.Contains("なし") Then
                            objListItem.Disp = strResGenbaJyoken
                            str検索語 = ""
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The title-specific merging below applies only to unit-price table codes starting
            ' with "B3K". All other codes go straight to the generic retry.
            If H2_SP_Yobidashi.gstr単価表コード.StartsWith("B3K") Then
                Select Case SentakuJyokenTitle    '選択現場・選択条件タイトル
                    ' The concrete titles combine up to three lines: the spec line, then a
                    ' cement-type line appended without a separator, then a presence line. A
                    ' presence value containing "無" or "なし" replaces everything with the title,
                    ' where "規格" becomes "なし".
                    Case "ｺﾝｸﾘｰﾄ規格", "コンクリート規格", "生ｺﾝｸﾘｰﾄ規格"
                        strResGenbaJyoken = ""        '初期化
                        str規格 = SentakuJyokenTitle
                        str有無 = SentakuJyokenTitle.Replace("規格", "")
                        ' Each search loop below removes at most one line and stops at once with
                        ' Exit For. The loop bound was fixed when the loop began, so continuing
                        ' after a RemoveAt could skip a line or index past the end.
                        For i As Integer = 0 To lstPDF条件.Count - 1
                            str発注書条件 = lstPDF条件(i)
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("規格") AndAlso str発注書条件.Contains(str有無) Then         '発注書条件に条件付値が含まれていたら
                                strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                    strResGenbaJyoken = strTarget発注書条件     '発注書条件
                                    lstPDF条件.RemoveAt(i)
                                    Exit For
                                End If
                            End If
                        Next
                        ' The type line must contain the half-width "ｺﾝｸﾘ" and "種類". It is looked
                        ' up under the title with "規格" replaced by "ｾﾒﾝﾄ種類".
                        str規格 = SentakuJyokenTitle.Replace("規格", "ｾﾒﾝﾄ種類")
                        For i As Integer = 0 To lstPDF条件.Count - 1
                            str発注書条件 = lstPDF条件(i)
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("種類") AndAlso str発注書条件.Contains("ｺﾝｸﾘ") Then         '発注書条件に条件付値が含まれていたら
                                strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                    strResGenbaJyoken &= strTarget発注書条件.Trim
                                    lstPDF条件.RemoveAt(i)
                                    Exit For
                                End If
                            End If
                        Next
                        ' The presence line must contain " " followed by the title's "の有無" form,
                        ' so the name has to be preceded by a space. Only the text after "[イコール]"
                        ' is checked for "無" or "なし".
                        str規格 = SentakuJyokenTitle.Replace("規格", "の有無")
                        For i As Integer = 0 To lstPDF条件.Count - 1
                            str発注書条件 = lstPDF条件(i)
                            ' The line is removed even when its value is not "無" or "なし", so a
                            ' presence line that says "有" is consumed without changing the result.
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("有無") AndAlso str発注書条件.Contains("ｺﾝｸﾘ") AndAlso str発注書条件.Contains("[イコール]") AndAlso str発注書条件.Contains(" " & str規格) Then         '発注書条件に条件付値が含まれていたら
                                Dim str有無値() As String = Split(str発注書条件, "[イコール]")
                                strTarget発注書条件 = str有無値(1)
                                If strTarget発注書条件.Contains("無") OrElse strTarget発注書条件.Contains("なし") Then
                                    strResGenbaJyoken = SentakuJyokenTitle.Replace("規格", "なし")
                                End If
                                lstPDF条件.RemoveAt(i)
                                Exit For
                            End If
                        Next
                        ' Only a non-empty value commits the removals into strPDF条件. Otherwise the
                        ' generic retry runs with strPDF条件 unchanged and with the merged
                        ' strResGenbaJyoken.
                        Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                        If Not String.IsNullOrWhiteSpace(str単価表取出し規格) Then
                            If lstPDF条件 IsNot Nothing Then
                                If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                    strPDF条件 = String.Join("[改行]", lstPDF条件)
                                Else
                                    strPDF条件 = ""
                                End If
                            End If
                            Return str単価表取出し規格
                        End If
                    ' The joint-board type merges in its spec line only when the first lookup
                    ' matched. Once a spec line is found, the method returns the sub's result even
                    ' if it is empty, so this title never reaches the generic retry in that case.
                    Case "目地板の種類"
                        If Not String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                            str規格 = "目地板の規格"
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("規格") AndAlso str発注書条件.Contains("目地板") Then
                                    strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                    If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                        strResGenbaJyoken &= strTarget発注書条件
                                        lstPDF条件.RemoveAt(i)
                                        Exit For
                                    End If
                                End If
                            Next
                            ' strTarget発注書条件 starts as Nothing and is set only inside the loop
                            ' above. This test therefore means a "目地板" spec line was actually
                            ' matched.
                            If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                                If lstPDF条件 IsNot Nothing Then
                                    If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                        ' The type line that produced the first match may still be
                                        ' at the head of the list. It is dropped here because the
                                        ' sub has now decided that condition.
                                        str発注書条件 = lstPDF条件(0)
                                        If Not String.IsNullOrWhiteSpace(str発注書条件) AndAlso str発注書条件.Contains("目地板の種類") Then
                                            lstPDF条件.RemoveAt(0)      '単価表で条件決定したのを除去
                                        End If
                                        strPDF条件 = String.Join("[改行]", lstPDF条件)
                                    Else
                                        strPDF条件 = ""
                                    End If
                                End If
                                Return str単価表取出し規格
                            End If
                        End If
                    ' The bituminous-material title keeps the first match only if the first line
                    ' really mentions "瀝青材料". Otherwise the first matching such line is used
                    ' instead, and a second such line is then merged in.
                    Case "瀝青材料種類"
                        ' Index 0 is always present here, because nothing has been removed yet and
                        ' Split never returns an empty array.
                        str発注書条件 = lstPDF条件(0)
                        If str発注書条件 Is Nothing OrElse Not str発注書条件.Contains("瀝青材料") Then 'SentakuJyokenTitleから作った条件選択「アスファルト」が実行されず、「瀝青材料」を選択する場合があり。
                            strResGenbaJyoken = ""
                        End If
                        str規格 = "瀝青材料種類"
                        ' If the first match was discarded, the first "瀝青材料" line with a non-empty
                        ' lookup becomes the base result and is removed.
                        If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("瀝青材料") Then         '発注書条件に条件付値が含まれていたら
                                    strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                    If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                        strResGenbaJyoken = strTarget発注書条件
                                        lstPDF条件.RemoveAt(i)
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            ' If the first match was kept, its source line at the head of the list
                            ' is removed, so the next loop looks at a different bituminous line.
                            str発注書条件 = lstPDF条件(0)
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("瀝青材料") Then         '発注書条件に条件付値が含まれていたら
                                lstPDF条件.RemoveAt(0)
                            End If
                        End If
                        ' A second bituminous line refines the result. A lookup that contains the
                        ' current value replaces it: "A" with "A B" gives "A B". A lookup that
                        ' does not contain it is appended with a space: "A" with "C" gives "A C".
                        ' An empty current value is always replaced, because every string contains
                        ' "".
                        For i As Integer = 0 To lstPDF条件.Count - 1
                            str発注書条件 = lstPDF条件(i)
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("瀝青材料") Then         '発注書条件に条件付値が含まれていたら
                                strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                    If strTarget発注書条件.Contains(strResGenbaJyoken) Then
                                        strResGenbaJyoken = strTarget発注書条件
                                    Else
                                        If String.IsNullOrWhiteSpace(strResGenbaJyoken) OrElse Not strResGenbaJyoken.Contains(strTarget発注書条件) Then
                                            strResGenbaJyoken &= " " & strTarget発注書条件
                                        End If
                                    End If
                                    lstPDF条件.RemoveAt(i)
                                    Exit For
                                End If
                            End If
                        Next
                        ' As in the concrete case, removals reach strPDF条件 only when the sub
                        ' returns a value.
                        Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                        If Not String.IsNullOrWhiteSpace(str単価表取出し規格) Then
                            If lstPDF条件 IsNot Nothing Then
                                If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                    strPDF条件 = String.Join("[改行]", lstPDF条件)
                                Else
                                    strPDF条件 = ""
                                End If
                            End If
                            Return str単価表取出し規格
                        End If
                    Case "材料"
                        ' Only the two listed table codes merge material lines. For other codes
                        ' the "材料" title just has an asphalt density suffix trimmed.
                        If H2_SP_Yobidashi.gstr単価表コード.Contains("B3K00010-410040") OrElse H2_SP_Yobidashi.gstr単価表コード.Contains("B3K00010-410030") Then

                            ' A first line that mentions "材料" keeps the first match. Otherwise the
                            ' first plain "材料" line, one without "材料(" or "材料（", is looked up
                            ' under the title itself.
                            str発注書条件 = lstPDF条件(0)
                            If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("材料") Then
                            Else
                                strResGenbaJyoken = ""
                                For i As Integer = 0 To lstPDF条件.Count - 1
                                    str発注書条件 = lstPDF条件(i)
                                    '2021/02/24　単価表[改行]が追加(A)　START
                                    If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("材料") AndAlso Not str発注書条件.Contains("材料(") AndAlso Not str発注書条件.Contains("材料（") Then
                                        '2021/02/24　単価表[改行]が追加(A)　END
                                        strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                        If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                            strResGenbaJyoken = strTarget発注書条件
                                            lstPDF条件.RemoveAt(i)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Only these two base materials take a detail line. str規格 becomes, for
                            ' example, "材料(粒度調整砕石)", and that is the title for looking up a "材料("
                            ' or "材料（" line naming either material.
                            If strResGenbaJyoken = "粒度調整砕石" OrElse strResGenbaJyoken = "瀝青安定処理材" Then
                                str規格 = "材料(" & strResGenbaJyoken & ")"
                                For i As Integer = 0 To lstPDF条件.Count - 1
                                    str発注書条件 = lstPDF条件(i)
                                    If str発注書条件 IsNot Nothing AndAlso (str発注書条件.Contains("材料(") OrElse str発注書条件.Contains("材料（")) Then         '発注書条件に条件付値が含まれていたら
                                        If str発注書条件.Contains("粒度調整砕石") OrElse str発注書条件.Contains("瀝青安定処理材") Then
                                            strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                            If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                                ' A detail containing "各種" replaces the base value
                                                ' outright. Otherwise the same contain-or-append
                                                ' rule as the bituminous case applies.
                                                If strTarget発注書条件.Contains("各種") Then
                                                    strResGenbaJyoken = strTarget発注書条件
                                                Else
                                                    If strTarget発注書条件.Contains(strResGenbaJyoken) Then
                                                        strResGenbaJyoken = strTarget発注書条件
                                                    Else
                                                        strResGenbaJyoken &= " " & strTarget発注書条件
                                                    End If
                                                End If
                                                lstPDF条件.RemoveAt(i)
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                                ' After success, the head line is dropped if its left side, before
                                ' "[イコール]", ends with "材料". That is the material condition the sub
                                ' has just decided.
                                Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                                If Not String.IsNullOrWhiteSpace(str単価表取出し規格) Then
                                    If lstPDF条件 IsNot Nothing Then
                                        If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                            str発注書条件 = lstPDF条件(0)
                                            str規格 = Split(str発注書条件, "[イコール]")(0).Trim
                                            If str規格 IsNot Nothing AndAlso str規格.EndsWith("材料") Then '単価表で条件決定したのを除去
                                                lstPDF条件.RemoveAt(0)
                                            End If
                                            strPDF条件 = String.Join("[改行]", lstPDF条件)
                                        Else
                                            strPDF条件 = ""
                                        End If
                                    End If
                                    Return str単価表取出し規格
                                End If
                            End If
                        Else
                            ' Cuts the text before its last "(": "ｱｽﾌｧﾙﾄ 再生骨材(t/m3) ｱｽﾌｧﾙﾄの種類"
                            ' becomes "ｱｽﾌｧﾙﾄ 再生骨材".
                            If strResGenbaJyoken.Contains("ｱｽﾌｧﾙﾄ") AndAlso strResGenbaJyoken.Contains("t/m3)") Then
                                '20201029    "ｱｽﾌｧﾙﾄ 再生骨材(t/m3) ｱｽﾌｧﾙﾄの種類"で取り込まれる時があり、それに対応する    START
                                strResGenbaJyoken = strResGenbaJyoken.Substring(0, strResGenbaJyoken.LastIndexOf("("))
                                '20201029    "ｱｽﾌｧﾙﾄ 再生骨材(t/m3) ｱｽﾌｧﾙﾄの種類"で取り込まれる時があり、それに対応する    END
                            End If
                        End If

                    Case Else
                        ' Titles ending in the half-width "ｺﾝｸﾘｰﾄ規格" follow the same three-line
                        ' merge as the concrete case above. Here the type lookup title replaces
                        ' "規格" with "種類", and the presence line needs no leading space.
                        If SentakuJyokenTitle.EndsWith("ｺﾝｸﾘｰﾄ規格") Then
                            strResGenbaJyoken = ""        '初期化
                            str規格 = SentakuJyokenTitle
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("規格") AndAlso str発注書条件.Contains("ｺﾝｸﾘ") Then         '発注書条件に条件付値が含まれていたら
                                    strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                    If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                        strResGenbaJyoken = strTarget発注書条件     '発注書条件
                                        lstPDF条件.RemoveAt(i)
                                        Exit For
                                    End If
                                End If
                            Next
                            ' The type line is appended to the spec result with no separator,
                            ' after trimming. If no spec line matched, the type alone becomes the
                            ' result.
                            str規格 = SentakuJyokenTitle.Replace("規格", "種類")
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("種類") AndAlso str発注書条件.Contains("ｺﾝｸﾘ") Then         '発注書条件に条件付値が含まれていたら
                                    strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                    If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                        strResGenbaJyoken &= strTarget発注書条件.Trim
                                        lstPDF条件.RemoveAt(i)
                                        Exit For
                                    End If
                                End If
                            Next
                            ' As before, the presence line is consumed whatever its value. Only
                            ' "無" or "なし" turns the result into the title with "規格" replaced by
                            ' "なし".
                            str規格 = SentakuJyokenTitle.Replace("規格", "の有無")
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("有無") AndAlso str発注書条件.Contains("ｺﾝｸﾘ") AndAlso str発注書条件.Contains("[イコール]") AndAlso str発注書条件.Contains(str規格) Then         '発注書条件に条件付値が含まれていたら
                                    Dim str有無値() As String = Split(str発注書条件, "[イコール]")
                                    strTarget発注書条件 = str有無値(1)
                                    If strTarget発注書条件.Contains("無") OrElse strTarget発注書条件.Contains("なし") Then
                                        strResGenbaJyoken = SentakuJyokenTitle.Replace("規格", "なし")
                                    End If
                                    lstPDF条件.RemoveAt(i)
                                    Exit For
                                End If
                            Next
                            ' Removals reach strPDF条件 only on success; otherwise control continues
                            ' to the generic retry.
                            Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                            If Not String.IsNullOrWhiteSpace(str単価表取出し規格) Then
                                If lstPDF条件 IsNot Nothing Then
                                    If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                        strPDF条件 = String.Join("[改行]", lstPDF条件)
                                    Else
                                        strPDF条件 = ""
                                    End If
                                End If
                                Return str単価表取出し規格
                            End If
                        ElseIf SentakuJyokenTitle.EndsWith("規格") Then
                            ' Drops the trailing two-character "規格", so a title "X規格" gives "X" as
                            ' the name to search for.
                            str種類 = SentakuJyokenTitle.Substring(0, SentakuJyokenTitle.Length - 2)
                            ' A separate spec line is searched only when the head line is a
                            ' presence line rather than a spec line. Otherwise the first lookup
                            ' already holds the spec.
                            If Not lstPDF条件(0).Contains("規格") AndAlso lstPDF条件(0).Contains("有無") Then
                                str規格 = SentakuJyokenTitle
                                For i As Integer = 0 To lstPDF条件.Count - 1
                                    str発注書条件 = lstPDF条件(i)
                                    If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("規格") AndAlso str発注書条件.Contains(str種類) Then         '発注書条件に条件付値が含まれていたら
                                        strTarget発注書条件 = objKensaku.get発注書_条件リスト(str発注者_条件, str発注書条件, str規格, "", H2_SP_Yobidashi.gdic設定, str検索語)
                                        If Not String.IsNullOrWhiteSpace(strTarget発注書条件) Then
                                            strResGenbaJyoken = strTarget発注書条件
                                            lstPDF条件.RemoveAt(i)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Finds the presence line for the same name. It checks that the left
                            ' side of "[イコール]" names it before reading the value.
                            str規格 = SentakuJyokenTitle.Replace("規格", "")
                            For i As Integer = 0 To lstPDF条件.Count - 1
                                str発注書条件 = lstPDF条件(i)
                                If str発注書条件 IsNot Nothing AndAlso str発注書条件.Contains("有無") AndAlso str発注書条件.Contains(str規格) Then         '発注書条件に条件付値が含まれていたら
                                    ' A line without "[イコール]" splits into a single element, so
                                    ' str有無値(1) is reached only after the left side has been
                                    ' confirmed to contain the name.
                                    Dim str有無値() As String = Split(str発注書条件, "[イコール]")
                                    strTarget発注書条件 = str有無値(0).Trim
                                    If strTarget発注書条件.Contains(str規格) Then
                                        strTarget発注書条件 = str有無値(1) '発注書条件
                                        If strTarget発注書条件.Contains("無") OrElse strTarget発注書条件.Contains("なし") Then
                                            ' For a value like "無 X", trimming gives "無 X", and
                                            ' Substring(2) drops the marker and the space to give
                                            ' "X". For "なし X", Substring(2) leaves " X", which
                                            ' Trim turns into "X". A bare "無" with no space leaves
                                            ' the result unchanged.
                                            If strTarget発注書条件.Trim.Contains(" ") Then
                                                strResGenbaJyoken = strTarget発注書条件.Trim.Substring(2).Trim
                                            End If
                                        End If
                                        lstPDF条件.RemoveAt(i)
                                        Exit For
                                    End If
                                End If
                            Next
                            Dim str単価表取出し規格 As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                            If Not String.IsNullOrWhiteSpace(str単価表取出し規格) Then
                                If lstPDF条件 IsNot Nothing Then
                                    If lstPDF条件 IsNot Nothing AndAlso lstPDF条件.Count > 0 Then
                                        ' The original first line is removed only if it survived
                                        ' all the searches above and is still at the head, since
                                        ' the sub has just decided it.
                                        If str確認Old条件 IsNot Nothing AndAlso lstPDF条件(0) IsNot Nothing AndAlso lstPDF条件(0) = str確認Old条件 Then
                                            lstPDF条件.RemoveAt(0)
                                        End If
                                        strPDF条件 = String.Join("[改行]", lstPDF条件)
                                    Else
                                        strPDF条件 = ""
                                    End If
                                End If
                                Return str単価表取出し規格
                            End If
                        ElseIf SentakuJyokenTitle.Contains("境界ブロック使用量(実数入力") Then
                            '境界ブロック有無がない。なし
                        End If
                End Select
            End If

            '条件リストから該当選択肢が存在しない場合
            If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                Return ""
            Else
                ' Condition text with no match for its first line is reported to the user. Empty
                ' text with no match ends silently just above.
                If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                    System.Windows.MessageBox.Show("1条件選択値が抽出できません")
                    Return ""
                End If
            End If

            ' From here the logic follows GetHacyuJyokenValue_東京都_その他, except that the first
            ' success returns at once instead of counting hits. The first pass reuses the match
            ' built by the earlier stages instead of looking the line up again.
            Dim strジュウマン As String = strPDF条件
            Dim strPDF_除外後 As String = ""
            ' The iteration count comes from the strPDF条件 left after any title-specific branch
            ' fell through. Lines removed only from lstPDF条件 are still included.
            For i As Integer = 0 To Split(strジュウマン, "[改行]").Count - 1
                ' On the first pass, strResGenbaJyoken may be the merged value from a "B3K"
                ' branch. Later passes use the fresh lookup made at the end of the previous miss.
                Dim strHacyuJyokenValue As String = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, strResGenbaJyoken, lstJeokenMeisai, str検索語, dic設定, str確認条件)  '単価表で決定される条件の抽出
                If Not String.IsNullOrWhiteSpace(strHacyuJyokenValue) Then
                    ' On success the remaining lines come first and the set-aside lines follow.
                    ' With "A[改行]B" where A fails and B succeeds, and strPDF条件 still "B", the
                    ' caller receives "B[改行]A".
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso strPDF条件.Trim = "完了" Then strPDF条件 = ""
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso Not String.IsNullOrWhiteSpace(strPDF_除外後) Then strPDF条件 &= "[改行]"
                    strPDF条件 &= strPDF_除外後
                    Return strHacyuJyokenValue
                Else
                    ' Rebuilds strPDF条件 from the lines after i. Running out of lines ends the
                    ' method with "", and the failed line is never added to strPDF_除外後 in that
                    ' case.
                    strPDF条件 = ""
                    For j As Integer = i + 1 To Split(strジュウマン, "[改行]").Count - 1
                        If Not String.IsNullOrWhiteSpace(strPDF条件) Then strPDF条件 &= "[改行]"
                        strPDF条件 &= Split(strジュウマン, "[改行]")(j)
                    Next

                    If String.IsNullOrWhiteSpace(strPDF条件) Then Return ""
                    If Not String.IsNullOrWhiteSpace(strPDF_除外後) Then strPDF_除外後 &= "[改行]"
                    strPDF_除外後 &= Split(strジュウマン, "[改行]")(i)

                    ' The next remaining line becomes the check condition that is passed to the
                    ' sub on the next pass.
                    str確認条件 = Split(strPDF条件, "[改行]")(0)
                    str検索語 = ""
                    strResGenbaJyoken = objKensaku.get発注書_条件リスト(str発注者_条件, str確認条件, SentakuJyokenTitle, "", H2_SP_Yobidashi.gdic設定, str検索語)
                    ' When no lines remain, or only the "完了" marker, a missing match returns ""
                    ' without a message box.
                    If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                        If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then
                            Return ""
                        End If
                    End If
                    If String.IsNullOrWhiteSpace(strResGenbaJyoken) Then '条件リストから該当選択肢が存在しない場合
                        System.Windows.MessageBox.Show("2条件選択値が抽出できません")
                        Return ""
                    End If
                End If

            Next
            ' Reached only if the loop ends without either a success or one of the early returns
            ' inside it.
            Return ""

        Catch ex As Exception
            ' Errors, including any raised by the title-specific branches, are logged as warnings
            ' to the event log and the file log, and the caller gets "".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

End Class
