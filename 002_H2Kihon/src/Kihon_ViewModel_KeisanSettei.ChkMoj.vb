' Checks the structure and kinds of a formula coded as three parallel strings, and reduces it in
' place. Bracketed groups, marked "1"…"2" in Tx2, are checked recursively from the innermost
' outward. Each group is then collapsed to one repeated code character. Next, operator letters "a"
' to "m" in Tx1 are reduced in that order, each with its two neighbouring operands. The result
' comes back through Erc, and the reduced strings come back through Tx1 and Tx2.
Partial Public Class Kihon_ViewModel_KeisanSettei

    ''' <summary>
    ''' Erc ends as 0 if nothing fails and Erc was 0 on entry. It is 1 when a letter sits in the
    ''' first two positions, 2 on an operand mismatch or a kind rule, and -1 on an inner failure or
    ''' an exception.
    ''' </summary>
    Public Sub C000ChkMoj(Tx0 As String, ByRef Tx1 As String, ByRef Tx2 As String, ByRef Erc As Integer, Dsp As Integer, ByRef Msg As String)
        'Tx1 常に判定結果（空白は1で置換済み）
        'Tx2 常に判定結果対比（[]の判定結果…判定結果は１－２－１の様に「開始括弧－括弧内文字－終了括弧」の組の文字を単位とした数字）
        'Tx0 常に引数で括弧内の有無でほとんどの処理が異なる（括弧内文字が引数となる）
        ' 関数にしている理由
        '  1 計算式を入力（シートデータのダブルクリック）した時点での計算処理が必要のため（なるべくメモリを圧縮したい）
        '  2 再設定等による処理（シミュレーション等で行う）のため
        Dim wErc As Integer = Erc
        Dim wMsg As String = Msg
        Dim Tx0w As String
        Dim Tx1w As String
        Dim Tx2w As String
        Dim ii As Integer
        Dim jj As Integer
        Dim kk As Integer
        Dim wBp As Integer
        Dim wBx As Integer

        Tx0w = ""
        Tx1w = ""
        Tx2w = ""
        ii = 0
        jj = 0
        kk = 0
        wBp = 0
        wBx = 0

        Dim returnAction = New Action(Sub()
                                      End Sub)

        Try

            ' Each pass handles the leftmost remaining opener. The loop ends because the group is
            ' overwritten by a character taken from its reduced contents.
            Do While InStr(1, Tx2, "1", vbBinaryCompare) > 0
                ii = InStr(1, Tx2, "1", vbBinaryCompare)
                wBp = InStr(ii + 1, Tx2, "1", vbBinaryCompare)

                kk = InStr(ii + 1, Tx2, "2", vbBinaryCompare)

                ' Steps past nested pairs to find the matching closer. For Tx2 "11022", the opener
                ' is at 1, the next opener at 2 and the first closer at 4. Then the next opener is
                ' 0 and the closer is 5, so the inner text is "102".
                Do While wBp > 0 And wBp < kk
                    wBp = InStr(wBp + 1, Tx2, "1", vbBinaryCompare)
                    kk = InStr(kk + 1, Tx2, "2", vbBinaryCompare)
                Loop

                ' With no closer, kk is 0, the length is negative, Mid throws, and the Catch sets
                ' -1.
                Tx0w = Mid(Tx0, ii + 1, kk - ii - 1)
                Tx1w = Mid(Tx1, ii + 1, kk - ii - 1)
                Tx2w = Mid(Tx2, ii + 1, kk - ii - 1)

                ' The inner strings are passed ByRef, so Tx1w and Tx2w come back reduced, and
                ' their first characters feed the collapse below.
                Call C000ChkMoj(Tx0w, Tx1w, Tx2w, wErc, Dsp, wMsg)

                ' Any nonzero inner code is reported to the caller as -1.
                If wErc Then
                    wErc = IIf(True, -1, 0)
                    returnAction.Invoke
                    Exit Try
                End If

                '括弧内Tx1左１桁目が","を許可されている場合の明記を優先するため常に削除を行う
                ' 関数以外の括弧内の字種（括弧外を含む削除）の判定処理を行うようにしている
                ' 関数単体の判定は行わない処理にしている
                Tx1 = Left(Tx1, ii - 1) &
                    StrDup(kk - ii + 1, Left(Tx1w, 1)) &
                    Mid(Tx1, kk + 1)
                Tx2 = Left(Tx2, ii - 1) &
                    StrDup(kk - ii + 1, Left(Tx2w, 1)) &
                    Mid(Tx2, kk + 1)
            Loop
            ' Letters are taken strictly in code order, so every "a" is reduced before any "b",
            ' which sets their precedence.
            For ii = Asc("a") To Asc("m")
                Do While InStr(1, Tx1, Chr(ii), vbBinaryCompare) > 0
                    jj = InStr(1, Tx1, Chr(ii), vbBinaryCompare)
                    ' A letter in the first two positions leaves no room for a separator and a
                    ' left operand.
                    If jj > 2 Then
                        kk = InStr(jj, Tx1, "0", vbBinaryCompare)
                        wBx = jj - 2
                        If wBx > 0 Then
                            ' Starts left of the separator before the letter and walks back to the
                            ' previous "0" or to the start. For Tx1 "110a011", wBx goes 2, 1, 0.
                            Do Until Mid(Tx1, wBx, 1) = "0"
                                wBx = wBx - 1
                                If wBx = 0 Then
                                    Exit Do
                                End If
                            Loop
                        End If
                        ' The right operand runs to the next "0" or to the end. In the example,
                        ' wBp = 8.
                        wBp = InStr(kk + 1, Tx1, "0", vbBinaryCompare)
                        If wBp = 0 Then
                            wBp = Tx1.Length + 1
                        End If

                        ' Compares the first Tx2 character of the left operand with that of the
                        ' right one.
                        Tx0w = Mid(Tx2, wBx + 1, 1)
                        Tx1w = Mid(Tx2, kk + 1, 1)
                        If Tx0w <> Tx1w Then
                            '異常
                            wErc = 2
                            returnAction.Invoke
                            Exit Try
                        Else
                            Select Case ii
                                Case Asc("a") To Asc("f")
                                    ' The span wBx+1 to wBp-1 includes the letter itself, so the
                                    ' inner loop moves on. In the example, 7 characters are
                                    ' replaced.
                                    Tx1 = Left(Tx1, wBx) & StrDup(wBp - wBx - 1, Tx0w) & Mid(Tx1, wBp)
                                    Tx2 = Left(Tx2, wBx) & StrDup(wBp - wBx - 1, Tx0w) & Mid(Tx2, wBp)
                                Case Asc("g") To Asc("m")
                                    Tx1 = Left(Tx1, wBx) & StrDup(wBp - wBx - 1, "B"c) & Mid(Tx1, wBp)
                                    Tx2 = Left(Tx2, wBx) & StrDup(wBp - wBx - 1, "B"c) & Mid(Tx2, wBp)
                            End Select
                            ' Kind rules: "A" is accepted only with "f" or "g", "B" with any
                            ' letter but "f", and "C" only with "e" or "g".
                            If Tx0w = "A" Then
                                If ii <> 102 Then
                                    If ii <> 103 Then
                                        wErc = 2
                                        returnAction.Invoke
                                        Exit Try
                                    End If
                                End If
                            ElseIf Tx0w = "B" Then
                                If ii = 102 Then
                                    wErc = 2
                                    returnAction.Invoke
                                    Exit Try
                                End If
                            ElseIf Tx0w = "C" Then
                                If ii <> 101 Then
                                    If ii <> 103 Then
                                        wErc = 2
                                        returnAction.Invoke
                                        Exit Try
                                    End If
                                End If
                            End If
                        End If
                    Else
                        wErc = 1
                        returnAction.Invoke
                        Exit Try
                    End If
                Loop
            Next ii
        Catch ex As Exception
            wErc = -1
            returnAction.Invoke
        End Try
        ' Tx1 and Tx2 keep whatever reduction was done before an error.
        Msg = wMsg
        Erc = wErc
        'ERC Return
    End Sub

End Class
