' Loads a tab-separated correspondence table into a settings dictionary and uses it to rewrite the
' display texts of a condition combo list. 施工P条件名対応 parses the text after its marker into a
' dictionary keyed by a group letter, and by that letter plus a code, and stores it under
' "東京都_条件対応表". The other two functions read that key from gdic設定, so the dictionary must already
' hold it. 東京都対応_条件リスト finds a row's group letter and passes each combo item's text through
' get_JyokenList_名称_sub, which rewrites matching texts as a two-digit code, a colon and the table
' name. Errors are logged rather than thrown.
Option Explicit On

Imports SkClasses.Common.SkStringMath
Imports System.Windows

Partial Public Class H2_ViewModelClass


    ''' <summary>
    ''' 施工P条件名対応設定読込
    ''' </summary>
    Public Function 施工P条件名対応(strRec As String, ByRef dic設定 As Dictionary(Of String, Object),
                              ByRef str施工P条件名対応 As String) As Boolean
        Try
            Dim dic As New SkClasses.Common.Dictionary

            Dim strIns As String
            ' Keeps the text after the marker and one separator character; when the marker is
            ' absent InStr gives 0, so the slice starts at character Len+1 of the whole record.
            strIns = Mid(strRec, InStr(strRec, "施工P条件名対応") + Len("施工P条件名対応") + 1)
            Dim dicJyoken As New Dictionary(Of String, Object)
            Dim rec As String
            ' Each tab-separated field is one record; after double quotes are stripped, only
            ' records with exactly five "[,]" fields are used, fields 1 to 4 carrying key, value
            ' and two extra columns.
            For Each rec In Split(strIns, vbTab)
                rec = skData.skReplace(rec, Chr(34), "")
                Dim dat() As String = Split(rec, "[,]")
                If dat.Count = 5 Then
                    Dim strKey As String = dat(1)
                    Dim strValue As String = dat(2)

                    ' A "[:]" suffix on the key is a selection condition; appending it to the
                    ' value carries it into the stored entry text, and it also becomes part of the
                    ' member key below.
                    If Split(dat(1), "[:]").Count > 1 Then
                        strValue &= "[:]" & Split(dat(1), "[:]")(1)
                    End If
                    ' Numeric group prefixes become letters via Chr(64 + n), e.g. "3_..." becomes
                    ' "C_...", so numbered and lettered data share the same keys.
                    If IsNumeric(Split(strKey, "_")(0)) Then
                        strKey = Chr(64 + CInt(Split(strKey, "_")(0))) & "_" & Split(strKey, "_")(1)
                    End If
                    ' The first record of each group also stores a group entry under the bare
                    ' letter: the key text after "_" plus the fourth and fifth fields, joined by
                    ' "[,]".
                    If Not dicJyoken.ContainsKey(Split(strKey, "_")(0)) Then
                        dicJyoken.Add(Split(strKey, "_")(0), strKey.Substring(strKey.IndexOf("_") + 1) & "[,]" & dat(3) & "[,]" & dat(4))
                    End If
                    ' Only values whose prefix before "_" is numeric, or a letter followed by two
                    ' digits, get a member entry; OrElse skips the Substring test for numeric
                    ' prefixes, and a shorter non-numeric prefix makes Substring throw into the
                    ' Catch.
                    If IsNumeric(Split(strValue, "_")(0)) OrElse
                        (skData.Isアルファベット(CChar(strValue.Substring(0, 1))) = True AndAlso
                            IsNumeric(Split(strValue, "_")(0).Substring(1, 2))) Then
                        ' Member key is group letter + value prefix + "_" and the condition when
                        ' the key carries one, e.g. "C" + "01" gives "C01"; a repeated key only
                        ' shows a message and the first entry is kept.
                        If dicJyoken.ContainsKey(Split(strKey, "_")(0) & Split(strValue, "_")(0) &
                                                 If(Split(strKey, "[:]").Count = 2, "_" & Split(strKey, "[:]")(1), "")) Then
                            MessageBox.Show("条件名読込データに重複があります。元データを修正してください。→" & Split(strKey, "_")(0) &
                                            Split(strValue, "_")(0) & "　" & Split(strValue, "_")(1) & "[,]" & dat(3) & "[,]" & dat(4))
                        Else
                            Dim hasu As String = ""
                            If Split(strKey, "[:]").Count = 2 Then
                                hasu = "_" & Split(strKey, "[:]")(1)
                            End If
                            ' Member value is the value text after its first "_" (with any
                            ' appended condition) plus the fourth and fifth fields, joined by
                            ' "[,]"; get_JyokenList_名称_sub later splits it on "[,]", "[|]" and
                            ' "[:]".
                            dicJyoken.Add(Split(strKey, "_")(0) & Split(strValue, "_")(0) & hasu,
                                          Split(strValue, "_")(1) & "[,]" & dat(3) & "[,]" & dat(4))

                        End If

                    End If
                End If
            Next
            dic.ValueSet(dic設定, "東京都_条件対応表", dicJyoken)
            ' The raw record is handed back; blank input falls back to the marker text itself.
            str施工P条件名対応 = strRec
            If String.IsNullOrWhiteSpace(str施工P条件名対応) Then
                str施工P条件名対応 = "施工P条件名対応"
            End If
            Return True

        Catch ex As Exception
            ' A failure is logged, shown to the user, and reported by False so the caller knows
            ' the table wasn't stored.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(" 施工P条件名対応の処理に失敗しました。")
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Rewrites the display texts of the combo list for condition row intGyo_jyoken in place and
    ''' returns that same list.
    ''' </summary>
    Public Function 東京都対応_条件リスト(intGyo_jyoken As Integer,
                                    ByRef lstCombo As List(Of ListClass),
                                    lstJyoken_Meisai As List(Of Jyoken_Meisai)) As List(Of ListClass)
        Try
            ' A missing table key throws here, and the Catch returns the list unchanged.
            Dim dic As Dictionary(Of String, Object) = CType(gdic設定("東京都_条件対応表"), Dictionary(Of String, Object))


            ' For row 2 where 歩車道境界ブロック_判定 holds, the only choice is "実数入力" and row 1's selection
            ' contains "材料別途", the list is emptied so no choice is offered.
            If intGyo_jyoken = 2 AndAlso 歩車道境界ブロック_判定(gstr単価表コード, lstJyoken_Meisai) AndAlso lstCombo IsNot Nothing AndAlso lstCombo.Count = 1 AndAlso
                lstCombo(0).Name = "実数入力" AndAlso lstJyoken_Meisai(1).選択条件.Contains("材料別途") Then
                lstCombo.Clear()
                Return lstCombo
            End If

            ' An empty table leaves every display text untouched.
            If dic.Count > 0 Then
                Dim strタイトル As String = lstJyoken_Meisai(intGyo_jyoken).タイトル
                Dim str東京都条件対応_タイトル As String = get_東京都条件対応_タイトル(strタイトル,
                                                                               intGyo_jyoken, lstJyoken_Meisai)
                ' Only the first character is kept, since table keys start with that group letter.
                If str東京都条件対応_タイトル.Length > 0 Then
                    str東京都条件対応_タイトル = str東京都条件対応_タイトル.Substring(0, 1)
                End If
                '条件欄ComboBox
                For Each ls As ListClass In lstCombo
                    ' When the rewritten text contains "[|]", the item keeps its own prefix before
                    ' "_" and takes only the part after the first "[|]"; otherwise the rewritten
                    ' text replaces Disp whole.
                    If Split(get_JyokenList_名称_sub(str東京都条件対応_タイトル, ls.Disp, lstJyoken_Meisai), "[|]").Count > 1 Then
                        ls.Disp = Split(ls.Disp, "_")(0) & "_" & Split(get_JyokenList_名称_sub(str東京都条件対応_タイトル, ls.Disp, lstJyoken_Meisai), "[|]")(1)
                    Else
                        ls.Disp = get_JyokenList_名称_sub(str東京都条件対応_タイトル, ls.Disp, lstJyoken_Meisai)
                    End If
                Next

                ' Extra entries from the table are appended only when Hantei_TokyoJyokenTuika
                ' approves this row and price table code.
                If Hantei_TokyoJyokenTuika(intGyo_jyoken, gstr単価表コード, gdic設定) Then
                    '東京都部署選択
                    '条件の固定値以外設定
                    '追加
                    東京都対応_条件リスト_追加分(intGyo_jyoken, gstr単価表コード, lstCombo, dic)
                End If
            End If
            Return lstCombo

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return lstCombo
        End Try
    End Function

    ''' <summary>
    ''' Matches the display text against the entries of group str条件記号 and rewrites it as "nn:" plus
    ''' the entry name; the result is returned and also written back through the ByRef parameter.
    ''' </summary>
    Private Function get_JyokenList_名称_sub(str条件記号 As String,
                                        ByRef strRec_disp As String,
                                        lstJyokenMeisai As List(Of Jyoken_Meisai)) As String
        Try
            Dim SkMath As New SkStringMath
            Dim Dic As New SkClasses.Common.Dictionary
            ' A plain colon, distinct from the "[:]" separator used inside table values.
            Dim gyoState As String = ":"
            Dim dicJyoken As New Dictionary(Of String, Object)
            ' The inner scan below walks this copy while the outer loop walks the stored table.
            Dic.dicCopy(dicJyoken, CType(gdic設定("東京都_条件対応表"), Dictionary(Of String, Object)))
            ' Entries are typed Object, so Key and Value resolve late-bound; the bare group-letter
            ' entry also passes StartsWith, but the Key.Length > 1 tests stop it producing a
            ' result.
            For Each rec As Object In gdic設定("東京都_条件対応表")
                If rec.Key.StartsWith(str条件記号) <> False Then
                    '複数の選択条件との合致がある
                    Dim is条件合致 As Boolean = True
                    ' Text after "[:]" in the entry name is a list of space-separated tokens
                    ' (full-width spaces too) that must all match some row's first 選択条件 field: a
                    ' token starting with "'" must equal it once quotes are removed, others need
                    ' only be contained in it.
                    If Split(Split(rec.Value, "[,]")(0), "[:]").Count > 1 Then

                        Dim str比較条件 As String = Split(Split(rec.Value, "[,]")(0), "[:]")(1)
                        str比較条件 = skData.skReplace(str比較条件, "　", " ")
                        For Each str As String In Split(str比較条件, " ")
                            If Not String.IsNullOrWhiteSpace(str) Then
                                is条件合致 = False
                                For Each rec1 As Jyoken_Meisai In lstJyokenMeisai
                                    If str.Trim.StartsWith("'") Then
                                        If Split(rec1.選択条件, "[,]")(0) = skData.skReplace(str, "'", "").Trim Then
                                            is条件合致 = True
                                            Exit For
                                        End If
                                    Else
                                        If Split(rec1.選択条件, "[,]")(0).Contains(str) Then
                                            is条件合致 = True
                                            Exit For
                                        End If
                                    End If

                                Next
                                ' One unmatched token disqualifies the entry; an entry with no
                                ' condition always qualifies.
                                If is条件合致 = False Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If is条件合致 Then

                        ' Target is the normalized part after "_" in the entry's third field when
                        ' that field has one, else the raw first field.
                        Dim str比較対象 As String = ""
                        If Split(rec.Value, "[,]").Count > 2 AndAlso Split(Split(rec.Value, "[,]")(2), "_").Count > 1 Then
                            str比較対象 = Split(Split(rec.Value, "[,]")(2), "_")(1)
                            str比較対象 = get_JyokenList_sub(str比較対象)
                        Else
                            str比較対象 = Split(rec.Value, "[,]")(0)
                        End If


                        Dim str検索対象 As String = strRec_disp
                        ' First rule: when the normalized display equals the target and key
                        ' characters 1–2 are numeric, the entry is used unless the target is also
                        ' the normalized name of another entry in the group.
                        str検索対象 = get_JyokenList_sub(str検索対象)

                        '検索
                        If rec.Key.Length > 1 AndAlso Split(rec.Value, "[,]").Count > 2 AndAlso
                        Split(Split(rec.Value, "[,]")(2), "_").Count > 1 AndAlso str検索対象 = str比較対象 AndAlso IsNumeric(rec.Key.Substring(1, 2)) Then
                            '検索対象と比較条件が合致している
                            Dim is対応有り As Boolean = False
                            ' Scans for a same-group entry whose own target differs but whose
                            ' normalized name equals this target; finding one leaves the decision
                            ' to the second rule.
                            For Each rec1 As KeyValuePair(Of String, Object) In dicJyoken
                                If rec1.Key.StartsWith(str条件記号) <> False Then
                                    Dim str比較対象1 As String = ""
                                    If Split(rec1.Value, "[,]").Count > 2 AndAlso Split(Split(rec1.Value, "[,]")(2), "_").Count > 1 Then
                                        str比較対象1 = Split(Split(rec1.Value, "[,]")(2), "_")(1)
                                        str比較対象1 = get_JyokenList_sub(str比較対象1)
                                    Else
                                        str比較対象1 = Split(rec1.Value, "[,]")(0)
                                    End If

                                    If str比較対象1 <> str比較対象 Then
                                        Dim strRec1 As String = Split(rec1.Value, "[,]")(0)
                                        strRec1 = get_JyokenList_sub(strRec1)

                                        '検索
                                        If str比較対象 = strRec1 Then
                                            is対応有り = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next

                            If is対応有り = False Then

                                ' Key "C07" passes 7 with format "D2", followed by the colon and
                                ' the name before "[|]" and "[:]"; Exit For leaves the outer loop,
                                ' so the first qualifying entry wins.
                                Dim resKey As String = SkMath.StrSuti("D2", CInt(rec.Key.Substring(1, 2)))
                                strRec_disp = resKey & gyoState &
                                    Split(Split(Split(rec.Value, "[,]")(0), "[|]")(0), "[:]")(0)
                                Exit For
                            End If
                        End If

                        ' Second rule compares the display, minus a numeric "nn_" prefix, with the
                        ' entry name before "[|]" and "[:]", both normalized.
                        Dim str検索対象1 As String = strRec_disp
                        If Split(strRec_disp, "_").Count > 1 AndAlso IsNumeric(Split(strRec_disp, "_")(0)) Then
                            str検索対象1 = strRec_disp.Substring(strRec_disp.IndexOf("_") + 1)
                        End If
                        str検索対象1 = get_JyokenList_sub(str検索対象1)
                        Dim str検索対象2 As String = ""
                        If Split(rec.Value, "[,]").Count > 2 Then
                            str検索対象2 = Split(Split(rec.Value, "[,]")(0), "[|]")(0)
                            str検索対象2 = Split(str検索対象2, "[:]")(0)
                            str検索対象2 = get_JyokenList_sub(str検索対象2)
                        End If
                        If rec.Key.Length > 1 AndAlso Split(rec.Value, "[,]").Count > 2 AndAlso
                            str検索対象1 = str検索対象2 AndAlso IsNumeric(rec.Key.Substring(1, 2)) Then
                            Dim resKey1 As String = SkMath.StrSuti("D2", CInt(rec.Key.Substring(1, 2)))
                            resKey1 &= gyoState & Split(Split(rec.Value, "[,]")(0), "[|]")(0)
                            ' A "[" after position 0 in the display's part before "[|]" marks a
                            ' tail kept after the new code and name; otherwise the display becomes
                            ' "nn:" and the name, dropping any "[:]" condition.
                            If Split(strRec_disp, "[|]")(0).IndexOf("[") > 0 Then
                                strRec_disp = resKey1 & strRec_disp.Substring(strRec_disp.IndexOf("["))
                            Else
                                strRec_disp = Split(resKey1, "[:]")(0)
                            End If
                            Exit For
                        End If
                    End If
                End If
            Next
            ' Any text containing "実数入力" ends up starting with "01:", whether or not an entry
            ' matched.
            If strRec_disp.Contains("実数入力") AndAlso Not strRec_disp.StartsWith("01") Then
                strRec_disp = "01" & gyoState & strRec_disp
            End If
            Return strRec_disp
        Catch ex As Exception
            ' On error the display as rewritten so far is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return strRec_disp
        End Try
    End Function
    '条件名キーのプリセット処理END

End Class
