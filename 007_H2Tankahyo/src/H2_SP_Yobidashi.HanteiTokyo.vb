' Three independent routines that the shown code never calls from one another. The first picks a
' condition value for the current condition title. It draws on the "[改行]"-separated candidate
' list, the shared pending-condition text gstrPDF条件_Work and an external lookup. It writes the
' result into dicNet and removes the settled title's lines from the shared text. The second
' narrows a candidate list to the single "N次" entry named by a matching PDF detail line. The third
' reads a fixed tab-delimited file, gathers each code's distinct title/value column pairs and
' writes them as a name/condition text file.
Imports H2.Tankahyo
Imports System.Windows.Forms
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

    Partial Public Class H2_SP_Yobidashi
        ''' <summary>
        ''' gstrPDF条件_Work: lines are joined by "[改行]", and each line's first character is matched against a
        ''' condition title's first character. Settling a condition removes its lines from this
        ''' shared field.
        ''' </summary>

        Private Function 自動積上_積上単価表_判定_東京都(str条件項目リスト As String, strCurrentTitle As String, ByVal lst As List(Of ListClass), intGyo_Jyoken As Integer, intGyo_JyokenOld_自動積上 As Integer, dic設定 As Dictionary(Of String, Object), lstJyokenMeisai As List(Of Jyoken_Meisai), dicNet As Dictionary(Of String, Object))
            Dim sd As New SkClasses.Common.Dictionary
            Dim j As String = ""
            Dim blnOK As Boolean = False
            Dim jsd As New H2_SP_JyokenJIdo

            Dim strリスト名_Hosikake As String = ""
            ' Finds the first candidate whose "リスト名" value (read with the "[タブ]" separator) starts
            ' with "*". That starred name is the preferred fallback in every later branch.
            Dim strArray = Split(str条件項目リスト, "[改行]")
            For Each str条件項目 In strArray
                str条件項目 = skData.PrmGet(str条件項目, "リスト名", "[タブ]").Trim()
                If Not String.IsNullOrWhiteSpace(str条件項目) AndAlso str条件項目.Trim().StartsWith("*") Then
                    strリスト名_Hosikake = str条件項目
                    Exit For
                End If
            Next

            ' When the shared pending text is exactly "完了", no pending condition lines remain.
            ' Either the starred name or, for a one-entry list, that sole entry's name is accepted
            ' at once, skipping the candidate-list and lookup steps.
            If gstrPDF条件_Work.Trim() = "完了" Then
                If Split(str条件項目リスト, "[改行]").Count = 1 OrElse Not String.IsNullOrWhiteSpace(strリスト名_Hosikake) Then
                    j = strリスト名_Hosikake
                    ' With a single entry and no starred name, j falls back to that entry's
                    ' "リスト名". With a starred name present, j keeps the starred name even if the
                    ' list has one entry.
                    If String.IsNullOrWhiteSpace(strリスト名_Hosikake) AndAlso Split(str条件項目リスト, "[改行]").Count = 1 Then
                        j = skData.PrmGet(Split(str条件項目リスト, "[改行]")(0), "リスト名", "[タブ]").Trim()
                    End If
                    blnOK = True
                    GoTo GOT_SUB
                End If
            End If
            ' If no pending line in gstrPDF条件_Work shares the title's first character, no PDF
            ' condition applies to this title, so the starred name is taken. Titles of one
            ' character skip this test.
            If strCurrentTitle.Length > 1 AndAlso Not String.IsNullOrWhiteSpace(strリスト名_Hosikake) Then
                Dim blnPDF条件 = False
                For Each str条件項目 In Split(gstrPDF条件_Work, "[改行]")
                    str条件項目 = str条件項目.Trim()
                    If str条件項目.Length > 1 Then
                        ' Matching is by first character only. For example, a title "A工種" matches
                        ' a pending line "A:..." but not "B:...". Lines shorter than two
                        ' characters are ignored.
                        If strCurrentTitle.Substring(0, 1) = str条件項目.Substring(0, 1) Then
                            blnPDF条件 = True
                        End If
                    End If
                Next
                If blnPDF条件 = False Then
                    blnOK = True
                    j = strリスト名_Hosikake
                End If
            End If

            If blnOK = False Then
                Dim intID As Integer = 0
                ' Appends each candidate to lst. Disp holds the name without its leading "*",
                ' while Name keeps the original so the star survives for the fallback at the "単契"
                ' titles. IDs count from 0 and advance only for candidates actually added.
                For Each str条件項目 In Split(str条件項目リスト, "[改行]")
                    str条件項目 = skData.PrmGet(str条件項目, "リスト名", "[タブ]").Trim()
                    Dim lst_work As New ListClass
                    lst_work.ID = intID
                    Dim str_work = str条件項目
                    If str条件項目.Length > 1 AndAlso str条件項目.Substring(0, 1) = "*" Then
                        str_work = str_work.Substring(1)
                    End If
                    Dim blnランク項目 = False
                    ' A candidate whose Disp already appears in lst, including entries the caller
                    ' put there, is not added again.
                    For Each lst検査 In lst
                        If lst検査.Disp = str_work Then
                            blnランク項目 = True
                        End If
                    Next
                    If blnランク項目 = False Then
                        lst_work.Disp = str_work
                        lst_work.Name = str条件項目
                        intID += 1
                        lst.Add(lst_work)
                    End If
                Next
                If lst.Count = 1 Then
                    If Not String.IsNullOrWhiteSpace(lst(0).Disp) Then
                        ' Unlike the per-line check above, this test looks for the title's first
                        ' character anywhere in the pending text. A blank pending text never
                        ' accepts here.
                        If Not String.IsNullOrWhiteSpace(gstrPDF条件_Work) AndAlso gstrPDF条件_Work.Contains(strCurrentTitle.Substring(0, 1)) = False Then
                            blnOK = True
                            j = getLstオリジナル名称(lst(0))
                        End If
                    End If
                End If

                If blnOK = False Then
                    If lst.Count = 1 Then
                        If Not String.IsNullOrWhiteSpace(lst(0).Disp) Then
                            ' A lone candidate whose Disp does not start with a digit is given a
                            ' "0:" prefix before the lookup. For example, "舗装" becomes "0:舗装".
                            If lst(0).Disp.Length > 0 AndAlso Not IsNumeric(lst(0).Disp.Substring(0, 1)) Then
                                lst(0).Disp = "0:" & lst(0).Disp
                            End If
                        End If
                    End If

                    ' The lookup receives the prepared list, the pending text and the row numbers.
                    ' A blank result means no value was settled.
                    j = jsd.GetHacyuJyokenValue(gstr条件_発注者, gstr単価表名, gstrPDF条件_Work, gstrM900_表題, lst, intGyo_Jyoken, intGyo_JyokenOld_自動積上, strCurrentTitle, gdic設定, lstJyokenMeisai)

                    If gstrPDF条件_Work.Trim() = "完了" Then
                        If String.IsNullOrWhiteSpace(j) Then
                            If strCurrentTitle.Contains("単契区分") OrElse strCurrentTitle.Contains("単契諸経費区分") Then
                                ' Only runs for "単契区分" or "単契諸経費区分" titles once nothing is
                                ' pending. The last starred Name wins; otherwise the first Name is
                                ' kept. For example, names "A", "*B", "C" give "*B", and names
                                ' "A", "C" give "A".
                                For Each lst_work In lst
                                    If lst_work.Name.Length > 1 AndAlso lst_work.Name.Substring(0, 1) = "*" Then
                                        j = lst_work.Name
                                    End If
                                    If String.IsNullOrWhiteSpace(j) Then
                                        j = lst_work.Name
                                    End If
                                Next
                            End If
                        End If
                    End If

                    If String.IsNullOrWhiteSpace(j) Then
                        blnOK = False
                    Else
                        blnOK = True
                    End If
                End If
            End If
GOT_SUB:
            ' On failure, a "単契" title that has a starred name still succeeds with that name. It
            ' jumps past the else branch straight to the pruning step.
            If blnOK = False Then
                If strCurrentTitle.Contains("単契区分") OrElse strCurrentTitle.Contains("単契諸経費区分") Then
                    If Not String.IsNullOrWhiteSpace(strリスト名_Hosikake) Then
                        dicNet.Clear()
                        dicNet.Add("strJyokenti", strリスト名_Hosikake)
                        dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                        dicNet.Add("条件番号", intGyo_Jyoken)
                        blnOK = True
                        GoTo GOT_SUB2
                    End If
                End If

                ' Any other failure leaves dicNet holding only an empty "strJyokenti". The pending
                ' text is not pruned, so the title's lines stay for a later call.
                dicNet.Clear()
                dicNet.Add("strJyokenti", "")
            Else
                dicNet.Clear()
                dicNet.Add("strJyokenti", j)
                dicNet.Add("PDF条件_work", gstrPDF条件_Work)
                dicNet.Add("条件番号", intGyo_Jyoken)
                blnOK = True
            End If
GOT_SUB2:

            ' After success, every pending line that starts with the title's first character is
            ' dropped and the rest are rejoined with "[改行]". For example, "A:x[改行]B:y" with title
            ' "A…" becomes "B:y". The shortened text replaces the shared field and is also stored
            ' in dicNet.
            If blnOK Then
                Dim str条件レベル_work = ""
                For Each str条件項目 In Split(gstrPDF条件_Work, "[改行]")
                    If Not String.IsNullOrWhiteSpace(str条件項目) Then
                        ' Uses the title's first character, so an empty title raises an exception
                        ' here and in the earlier first-character tests.
                        If str条件項目.Trim().Substring(0, 1) <> strCurrentTitle.Substring(0, 1) Then
                            If Not String.IsNullOrWhiteSpace(str条件レベル_work) Then
                                str条件レベル_work = str条件レベル_work & "[改行]"
                            End If
                            str条件レベル_work = str条件レベル_work & str条件項目
                        End If
                    End If
                Next

                gstrPDF条件_Work = str条件レベル_work
                sd.ValueSet(dicNet, "PDF条件_work", gstrPDF条件_Work)
            End If
            ' The function returns True whenever it completes; callers read the outcome from
            ' dicNet's "strJyokenti" value.
            Return True
        End Function

        ''' <summary>
        ''' Reduces lst to a single "N次" candidate when the parameter-center setting links the
        ''' condition title to a PDF detail line. The list is changed in place and the same instance
        ''' is returned. An unmatched setting or unmatched detail leaves lst as given.
        ''' </summary>
        Private Function 排ガス基準値チェック(lst As List(Of ListClass), dicパラメータセンタ設定 As Dictionary(Of String, Object), str条件タイトル As String, strM900_表題 As String) As List(Of ListClass)
            Try
                Dim sd As New SkClasses.Common.Dictionary
                ' A snapshot is taken so that the loop below can clear and refill lst while still
                ' scanning the original candidates.
                Dim lst_work = lst.ToList()
                Dim 下記を使って自動計上 = sd.valueGet2(dicパラメータセンタ設定, "自動計上設定,排ガス基準値を明細上を使って自動確定する機能")
                Dim str属性配列_自動計上_下記を使って自動計上 = skData.ParameterCenter属性名配列(下記を使って自動計上)

                Dim str単価表コード = ""
                Dim str発注明細キーワード = ""
                Dim strマスター条件キーワード = ""
                Dim blnOK = False
                ' The setting holds "|"-separated entries. The first entry whose table code is
                ' blank or contained in gstr単価表コード, whose two keywords are set, and whose master
                ' keyword appears in the title wins. Its keywords are kept for the detail scan.
                For Each str自動計上 In Split(下記を使って自動計上, "|")
                    str単価表コード = StrConv(skData.ParameterCenter値取出(gdic設定("歩掛年月"), str自動計上, str属性配列_自動計上_下記を使って自動計上, "単価表コード"), VbStrConv.Narrow)
                    If String.IsNullOrWhiteSpace(str単価表コード) OrElse str単価表コード.Contains(gstr単価表コード) Then
                        str発注明細キーワード = StrConv(skData.ParameterCenter値取出(gdic設定("歩掛年月"), str自動計上, str属性配列_自動計上_下記を使って自動計上, "発注明細キーワード"), VbStrConv.Wide)
                        strマスター条件キーワード = StrConv(skData.ParameterCenter値取出(gdic設定("歩掛年月"), str自動計上, str属性配列_自動計上_下記を使って自動計上, "マスター条件キーワード"), VbStrConv.Wide)
                        If Not String.IsNullOrWhiteSpace(str発注明細キーワード) AndAlso Not String.IsNullOrWhiteSpace(strマスター条件キーワード) Then
                            ' Both the title and the keywords are converted to full-width, so
                            ' half-width and full-width spellings compare equal.
                            If Not String.IsNullOrWhiteSpace(str条件タイトル) AndAlso StrConv(str条件タイトル, VbStrConv.Wide).Contains(strマスター条件キーワード) Then
                                blnOK = True
                                Exit For
                            End If
                        End If
                    End If
                Next

                If blnOK Then
                    ' The PDF detail list is JSON under "PDF明細一覧" in the table title parameters.
                    ' Only entries that deserialize to dictionaries are examined, using their 名称
                    ' and 規格 joined with a space.
                    Dim json明細 = skData.PrmGet(strM900_表題, "PDF明細一覧")
                    Dim dic_PDF明細 As New Dictionary(Of String, Object)
                    sd.dicserializeReverce(0, dic_PDF明細, json明細)
                    For Each kvp明細 In dic_PDF明細
                        If TypeOf kvp明細.Value Is Dictionary(Of String, Object) Then
                            Dim str20 As String = sd.ValueGet(kvp明細.Value, "名称", "")
                            Dim str84 As String = sd.ValueGet(kvp明細.Value, "規格", "")
                            Dim strM900 As String = sd.ValueGet(kvp明細.Value, "条件", "")
                            If Not String.IsNullOrWhiteSpace(str20 & " " & str84) Then
                                If StrConv(str20 & " " & str84, VbStrConv.Wide).Contains(str発注明細キーワード) Then
                                    ' Degrees 1 to 5 are tried in order, and each later match
                                    ' replaces the earlier one. The highest degree found in any
                                    ' matching detail therefore wins. For example, candidates
                                    ' "1次…" and "2次…" with a detail containing "2次" leave only
                                    ' "2次…".
                                    For i = 1 To 5
                                        For Each lst_work2 In lst_work
                                            ' The "N次" test uses the raw text, not the full-width
                                            ' copy. Only half-width digits as produced by i & "次"
                                            ' match here.
                                            If lst_work2.Disp.Contains(i & "次") AndAlso (str20 & " " & str84).Contains(i & "次") Then
                                                lst.Clear()
                                                lst.Add(lst_work2)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
                Return lst
            Catch ex As Exception
                ' Errors are logged to both logs and shown to the user, and the list is returned
                ' in whatever state it had reached.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                MessageBox.Show("排ガス基準値チェックに失敗しました。" + vbCrLf + ex.Message + vbCrLf + ex.StackTrace)
                Return lst
            End Try
        End Function

        ''' <summary>
        ''' Builds a name/condition text file from a fixed tab-delimited source file. For each code
        ''' group, it collects every column's distinct title/value pair, sorts them and writes one
        ''' line per pair, prefixed by the name mapped from the code.
        ''' </summary>
        Private Sub EH_条件名称データ作成()
            Dim skm As New SkClasses.Common.SkStringMath.SkStringMath
            Dim skf As New SkClasses.Common.SkFile.SkFile
            Dim strArID2() As String = {}
            Dim dic_変換表 = EH_条件名称データ作成_コード変換()
            Dim strCドリル_ファイル名 = "C:\CT_EH_施工P\2019\" & ("SP-keisu_2019全国_tab.txt")
            Dim strOutput_ファイル名 = "C:\CT_EH_施工P\2019\" & ("施工P変換.txt")
            skf.Textfile_Input(strCドリル_ファイル名, strArID2)
            Dim str_CODE = ""
            Dim _ExcelData As New Dictionary(Of String, Object)
            Dim _ExcelData_Work As New Dictionary(Of String, Object)
            Dim Columns(15) As Integer
            Try
                For Each strKoumoku In strArID2
                    Dim strItems = Split(strKoumoku, vbTab)
                    ' Skips the header row (first field "C_code") and any row with fewer than 140
                    ' fields. Titles sit in fields 4 to 18 and their values in fields 19 to 33.
                    If strItems(0) <> "C_code" AndAlso strItems.Count >= 140 Then
                        If String.IsNullOrWhiteSpace(str_CODE) Then
                            str_CODE = strItems(0) & "_" & strItems(2)
                        Else
                            ' A group is keyed by fields 0 and 2 and is closed when that key
                            ' changes. Rows of one code are gathered together only while they are
                            ' consecutive. The closed group's pairs are sorted by their text
                            ' before storing.
                            If str_CODE <> strItems(0) & "_" & strItems(2) Then
                                Dim _ExcelData_Work2 As SortedDictionary(Of String, Object)
                                _ExcelData_Work2 = New SortedDictionary(Of String, Object)
                                For Each kvp In _ExcelData_Work
                                    _ExcelData_Work2.Add(kvp.Value, "")
                                Next
                                Dim _ExcelData_Work3 As New Dictionary(Of String, Object)
                                For Each kvp In _ExcelData_Work2
                                    _ExcelData_Work3.Add(kvp.Key, "")
                                Next
                                _ExcelData.Add(str_CODE, _ExcelData_Work3)
                                _ExcelData_Work.Clear()
                                ' Per-column counters restart for each group, so value numbering
                                ' begins again at 1.
                                Columns = New Integer(15) {}
                                str_CODE = strItems(0) & "_" & strItems(2)
                            End If
                        End If
                        ' Column position i-3 runs 1 to 15 and indexes Columns. A pair is kept
                        ' only when both the title field and its value field fifteen places later
                        ' are non-blank.
                        For i = 4 To 18
                            If Not String.IsNullOrWhiteSpace(strItems(i)) AndAlso Not String.IsNullOrWhiteSpace(strItems(i + 15)) Then
                                If Not _ExcelData_Work.ContainsKey(skm.StrSuti("D2", i - 3) & "_" & strItems(i) & "_" & strItems(i + 15)) Then
                                    ' The key makes each title/value pair unique within the group.
                                    ' The stored text is the column prefix and title, a tab, then
                                    ' the column's count of distinct values so far plus one, and
                                    ' the value.
                                    _ExcelData_Work.Add(skm.StrSuti("D2", i - 3) & "_" & strItems(i) & "_" & strItems(i + 15), skm.StrSuti("D2", i - 3) & "_" & strItems(i) & vbTab & skm.StrSuti("D2", Columns(i - 3) + 1) & "_" & strItems(i + 15))
                                    Columns(i - 3) += 1
                                End If
                            End If
                        Next
                    End If
                Next
                ' The last group has no following code change to close it, so it is flushed here.
                If _ExcelData_Work.Count > 0 Then
                    Dim _ExcelData_Work2 As New SortedDictionary(Of String, Object)
                    For Each kvp In _ExcelData_Work
                        _ExcelData_Work2.Add(kvp.Value, "")
                    Next
                    Dim _ExcelData_Work3 As New Dictionary(Of String, Object)
                    For Each kvp In _ExcelData_Work2
                        _ExcelData_Work3.Add(kvp.Key, "")
                    Next
                    _ExcelData.Add(str_CODE, _ExcelData_Work3)
                End If
                Dim strFileWork = ""
                For Each kvp In _ExcelData
                    For Each kvp2 In kvp.Value
                        Dim str条件 As String = kvp2.key
                        ' A two-digit numeric prefix is turned into a letter via hexadecimal 40
                        ' plus the number. For example, "01" gives &H41, which is "A", and "02"
                        ' gives "B". Double quotes are then removed from those lines only.
                        If str条件.Length > 2 AndAlso IsNumeric(str条件.Substring(0, 2)) Then
                            str条件 = Chr(CInt("&H" + (40 + CInt(str条件.Substring(0, 2))).ToString)) & str条件.Substring(2)
                            str条件 = skData.skReplace(str条件, """", "")
                        End If
                        ' A code missing from the conversion table shows a message. The lookup on
                        ' the next line then throws, the Catch logs it, and no output file is
                        ' written.
                        If Not dic_変換表.ContainsKey(Split(kvp.Key.ToString, "_")(0)) Then
                            MessageBox.Show("コードが正しくない")
                        End If
                        Dim str名称_work = dic_変換表(Split(kvp.Key.ToString, "_")(0))
                        strFileWork = strFileWork & str名称_work & vbTab & str条件 & vbCrLf
                    Next
                Next
                ' The whole accumulated text is written in one call after every group is
                ' processed.
                skf.Textfile_Output(strOutput_ファイル名, strFileWork)
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try
        End Sub

    End Class
