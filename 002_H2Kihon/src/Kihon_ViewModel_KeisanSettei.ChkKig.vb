' Checks and classifies a formula-like input string one character at a time. C000ChkKig splits Tx0
' into tokens at spaces, parentheses, commas and quoted or bracketed spans, and passes each token
' to C000ChkKigSub. It rebuilds Tx0 from the tokens, which may come back normalized, and appends
' to Tx1 and Tx2 one type character for each output character. C000ChkKigSub chooses those
' characters from the token's first character, a numeric parse, the KanG lookups and the word
' else. It also keeps a string of open-parenthesis kinds that C000ChkKig shares across calls and
' checks for balance at the end. Any failure returns Erc = 1 with a message.
Option Explicit On

Partial Public Class Kihon_ViewModel_KeisanSettei : Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Walks Tx0 from left to right, collecting ordinary characters into a pending token and
    ''' closing it at a delimiter or at the start of a span. Tx0 is rebuilt from scratch, but Tx1
    ''' and Tx2 are only appended to, so their positions line up with Tx0 only if the caller passes
    ''' them empty. Example, if KanG gives f type 2: in "f(a,b)", f becomes H, "(" after H becomes 3
    ''' and is pushed, "," under a 3 becomes 5, and ")" closing a 3 becomes 4 and is popped.
    ''' </summary>
    Public Sub C000ChkKig(Mode As Integer, In0 As Integer, In1 As Integer, La0 As Integer, La1 As Integer, Ne0 As Date, Ty0 As Integer, ByRef Tx0 As String, ByRef Tx1 As String, ByRef Tx2 As String, ByRef Erc As Integer, Dsp As Integer, ByRef Msg As String)

        ' Results are kept in locals and copied to Erc and Msg only after the Try, so every exit
        ' through Exit Try or the Catch still reports them.
        Dim w_Erc As Integer = Erc
        Dim w_Msg As String = Msg
        Dim A000_Var_Tx0 As String = ""
        Dim T100_Word As String = ""

        Dim T120_ItemStr As String = ""

        ' Holds the Tx1 code of the last token classified. Spaces do not change it, so in "f ("
        ' the sub still sees f's type when it classifies the parenthesis.
        Dim T040_BufferTypeChar2 As String = ""
        ' Holds the Tx2 code of the last token; C000ChkKigSub receives it as its incoming Tx2.
        Dim T010_BufferTypeChar As String = ""
        ' Parenthesis stack shared by every C000ChkKigSub call: one character for each unclosed
        ' "(", "3" when it followed an H token and "1" otherwise.
        Dim T020_StackString As String = ""

        Dim i000_Index As Integer = 0

        Dim w_end As Integer = 0

        ' Always sets w_Erc to 1, so any code assigned just before a call is replaced and callers
        ' see 1 for every error. The message quotes the whole input, not the failing token.
        Dim Act_Err As Action = Sub()
                                    w_Erc = 1
                                    w_Msg = "項目[ " & A000_Var_Tx0 & " ]で書式エラー"
                                End Sub

        Try
            A000_Var_Tx0 = Tx0
            Tx0 = ""

            ' Mid and InStr are 1-based. The span cases move i000_Index to the closing character,
            ' and Next then resumes one past it.
            For i000_Index = 1 To A000_Var_Tx0.Length
                Select Case Mid(A000_Var_Tx0, i000_Index, 1)
                    Case " "
                        ' A space ends the pending token. The token's own codes cover its
                        ' characters and "0" marks the space.
                        If T120_ItemStr.Length <> 0 Then

                            C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                            If w_Erc <> 0 Then
                                w_Erc = IIf(True, -1, 0)
                                Act_Err()
                                Exit Try
                            End If

                            Tx0 &= T120_ItemStr & " "
                            Tx1 &= StrDup(T120_ItemStr.Length, T040_BufferTypeChar2) & "0"
                            Tx2 &= StrDup(T120_ItemStr.Length, T010_BufferTypeChar) & "0"

                            T120_ItemStr = ""
                        Else
                            ' With nothing pending, a space after earlier output is kept, so
                            ' repeated spaces survive. A space before any output, such as a
                            ' leading one, is an error.
                            If Tx0.Length <> 0 Then
                                Tx0 &= " "
                                Tx1 &= "0"
                                Tx2 &= "0"
                            Else
                                w_Erc = 1
                                Act_Err()
                                Exit Try
                            End If
                        End If

                    ' A delimiter first closes the pending token and is then sent to C000ChkKigSub
                    ' as a one-character token of its own.
                    Case "(", ")", ","
                        If T120_ItemStr.Length <> 0 Then
                            C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                            If w_Erc <> 0 Then
                                w_Erc = IIf(True, -1, 0)
                                Act_Err()
                                Exit Try
                            End If

                            Tx0 &= T120_ItemStr
                            Tx1 &= StrDup(T120_ItemStr.Length, T040_BufferTypeChar2)
                            Tx2 &= StrDup(T120_ItemStr.Length, T010_BufferTypeChar)

                        End If

                        ' A comma needs an open parenthesis whose top stack entry is not "1", that
                        ' is, one opened right after an H token. An empty stack gives 9 and a "1"
                        ' on top gives 10. Example: with stack "31" the comma is rejected; with
                        ' "13" it passes.
                        If Mid(A000_Var_Tx0, i000_Index, 1) = "," Then
                            If String.IsNullOrEmpty(T020_StackString) Then
                                w_Erc = 9
                                Act_Err()
                                Exit Try
                            ElseIf Mid(T020_StackString, T020_StackString.Length, 1) = "1" Then
                                w_Erc = 10
                                Act_Err()
                                Exit Try
                            End If
                        ElseIf Mid(A000_Var_Tx0, i000_Index, 2) = "()" Then
                            w_Erc = 8
                            Act_Err()
                            Exit Try
                        End If

                        T120_ItemStr = Mid(A000_Var_Tx0, i000_Index, 1)
                        ' This call passes In0 and In1 where tokens get La0 and La1. The sub reads
                        ' those two only in its catch-all branch, which delimiters never reach.
                        C000ChkKigSub(Mode, In0, In1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                        If w_Erc <> 0 Then
                            w_Erc = IIf(True, -1, 0)
                            Act_Err()
                            Exit Try
                        End If

                        Tx0 &= T120_ItemStr
                        Tx1 &= StrDup(T120_ItemStr.Length, T040_BufferTypeChar2)
                        Tx2 &= StrDup(T120_ItemStr.Length, T010_BufferTypeChar)

                        T120_ItemStr = ""

                    ' A quote may only start a token. Any pending text before it is an error: 7
                    ' when that text is a lone minus, 2 otherwise.
                    Case "'"
                        If T120_ItemStr.Length <> 0 Then
                            If T120_ItemStr = "-" Then
                                w_Erc = 7
                                Act_Err()
                                Exit Try
                            Else
                                w_Erc = 2
                                Act_Err()
                                Exit Try
                            End If

                        Else
                            ' The span from the opening quote to the next quote, quotes included,
                            ' becomes one token. Example: in "x 'ab' y" the quote at position 3
                            ' finds its partner at 6, so Mid takes 4 characters and the loop
                            ' resumes at 7.
                            If InStr(i000_Index + 1, A000_Var_Tx0, "'") > 0 Then
                                w_end = InStr(i000_Index + 1, A000_Var_Tx0, "'")

                                T120_ItemStr = Mid(A000_Var_Tx0, i000_Index, w_end - i000_Index + 1)

                                C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                                If w_Erc <> 0 Then
                                    w_Erc = IIf(True, -1, 0)
                                    Act_Err()
                                    Exit Try
                                End If

                                Tx0 &= T120_ItemStr
                                Tx1 &= StrDup(T120_ItemStr.Length, T040_BufferTypeChar2)
                                Tx2 &= StrDup(T120_ItemStr.Length, T010_BufferTypeChar)

                                i000_Index = w_end
                                T120_ItemStr = ""
                            Else
                                w_Erc = 2
                                Act_Err()
                                Exit Try
                            End If
                        End If
                    ' A date span may have only a lone minus before it; any other pending text is
                    ' code 3.
                    Case "#"
                        If T120_ItemStr.Length <> 0 Then
                            If T120_ItemStr <> "-" Then
                                w_Erc = 3
                                Act_Err()
                                Exit Try
                            End If

                        End If

                        If InStr(i000_Index + 1, A000_Var_Tx0, "#") > 0 Then
                            w_end = InStr(i000_Index + 1, A000_Var_Tx0, "#")
                            ' T100_Word keeps the pending text, which is empty or "-". It is
                            ' written out in front of the span and takes the span's codes.
                            T100_Word = T120_ItemStr
                            T120_ItemStr = Mid(A000_Var_Tx0, i000_Index, w_end - i000_Index + 1)

                            C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                            If w_Erc <> 0 Then
                                w_Erc = IIf(True, -1, 0)
                                Act_Err()
                                Exit Try
                            End If

                            Tx0 &= T100_Word & T120_ItemStr
                            Tx1 &= StrDup((T100_Word & T120_ItemStr).Length, T040_BufferTypeChar2)
                            Tx2 &= StrDup((T100_Word & T120_ItemStr).Length, T010_BufferTypeChar)

                            i000_Index = w_end
                            T120_ItemStr = ""
                        Else
                            w_Erc = 3
                            Act_Err()
                            Exit Try
                        End If
                    ' Corner-bracket spans follow the date-span rule: only a lone minus may come
                    ' before them, and the span up to the closing bracket is one token. Its first
                    ' character falls to the sub's catch-all branch.
                    Case "｢"
                        If T120_ItemStr.Length > 0 And T120_ItemStr <> "-" Then
                            w_Erc = 4
                            Act_Err()
                            Exit Try
                        End If
                        If InStr(i000_Index + 1, A000_Var_Tx0, "｣") > 0 Then
                            w_end = InStr(i000_Index + 1, A000_Var_Tx0, "｣")
                            T100_Word = T120_ItemStr
                            T120_ItemStr = Mid(A000_Var_Tx0, i000_Index, w_end - i000_Index + 1)

                            C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                            If w_Erc <> 0 Then
                                w_Erc = IIf(True, -1, 0)
                                Act_Err()
                                Exit Try
                            End If

                            Tx0 &= T100_Word & T120_ItemStr
                            Tx1 &= StrDup((T100_Word & T120_ItemStr).Length, T040_BufferTypeChar2)
                            Tx2 &= StrDup((T100_Word & T120_ItemStr).Length, T010_BufferTypeChar)

                            i000_Index = w_end
                            T120_ItemStr = ""
                        Else
                            w_Erc = 4
                            Act_Err()
                            Exit Try
                        End If
                    ' Square-bracket spans work the same way, with code 5 for a bad prefix or a
                    ' missing closing bracket.
                    Case "["
                        If T120_ItemStr.Length > 0 And T120_ItemStr <> "-" Then
                            w_Erc = 5
                            Act_Err()
                            Exit Try
                        End If

                        If InStr(i000_Index + 1, A000_Var_Tx0, "]") > 0 Then
                            w_end = InStr(i000_Index + 1, A000_Var_Tx0, "]")
                            T100_Word = T120_ItemStr
                            T120_ItemStr = Mid(A000_Var_Tx0, i000_Index, w_end - i000_Index + 1)


                            C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                            If w_Erc <> 0 Then
                                w_Erc = IIf(True, -1, 0)
                                Act_Err()
                                Exit Try
                            End If

                            Tx0 &= T100_Word & T120_ItemStr
                            Tx1 &= StrDup((T100_Word & T120_ItemStr).Length, T040_BufferTypeChar2)
                            Tx2 &= StrDup((T100_Word & T120_ItemStr).Length, T010_BufferTypeChar)

                            i000_Index = w_end
                            T120_ItemStr = ""
                        Else
                            w_Erc = 5
                            Act_Err()
                            Exit Try
                        End If
                    Case Else
                        ' Any other character, a minus included, extends the pending token.
                        T120_ItemStr &= Mid(A000_Var_Tx0, i000_Index, 1)
                End Select
            Next i000_Index

            ' Closes a token that runs to the end of the input. Unlike the space case, no trailing
            ' "0" is added.
            If T120_ItemStr.Length <> 0 Then
                C000ChkKigSub(Mode, La0, La1, Ne0, Ty0, T120_ItemStr, T040_BufferTypeChar2, T010_BufferTypeChar, T020_StackString, w_Erc, Dsp, w_Msg)
                If w_Erc <> 0 Then
                    w_Erc = IIf(True, -1, 0)
                    Act_Err()
                    Exit Try
                End If

                Tx0 &= T120_ItemStr
                Tx1 &= StrDup(T120_ItemStr.Length, T040_BufferTypeChar2)
                Tx2 &= StrDup(T120_ItemStr.Length, T010_BufferTypeChar)
            End If

            ' Any entry left on the stack is a parenthesis that was never closed.
            If T020_StackString.Length <> 0 Then
                w_Erc = 6
                Act_Err()
            End If

        Catch ex As Exception
            ' Any exception ends as the same format error instead of propagating.
            Act_Err()
        End Try

        ' Tx0, Tx1 and Tx2 keep whatever was appended before an error, because only the error
        ' fields are set at this point.
        Msg = w_Msg
        Erc = w_Erc

    End Sub

    ''' <summary>
    ''' Classifies one token Tx0: it sets Tx1 to a type character and Tx2 to a second code, and it
    ''' may replace Tx0 with a lower-case, half-width form. On entry Tx1 and Tx2 hold the previous
    ''' token's codes. Tx3 is the caller's parenthesis stack, pushed on "(" and popped on ")".
    ''' </summary>
    Public Sub C000ChkKigSub(Mode As Integer, La0 As Integer, La1 As Integer, Ne0 As Date, Ty0 As Integer, ByRef Tx0 As String, ByRef Tx1 As String, ByRef Tx2 As String, ByRef Tx3 As String, ByRef Erc As Integer, Dsp As Integer, ByRef Msg As String)

        Dim w_Erc As Integer = Erc
        Dim w_Msg As String = Msg
        Dim A000_Var_Tx0 As String = ""

        Dim A040_CharType As String = ""
        Dim T120_ItemStr As String = ""
        Dim T200_DataType As Integer = 0
        Dim T0_BufferTypeChar2 As String = ""
        Dim T020_StackString As String = ""

        Dim i020_Result As Integer = 0
        Dim intRet As Integer = 0

        Dim T0d0_StackString_Work As String = ""

        Dim dateTemp As Date = New Date(0)
        Dim dateTempMS As Date = New Date(0)

        Dim fncRet As Decimal

        ' Like the caller's version, this sets 1 over any earlier code, but here the message names
        ' only the single token.
        Dim Act_Err As Action = Sub()
                                    w_Erc = 1
                                    w_Msg = "項目[ " & A000_Var_Tx0 & " ]で書式エラー"                'メッセージまとめ時に変更
                                End Sub

        Try

            A000_Var_Tx0 = Tx0

            Select Case Left(A000_Var_Tx0, 1)                 '先頭が括弧パターン
                ' The code for "(" depends on the previous token: after an H token it is "3",
                ' otherwise "1". The same value is pushed onto Tx3.
                Case "("
                    Select Case Tx1
                        Case "H"
                            Tx1 = "3"
                            Tx2 = "3"
                        Case Else
                            Tx1 = "1"
                            Tx2 = "1"
                    End Select
                    Tx3 &= Tx1
                Case ")"

                    ' The code for ")" mirrors the top of the stack: 1 becomes 2 and 3 becomes 4.
                    ' An empty stack makes Right return "", which is an error.
                    Select Case Right(Tx3, 1)
                        Case "1"
                            Tx1 = "2"
                            Tx2 = "2"
                        Case "3"
                            Tx1 = "4"
                            Tx2 = "4"
                        Case Else
                            w_Erc = 6
                            Act_Err()
                            Exit Try
                    End Select

                    Tx3 = Left(Tx3, Tx3.Length - 1)
                Case ","
                    Tx1 = "5"
                    Tx2 = "5"
                Case "'"
                    Tx1 = "A"
                    Tx2 = "A"
                Case "#"
                    ' The text is normalized, the leading "#" is dropped and one trailing "#" is
                    ' removed before IsDate tests it. Example: a token #x# is tested as x.
                    A040_CharType = StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)
                    A040_CharType = Mid(A040_CharType, 2)

                    If A040_CharType.EndsWith("#") Then
                        A040_CharType = Left(A040_CharType, A040_CharType.Length - 1)
                    End If
                    If IsDate(A040_CharType) Then
                        ' Tx0 is replaced by the normalized text. The caller measures the token
                        ' after this call, so its code runs match the new length.
                        Tx0 = StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)            '小文字・半角のみ
                        Tx1 = "C"
                        Tx2 = "C"
                    Else
                        w_Erc = 3
                        Act_Err()
                        Exit Try
                    End If


                Case Else   'それ以外

                    T120_ItemStr = ""
                    T200_DataType = 0
                    ' A040_CharType drops one leading minus for the KanG lookups. The numeric test
                    ' below uses the full token, so "-12" still parses as a number.
                    If Left(A000_Var_Tx0, 1) = "-" AndAlso A000_Var_Tx0.Length > 1 Then
                        A040_CharType = Mid(A000_Var_Tx0, 2)
                    Else
                        A040_CharType = A000_Var_Tx0
                    End If

                    ' Numbers are typed B. Exit Sub leaves before the write-back at the end, so
                    ' Erc and Msg keep the values passed in.
                    If Decimal.TryParse(StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow), fncRet) Then
                        Tx0 = StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)            '小文字・半角のみ
                        Tx1 = "B"
                        Tx2 = "B"
                        w_Erc = IIf(False, -1, 0)
                        Exit Sub
                    End If

                    ' First lookup, with -1 as the second argument. Its result counts only if
                    ' w_Erc stays 0 and intRet shares a bit with the La1 mask. Example: intRet 6
                    ' passes with La1 4 and fails with La1 1. The stack passed here is a local,
                    ' not the caller's.
                    KanG(0, -1, T120_ItemStr, 0, T200_DataType,
                        A040_CharType, "",
                        T0d0_StackString_Work,
                        La0, intRet, T0_BufferTypeChar2, T020_StackString, i020_Result,
                        "", w_Erc, Dsp, w_Msg)

                    If w_Erc = 0 AndAlso (intRet And La1) <> 0 Then
                        ' T200_DataType chooses Tx1 and i020_Result chooses Tx2. A leading minus
                        ' is refused wherever Tx2 becomes A, or C for type 4.
                        Select Case T200_DataType
                            Case 0
                                Tx1 = "F"
                                Select Case i020_Result
                                    Case 0
                                        Tx2 = "B"
                                    Case 1
                                        Tx2 = "A"
                                        If Left(A000_Var_Tx0, 1) = "-" Then
                                            w_Erc = 5
                                            Act_Err()
                                            Exit Try
                                        End If
                                    Case Else
                                        ' Exceptions thrown here are caught by this method's own
                                        ' Catch, so an unexpected value ends as the ordinary
                                        ' format error.
                                        Throw New Exception("予期しない select 文です。[ctc000.bas] 28 (c000chkkigsub) i020 = " & CStr(i020_Result))
                                End Select
                                Exit Sub
                            Case 1
                                Tx1 = "G"
                                Select Case i020_Result
                                    Case 0
                                        Tx2 = "B"
                                    Case 1
                                        Tx2 = "A"
                                        If Left(A000_Var_Tx0, 1) = "-" Then
                                            w_Erc = 5
                                            Act_Err()
                                            Exit Try
                                        End If
                                    Case Else
                                        Throw New Exception("予期しない select 文です。[ctc000.bas] 29 (c000chkkigsub) i020 = " & CStr(i020_Result))
                                End Select
                                Exit Sub
                            ' Type 2 gives H. A "(" that follows an H token pushes "3", which
                            ' allows commas inside it.
                            Case 2
                                Tx0 = StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)            '小文字・半角のみ
                                Tx1 = "H"
                                Tx2 = "H"
                                Exit Sub
                            Case 3
                                ' The type character is built from the number KanG returns in
                                ' T0d0_StackString_Work. CInt fails on non-numeric text, and that
                                ' failure also ends in the Catch.
                                Tx1 = Chr(CInt(T0d0_StackString_Work))
                                Tx2 = "Z"
                                Exit Sub
                            Case 4
                                ' The first character of T0_BufferTypeChar2 splits type 4 into D
                                ' and E; an empty string counts as D.
                                Select Case Left(T0_BufferTypeChar2, 1)
                                    Case "", "T", "P"
                                        Tx1 = "D"
                                    Case "X", "K", "C"
                                        Tx1 = "E"
                                    Case Else
                                        Throw New Exception("予期しない select 文です。[ctc000.bas] 30 (c000chkkigsub) left$(a030, 1) = " & Left(T0_BufferTypeChar2, 1))
                                End Select
                                ' Only the last digit of i020_Result matters. A remainder other
                                ' than 0, 1 or 3 leaves Tx2 holding the previous token's code it
                                ' came in with.
                                Select Case i020_Result Mod 10
                                    Case 0
                                        Tx2 = "B"
                                    Case 1
                                        Tx2 = "A"
                                        If Left(A000_Var_Tx0, 1) = "-" Then
                                            w_Erc = 5
                                            Act_Err()
                                            Exit Try
                                        End If
                                    Case 3
                                        Tx2 = "C"
                                        If Left(A000_Var_Tx0, 1) = "-" Then
                                            w_Erc = 5
                                            Act_Err()
                                            Exit Try
                                        End If
                                End Select
                                Exit Sub
                            Case Else
                                Throw New Exception("予期しない select 文です。[ctc000.bas] 32 (c000chkkigsub) i010 = " & CStr(T200_DataType))
                        End Select
                    End If

                    ' Second lookup, run only when Ty0 is 0 or more, with empty literals for the
                    ' stack arguments. Types 1 to 3 are not accepted here and fall through to the
                    ' final check. For type 4, E accepts only "X", so "K" and "C" throw.
                    If Ty0 > -1 Then
                        T120_ItemStr = ""
                        KanG(0, Ty0, T120_ItemStr, 0, T200_DataType,
                             A040_CharType, "",
                             "",
                             La0, intRet, T0_BufferTypeChar2, "", i020_Result,
                             "", w_Erc, Dsp, w_Msg)

                        If w_Erc = 0 AndAlso (intRet And La1) <> 0 Then
                            Select Case T200_DataType
                                Case 1
                                Case 2
                                Case 3
                                Case 0
                                    Tx1 = "F"
                                    Select Case i020_Result
                                        Case 0
                                            Tx2 = "B"
                                        Case 1
                                            Tx2 = "A"
                                            If Left(A000_Var_Tx0, 1) = "-" Then
                                                w_Erc = 5
                                                Act_Err()
                                                Exit Try
                                            End If
                                        Case Else
                                            Throw New Exception("予期しない select 文です。[ctc000.bas] 33 (c000chkkigsub) i020 = " & CStr(i020_Result))
                                    End Select
                                    Exit Sub
                                Case 4
                                    Select Case Left(T0_BufferTypeChar2, 1)
                                        Case "", "T", "P"
                                            Tx1 = "D"
                                        Case "X"
                                            Tx1 = "E"
                                        Case Else
                                            Throw New Exception("予期しない select 文です。[ctc000.bas] 34 (c000chkkigsub) left$(a030, 1) = " & Left(T0_BufferTypeChar2, 1))
                                    End Select
                                    Select Case i020_Result Mod 10
                                        Case 0
                                            Tx2 = "B"
                                        Case 1
                                            Tx2 = "A"
                                            If Left(A000_Var_Tx0, 1) = "-" Then
                                                w_Erc = 5
                                                Act_Err()
                                                Exit Try
                                            End If
                                        Case 3
                                            Tx2 = "C"
                                            If Left(A000_Var_Tx0, 1) = "-" Then
                                                w_Erc = 5
                                                Act_Err()
                                                Exit Try
                                            End If
                                        ' Unlike the first lookup, any other remainder here is an
                                        ' error.
                                        Case Else
                                            Throw New Exception("予期しない select 文です。[ctc000.bas] 35 (c000chkkigsub) i020 mod 10  = " & CStr(i020_Result Mod 10))
                                    End Select
                                    Exit Sub
                                Case Else
                                    Throw New Exception("予期しない select 文です。[ctc000.bas] 36 (c000chkkigsub) i010 = " & CStr(T200_DataType))
                            End Select
                        End If
                    End If

                    ' Last resort: only the word else, in any case or width, is accepted, as J.
                    ' Anything else gets code 4, which Act_Err turns into 1. A nonzero w_Erc left
                    ' by KanG is overwritten in both cases.
                    Select Case StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)
                        Case "else"
                            Tx0 = StrConv(A000_Var_Tx0, vbLowerCase + vbNarrow)            '小文字・半角のみ
                            Tx1 = "J"
                            Tx2 = "J"
                            w_Erc = IIf(False, -1, 0)
                        Case Else
                            w_Erc = 4
                            Act_Err()
                    End Select

            End Select

        Catch ex As Exception
            Act_Err()
        End Try

        ' Reached when the Select ends, through Exit Try or through the Catch; the Exit Sub paths
        ' above skip this write-back.
        Msg = w_Msg
        Erc = w_Erc

    End Sub

End Class
