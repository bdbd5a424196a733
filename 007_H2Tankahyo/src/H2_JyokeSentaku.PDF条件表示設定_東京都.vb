' Turns a Tokyo-area condition string of letter-plus-number codes into two outputs, using the
' "東京都_条件対応表" table from the settings dictionary. Each token is looked up by its three-character
' code (the letter plus a two-digit number). If that fails, it is matched against multi-code keys
' built from the codes collected so far, and then rendered as "letter:item name = value" text. The
' rendered lines become the return value, joined by "[改行]", while the ByRef argument is rewritten
' to hold only the tokens kept for the PDF. A second pass drops the PDF tokens of any letter whose
' rendered line contains "単契諸経費" or "非使用".
Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    '2024-0802-0315-28 共通で使用 お手本なので削除しない

#Region "75_東京"
    ''' <summary>
    ''' 東京都　条件対応表　対応
    ''' </summary>
    ''' <param name="strpdf条件">PDF表示される条件を設定</param>
    ''' <param name="dic設定">config\設定クラスから取得される_東京電力エリアの設定値</param>
    ''' <remarks>75_東京電力エリア対応</remarks>
    Private Function PDF条件表示設定_東京都(ByRef strpdf条件 As String, dic設定 As Dictionary(Of String, Object)) As String

        Try

            ' Without the table, both the argument and the result stay exactly as passed in.
            If Not dic設定.ContainsKey("東京都_条件対応表") Then Return strpdf条件
            If TypeOf dic設定 IsNot Dictionary(Of String, Object) Then Return strpdf条件

            Dim sm As New SkClasses.Common.SkStringMath.SkStringMath

            Dim dic対応表 As Dictionary(Of String, Object) = dic設定("東京都_条件対応表")

            ' Spaces are normalized first so that the space split below yields one token per code.
            strpdf条件 = skData.skReplace(strpdf条件, "　", " ")
            strpdf条件 = skData.skReplace(strpdf条件, "  ", " ")
            strpdf条件 = skData.skReplace(strpdf条件, "  ", " ")

            Dim qq() As String = {}
            ' Explicit "[改行]" separators take priority, and spaces split the string only when none
            ' are present, so a "[改行]"-separated entry may itself contain spaces.
            If strpdf条件.Contains("[改行]") Then
                qq = Split(strpdf条件, "[改行]")
            Else
                qq = Split(strpdf条件, " ")
            End If

            Dim point As String = ":"

            ' str_条件 collects, in order, the three-character code (for example "A03") of every
            ' numeric token seen so far; the multi-code matching below reads it in chunks of
            ' three.
            Dim str_条件 As String = ""
            Dim str_pdf条件 As String = ""

            ' str_表組用 collects the rendered lines separated by vbNewLine, and str_pdf条件 collects
            ' the raw tokens kept for the PDF separated by "[改行]".
            Dim str_表組用 As String = ""
            For i = 0 To qq.Count - 1
                Dim q As String = qq(i).Trim
                Dim q2 As String = qq(i).Trim
                ' Tokens shorter than two characters are dropped from both outputs.
                If q2.Length >= 2 Then
                    ' A token of a letter plus "0" whose letter entry begins with "運搬距離" is
                    ' dropped entirely; for example, "B0" is dropped when "B" is "運搬距離[:]...".
                    If (q2.Length = 2 AndAlso q2.Substring(1, 1) = "0") AndAlso (dic対応表.ContainsKey(q2.Substring(0, 1))) AndAlso (Split(dic対応表(q2.Substring(0, 1)), "[:]")(0).Trim = "運搬距離") Then
                        'q3 除外（処理なし）
                    Else

                        ' Only tokens whose part after the letter is numeric get a name; the
                        ' others reach both outputs unchanged.
                        If IsNumeric(q2.Substring(1)) Then
                            Dim q3 As String = sm.StrSuti("D2", q2.Substring(1)) ' 2桁表示（左側は０）
                            Dim q4 As String = ""
                            ' Finds the key whose first three characters are the letter plus the
                            ' padded number, so "A3" matches "A03..."; if several keys match, the
                            ' last one enumerated wins.
                            For Each item In dic対応表
                                If item.Key.Length >= 3 AndAlso item.Key.Substring(0, 3) = q2.Substring(0, 1) & q3 Then
                                    q4 = item.Key
                                    Dim q5 As String = item.Value
                                End If
                            Next

                            If dic対応表.ContainsKey(q4) Then
                                q2 = q2 & point & dic対応表(q4)

                                If skData.Isアルファベット(q2.Substring(0, 1)) Then
                                    If dic対応表.ContainsKey(q2.Substring(0, 1)) Then
                                        ' Worked example: token "A3" with "A" = "区分[,]..." and
                                        ' "A03" = "小[,]..." gives q2 "A3:小[,]...", then project
                                        ' "A:区分", and finally "A:区分 = 3:小".
                                        Dim project As String = q2.Substring(0, 1) & point & Split(dic対応表(q2.Substring(0, 1)), "[,]")(0)
                                        project = Split(project, "[:]")(0)
                                        If Split(project, ":").Count > 1 Then
                                            project = Split(project, ":")(0) & ":" & Split(project, ":")(1)
                                        End If
                                        q2 = project & " = " & Split(q2.Substring(1), "[,]")(0)
                                    Else
                                        q2 = q2.Substring(0, 1) & point & "データなし" & " = " & q2.Substring(1)
                                    End If
                                End If
                                ' The code is recorded in both branches so that later tokens can
                                ' match multi-code keys.
                                str_条件 = str_条件 & q2.Substring(0, 1) & q3
                            Else
                                str_条件 = str_条件 & q2.Substring(0, 1) & q3
                                Dim _flg As Boolean = False
                                For Each item In dic対応表
                                    ' Fallback: for each key of the same letter, the text after
                                    ' the letter is consumed three characters at a time while each
                                    ' group equals a chunk of str_条件. _flg ends True only when
                                    ' every group was consumed, and a three-character key matches
                                    ' at once because its remainder is already shorter than three.
                                    If item.Key.Length >= 3 AndAlso item.Key.StartsWith(q2.Substring(0, 1)) Then
                                        Dim w1 As String = item.Key.Substring(1)
                                        _flg = True
                                        Do While w1.Length >= 3 AndAlso _flg <> False
                                            _flg = False
                                            For j = 0 To CInt(str_条件.Length / 3 - 1) Step 1
                                                Dim s2 = str_条件.Substring(j * 3, 3)
                                                If w1.Substring(0, 3) = s2 Then
                                                    w1 = w1.Substring(3)
                                                    _flg = True
                                                    Exit For
                                                End If
                                            Next
                                        Loop
                                        If _flg Then
                                            ' An entry with fewer than three "[,]" fields stops
                                            ' the search and leaves q2 as the bare token, without
                                            ' "データなし".
                                            If Split(item.Value, "[,]").Count <= 2 OrElse q2.Length <= 1 Then
                                                Exit For
                                            End If

                                            ' a1 is the third field up to "_". The entry's first
                                            ' field is appended only when a1 equals the token
                                            ' number or that field contains "入力"; for example,
                                            ' "C5" with a third field of "5_x" renders as "C:name
                                            ' = 5:first field".
                                            Dim a1 As String = Split(Split(item.Value, "[,]")(2), "_")(0)
                                            Dim a2 As String = q2.Substring(1)
                                            Dim str_項目名 As String = If(dic対応表.ContainsKey(q2.Substring(0, 1)), Split(dic対応表(q2.Substring(0, 1)), "[,]")(0), "データなし")

                                            If (IsNumeric(a1) AndAlso IsNumeric(a2)) AndAlso CInt(a1) = CInt(a2) _
                                                        OrElse Split(item.Value, "[,]")(0).Contains("入力") Then
                                                q2 = q2.Substring(0, 1) & point & str_項目名 & " = " & q2.Substring(1) & point & Split(item.Value, "[,]")(0)
                                            Else
                                                q2 = q2.Substring(0, 1) & point & str_項目名 & " = " & q2.Substring(1)
                                            End If
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' When no key matched, the line is marked ":データなし".
                                If _flg = False Then
                                    q2 = q2 & point & "データなし"
                                End If
                            End If
                        End If
                        ' A "letter0" token is kept out of the PDF list unless its rendered line
                        ' contains "各種", but its rendered line is still added to the table text.
                        If q.Length > 1 Then
                            If q.Substring(1) = "0" Then
                                If Not q2.Contains("各種") Then
                                    q = ""
                                End If
                            End If
                        End If
                        If Not String.IsNullOrWhiteSpace(str_表組用) Then
                            str_表組用 = str_表組用 & vbNewLine
                        End If

                        ' Blanked tokens add no separator, so the PDF list never gets empty
                        ' entries.
                        If Not String.IsNullOrWhiteSpace(str_pdf条件) AndAlso
                            Not String.IsNullOrWhiteSpace(q) Then
                            str_pdf条件 = str_pdf条件 & "[改行]"
                        End If

                        ' Only the text before the first "[:]" of the rendered line is kept.
                        str_表組用 = str_表組用 & Split(q2, "[:]")(0)
                        str_pdf条件 = str_pdf条件 & q


                    End If


                End If

            Next
            qq = Split(str_表組用, vbNewLine)

            ' The ByRef argument now holds the kept tokens, and the filters below can narrow it
            ' further.
            strpdf条件 = str_pdf条件

            For s = 0 To qq.Count - 1
                Dim qL As String = qq(s)
                If qL.Length > 1 Then
                    ' A rendered line containing "単契諸経費" removes every PDF entry that starts with
                    ' the same letter; entries of one character or less are kept.
                    If qL.Contains("単契諸経費") Then
                        Dim str_pdf条件除外 As String = ""
                        For Each q3 In Split(strpdf条件, "[改行]")
                            If q3.Length <= 1 OrElse qL.Substring(0, 1) <> q3.Substring(0, 1) Then
                                If Not String.IsNullOrWhiteSpace(str_pdf条件除外) Then
                                    str_pdf条件除外 = str_pdf条件除外 & "[改行]"
                                End If
                                str_pdf条件除外 = str_pdf条件除外 & q3
                            End If
                        Next
                        strpdf条件 = str_pdf条件除外
                    End If

                    ' The same filter is applied for "非使用", and that word is also removed from the
                    ' rendered line itself.
                    If qL.Contains("非使用") Then
                        Dim str_pdf条件除外 As String = ""
                        For Each q3 In Split(strpdf条件, "[改行]")
                            If q3.Length <= 1 OrElse qL.Substring(0, 1) <> q3.Substring(0, 1) Then
                                If Not String.IsNullOrWhiteSpace(str_pdf条件除外) Then
                                    str_pdf条件除外 = str_pdf条件除外 & "[改行]"
                                End If
                                str_pdf条件除外 = str_pdf条件除外 & q3
                            End If
                        Next
                        strpdf条件 = str_pdf条件除外
                        qq(s) = skData.skReplace(qq(s), "非使用", "").Trim
                    End If
                End If
            Next

            ' Returns one rendered line per processed token, joined by "[改行]".
            Return Join(qq, "[改行]")

        Catch ex As Exception
            ' On any error the method logs, shows a message and returns ""; by then the ByRef
            ' argument may already hold a partly rewritten value.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("PDF条件表示設定_東京 に失敗しました")
            Return ""
        End Try

    End Function
#End Region


End Class
