' Checks the function calls in an expression against a lookup table. C000ChkKan walks the text Tx0
' together with two code strings, Tx1 and Tx2, which run position for position with it. It
' resolves each nested 3…4 group by recursing on it, then asks KanG for the table row of the
' function named in TxA. KanG finds that row in _dataset_Sonota.T430 by level, group and the name
' with ｢ ｣ stripped, and returns its fields through ByRef parameters, leaving Erc at -1 when
' nothing usable is found. C000ChkKan then counts the 5-separated arguments against the row's A011
' text, checks each argument's leading code, and collapses Tx2 to one result code. Errors come
' back as numbers in Erc and messages accumulate in Msg, while an exception in KanG is also shown
' when Dsp is nonzero and logged to myFilelog when it exists.
Option Strict Off
Imports System.ComponentModel
Imports SkClasses
Imports H2Classes.WPF
Imports H2Classes

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Looks up one T430 row and copies its fields into the ByRef outputs. When no row is accepted,
    ''' the outputs keep their incoming values and Erc stays -1. IFie picks which I-prefixed integer
    ''' column feeds IDat, and Dsp only controls whether an exception is also shown in a message
    ''' box.
    ''' </summary>
    Public Sub KanG(L000 As Integer, I000 As Integer, ByRef A000 As String, ByRef L003 As Integer, ByRef I010 As Integer, A010 As String, ByRef A011 As String,
                    ByRef m010 As String, IFie As Integer, ByRef IDat As Integer, ByRef A030 As String, ByRef A031 As String,
                    ByRef I020 As Integer, ByRef M020 As String, ByRef Erc As Integer, Dsp As Integer, ByRef Msg As String)
        Dim buAlias As String = ""
        Dim ZZZ As String = ""
        Dim x_T430 As H2Classes.Model.DataSet_Sonota.T430Row

        Try
            ' IIf(True, 2 - 3, 0) evaluates to -1, the not-found result; only the full success
            ' path at the end resets it to 0.
            Erc = IIf(True, 2 - 3, 0)
            ' A name wrapped in ｢ and ｣ is compared without them, so ｢abs｣ and abs match the same
            ' row; a name with only the opening ｢ is kept whole.
            If Left(A010, 1) = "｢" And A010.EndsWith("｣") Then
                buAlias = Mid(A010, 2, A010.Length - 2)
            Else
                buAlias = A010
            End If

            ' All three keys must match; with several matching rows only the first in table order
            ' is used.
            x_T430 = _dataset_Sonota.T430.
                    Where(Function(p) p.I000_権限レベル = L000 And p.I000_グループ = I000 And p.I001_エイリアス = buAlias).FirstOrDefault
            If x_T430 IsNot Nothing Then
                ' An empty A000 accepts any A000_区分 value and is then filled from the row; a
                ' non-empty A000 must equal it exactly.
                If String.IsNullOrEmpty(A000) OrElse x_T430.A000_区分 = A000 Then
                    If x_T430.IsM900_M_予備1Null Then
                        ZZZ = String.Empty
                    Else
                        ZZZ = x_T430.M900_M_予備1
                    End If
                    ' A row is used only when PrmGet returns nothing for 未使用 from its M900 text; a
                    ' null M900 is passed as an empty string.
                    If String.IsNullOrEmpty(New SkClasses.Common.SkStringMath.SkStringData().PrmGet(ZZZ, "未使用")) Then
                        A000 = x_T430.A000_区分
                        ' Each nullable column falls back to 0 or an empty string, so a null
                        ' column never reaches the caller as Nothing.
                        If x_T430.IsI010_0_変数_1_定数_2_関数_3_演算子_4_データNull Then
                            I010 = 0
                        Else
                            I010 = x_T430.I010_0_変数_1_定数_2_関数_3_演算子_4_データ
                        End If
                        ' L003 is copied without a null check, so a null value here makes the
                        ' typed accessor throw into Catch.
                        L003 = x_T430.L003_行
                        If x_T430.IsA011_フォーマットNull Then
                            A011 = String.Empty
                        Else
                            A011 = x_T430.A011_フォーマット
                        End If
                        If x_T430.IsM010_定数_関数式_エイリアス関数_ユーザー関数Null Then
                            m010 = String.Empty
                        Else
                            m010 = x_T430.M010_定数_関数式_エイリアス関数_ユーザー関数
                        End If
                        If x_T430.IsA030_テーブル名Null Then
                            A030 = String.Empty
                        Else
                            A030 = x_T430.A030_テーブル名
                        End If
                        If x_T430.IsA031_フィールド名Null Then
                            A031 = String.Empty
                        Else
                            A031 = x_T430.A031_フィールド名
                        End If
                        If x_T430.IsI020_0_数値型_1_文字型_2_ブール_3_日付型Null Then
                            I020 = 0
                        Else
                            I020 = x_T430.I020_0_数値型_1_文字型_2_ブール_3_日付型
                        End If
                        If x_T430.IsM020_ヘルプコンテキストNull Then
                            M020 = String.Empty
                        Else
                            M020 = x_T430.M020_ヘルプコンテキスト
                        End If
                        For Each dc As DataColumn In _dataset_Sonota.T430.Columns
                            If dc.ColumnName.StartsWith("I") Then
                                If dc.ColumnName.Substring(0, 4) = "I" & IFie.ToString("000") Then
                                    If x_T430.IsNull(dc) Then
                                        IDat = 0
                                    Else
                                        ' Option Strict Off lets the boxed column value convert to
                                        ' Integer implicitly; a value that cannot convert ends in
                                        ' Catch.
                                        IDat = x_T430(dc)
                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                        ' IIf(False, 2 - 3, 0) is 0, reached only after every output has been
                        ' filled.
                        Erc = IIf(False, 2 - 3, 0)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Erc holds -1 or 0 when the exception is thrown, and is then replaced by the
            ' exception's number while its message is recorded.
            If Erc <= 0 Then
                ' Err.Number carries the Visual Basic error number tied to the caught exception.
                Erc = Err.Number
                Msg &= ex.Message
            End If
            ' With Dsp nonzero, the accumulated Msg, including any text the caller passed in, is
            ' shown before returning.
            If Dsp <> 0 Then
                Beep()
                MsgBox(Msg, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxHelp, "確認")
            End If
            ' Logging happens whether or not the box was shown; kang in the entry marks where it
            ' came from.
            If myFilelog IsNot Nothing Then
                myFilelog.Append(Msg & ",[kang],,,,,,,,,", EventLogEntryType.Error, 0)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks one expression segment and reduces its Tx2 codes to a single result code. Tx1 and Tx2
    ''' are rewritten in place, and TxA names the function whose arguments the segment holds. La0
    ''' selects the T430 column read into kFMT, and La1 is a bit mask tested against it. Erc returns
    ''' 0 on success, -1 for failures passed up from nested calls or C000ChkMoj, codes 1 to 14 for
    ''' specific checks, and error numbers for exceptions.
    ''' </summary>
    Public Sub C000ChkKan(La0 As Integer, La1 As Integer, Tx0 As String, ByRef Tx1 As String, ByRef Tx2 As String, TxA As String,
                    ByRef Erc As Integer, Dsp As Integer, ByRef Msg As String)
        ' Work on copies. Erc and Msg are written back only at the end. An exception is
        ' caught, and a zero wErc then becomes the exception's number, with its message added.
        Dim wErc As Integer = Erc
        Dim wMsg As String = Msg
        Dim Sck As String = ""
        Dim Sce As String = ""
        Dim Scm As String = ""
        Dim Scy As String = ""
        Dim Scf As String = ""
        Dim Scr As String = ""
        Dim Scw As String = ""
        Dim Scc As String = ""
        Dim Sct As String = ""
        Dim Scz As String = ""
        Dim Ki1 As Integer = 0
        Dim Ki2 As Integer = 0
        Dim Ki3 As Integer = 0
        Dim K10 As Integer = 0
        Dim K11 As Integer = 0
        Dim Ki4 As Integer = 0
        Dim Ki5 As Integer = 0
        Dim kKBN As Integer = 0
        Dim KK2 As String = ""
        Dim KRe As Integer = 0
        Dim KyW As String = ""
        Dim Kj5 As Integer = 0
        Dim kFMT As Integer = 0

        ' P_EndSUb is an empty action; invoking it before each Exit Try and in Catch has no effect
        ' on the result.
        Dim P_EndSUb As New Action(Sub()
                                   End Sub)
        Try
            ' Each pass handles the first 3 left in Tx2 and overwrites that position during the
            ' collapse below.
            While InStr(1, Tx2, "3") > 0
                Ki1 = InStr(1, Tx2, "3")
                Ki2 = InStr(Ki1 + 1, Tx2, "3")
                Ki3 = InStr(Ki1 + 1, Tx2, "4")
                ' Skips nested groups to find the 4 matching the first 3. For Tx2 ..3..3..4..4 the
                ' inner 3 comes before the first 4, so both move on; Ki3 lands on the second 4 and
                ' Ki2 becomes 0.
                Do While Ki2 > 0 And Ki2 < Ki3
                    Ki2 = InStr(Ki2 + 1, Tx2, "3")
                    Ki3 = InStr(Ki3 + 1, Tx2, "4")
                Loop
                ' K10 is the first H in Tx1; the slice of Tx0 from there up to just before the
                ' opening 3 becomes the name the nested call checks.
                K10 = InStr(1, Tx1, "H")
                Scz = Mid(Tx0, K10, Ki1 - K10)

                ' The three slices take the positions strictly between the 3 and its matching 4,
                ' so the strings stay aligned for the recursive call.
                Scm = Mid(Tx0, Ki1 + 1, Ki3 - Ki1 - 1)
                Scy = Mid(Tx1, Ki1 + 1, Ki3 - Ki1 - 1)
                Scf = Mid(Tx2, Ki1 + 1, Ki3 - Ki1 - 1)
                ' Recursion collapses the inner group first and writes its result codes back into
                ' Scy and Scf through ByRef.
                C000ChkKan(La0, La1, Scm, Scy, Scf, Scz, wErc, Dsp, wMsg)
                If wErc <> 0 Then
                    wErc = IIf(True, 2 - 3, 0)
                    P_EndSUb.Invoke
                    Exit Try
                End If
                ' Replaces everything from the H through the closing 4 with the first code of the
                ' collapsed inner result, keeping the length. With H at 1 and the 4 at 6, six
                ' characters become that code repeated. Tx0 is not modified, so positions stay
                ' aligned.
                Tx1 = Left(Tx1, K10 - 1) & StrDup(Ki3 - K10 + 1, Left(Scy, 1)) & Mid(Tx1, Ki3 + 1)
                Tx2 = Left(Tx2, K10 - 1) & StrDup(Ki3 - K10 + 1, Left(Scf, 1)) & Mid(Tx2, Ki3 + 1)
            End While
            ' An empty TxA skips the function check, leaving Tx2 as the nested collapses made it
            ' and Erc as passed in.
            If TxA.Length <> 0 Then
                KK2 = ""
                KRe = 2
                ' A leading minus is dropped for the lookup but still read from TxA for the final
                ' check.
                If Left(TxA, 1) = "-" Then
                    Sck = Mid(TxA, 2)
                Else
                    Sck = TxA
                End If
                ' Looks Sck up with level 0 and group -1. KyW receives the A011 text, kFMT the
                ' column chosen by La0, and Kj5 the I020 value. KK2 is empty, so any A000 category
                ' is accepted; outputs passed as literals are discarded.
                KanG(0, -1, KK2, kKBN, KRe, Sck, KyW, "", La0, kFMT, "", "", Kj5, "", wErc, Dsp, wMsg)
                If wErc = 0 Then
                    ' Integer And is bitwise here, so the check passes when kFMT and La1 share a
                    ' set bit: 6 And 2 is 2 and passes, while 6 And 1 is 0 and gives code 10.
                    If kFMT And La1 Then
                        ' A011 text without ( is handled by the name list in the Else branch
                        ' further down.
                        If InStr(1, KyW, "(") > 0 Then
                            Ki1 = InStr(1, KyW, "(")
                            Ki2 = InStr(1, KyW, ")")
                            Ki3 = 0
                            K10 = 0
                            ' Requires text before the ( and a ) after position 2; otherwise the
                            ' result is code 12.
                            If Ki1 > 1 And Ki2 > 2 Then
                                ' Keeps only the text inside the parentheses, e.g. ｢num｣, [｢str｣]
                                ' from f(｢num｣, [｢str｣]).
                                KyW = Mid(KyW, Ki1 + 1, Ki2 - Ki1 - 1)
                                ' Counts comma-separated items into Ki3 and those starting with [
                                ' into K10; the appended comma lets the last item count too. For
                                ' ｢num｣, [｢str｣] this gives Ki3 = 2 and K10 = 1.
                                Scr = KyW & ","
                                Do While InStr(1, Scr, ",") > 0
                                    Ki3 += 1
                                    K11 = InStr(1, Scr, ",")
                                    Scw = LTrim(Left(Scr, K11 - 1))
                                    If InStr(1, Scw, "…") > 0 Then
                                        ' Ki3 is at least 1 here, so the IIf always yields -1;
                                        ' items after the one holding … are not counted.
                                        Ki3 = IIf(Ki3 * -1 <> 0, -1, 0)
                                        Exit Do
                                    End If
                                    If Left(Scw, 1) = "[" Then K10 += 1
                                    Scr = Mid(Scr, K11 + 1)
                                Loop
                                ' Ki4 is the number of 5 separators in Tx2 plus one for the
                                ' appended 5, so it is at least 1 even when there are no
                                ' arguments.
                                Scr = Tx2 & "5"
                                Ki4 = 0
                                Do While InStr(1, Scr, "5") > 0
                                    K11 = InStr(1, Scr, "5")
                                    Ki4 += 1
                                    Scr = Mid(Scr, K11 + 1)
                                Loop
                                ' When Ki3 is -1, at least 1 - K10 and at most 99 arguments are
                                ' allowed (codes 2 and 3). Otherwise between Ki3 - K10 and Ki3 are
                                ' allowed (codes 2 and 4). With Ki3 = 2 and K10 = 1, one or two
                                ' arguments pass.
                                If Ki3 < 0 Then
                                    If Ki4 < Math.Abs(Ki3) - K10 Then
                                        wErc = 2
                                        P_EndSUb.Invoke
                                        Exit Try
                                    ElseIf Ki4 > 99 Then
                                        wErc = 3
                                        P_EndSUb.Invoke
                                        Exit Try
                                    End If
                                Else
                                    If Ki4 < (Ki3 - K10) Then
                                        wErc = 2
                                        P_EndSUb.Invoke
                                        Exit Try
                                    ElseIf Ki4 > Ki3 Then
                                        wErc = 4
                                        P_EndSUb.Invoke
                                        Exit Try
                                    End If
                                End If
                                ' switch needs an even argument count, checked after the range
                                ' test.
                                If Sck = "switch" And Ki4 Mod 2 = 1 Then
                                    wErc = 4
                                    P_EndSUb.Invoke
                                    Exit Try
                                End If
                                ' Appending 5 makes the last argument end at a separator like the
                                ' others, so each pass can cut at the first 5.
                                Scm = Tx0 & "5"
                                Scy = Tx1 & "5"
                                Scf = Tx2 & "5"
                                Ki5 = 0
                                Do While InStr(1, Scf, "5") > 0
                                    K11 = InStr(1, Scf, "5")
                                    Scr = Left(Scm, K11 - 1)
                                    Scw = Left(Scy, K11 - 1)
                                    Scc = Left(Scf, K11 - 1)
                                    ' Each argument's three aligned pieces go to C000ChkMoj first,
                                    ' and any failure there returns -1.
                                    C000ChkMoj(Scr, Scw, Scc, wErc, Dsp, wMsg)
                                    If wErc <> 0 Then
                                        wErc = IIf(True, 2 - 3, 0)
                                        P_EndSUb.Invoke
                                        Exit Try
                                    End If
                                    ' Takes the next item from KyW for this argument. When no
                                    ' comma is left, an item containing … stays in Sct for all
                                    ' remaining arguments. Otherwise the rest of KyW is used once
                                    ' and KyW becomes empty, so any later argument meets an empty
                                    ' Sct that matches no case.
                                    Ki4 = InStr(1, KyW, ",")
                                    If Ki4 <> 0 Then
                                        Sct = Left(KyW, Ki4 - 1)
                                        KyW = Mid(KyW, Ki4 + 1)
                                    Else
                                        If InStr(1, Sct, "…") <= 0 Then
                                            Sct = KyW : KyW = ""
                                        End If
                                    End If
                                    ' The first four characters of the item pick the rule, and
                                    ' each rule tests the first code of the argument's Tx2 piece
                                    ' Scc; items matching no case impose no check.
                                    Select Case Left(LTrim(Sct), 4)
                                        ' These items need Scc to start with B, else code 5; the
                                        ' bracketed forms below check only when Scc is non-empty.
                                        Case "｢num", "｢ang", "｢len", "｢sta"
                                            If Not Left(Scc, 1) = "B" Then
                                                wErc = 5
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        Case "[｢nu", "[｢fi", "[｢le"
                                            If Scc IsNot Nothing Then
                                                If Scc.Length > 0 Then
                                                    If Not Left(Scc, 1) = "B" Then
                                                        wErc = 5
                                                        P_EndSUb.Invoke
                                                        Exit Try
                                                    End If
                                                End If
                                            End If
                                        ' ｢str needs A (code 6) and ｢dat needs C (code 7).
                                        Case "｢str"
                                            If Not Left(Scc, 1) = "A" Then
                                                wErc = 6
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        Case "[｢st", "[｢fo"
                                            If Scc.Length > 0 Then
                                                If Not Left(Scc, 1) = "A" Then
                                                    wErc = 6
                                                    P_EndSUb.Invoke
                                                    Exit Try
                                                End If
                                            End If
                                        Case "｢dat"
                                            If Not Left(Scc, 1) = "C" Then
                                                wErc = 7
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        ' The ｢tru argument's code is saved in Sce, and the later
                                        ' ｢fal argument must start with the same code or give code
                                        ' 8; a match clears Sce.
                                        Case "｢tru"
                                            Sce = Left(Scc, 1)
                                        Case "｢fal"
                                            If Not Sce = Left(Scc, 1) Then
                                                wErc = 8
                                                P_EndSUb.Invoke
                                                Exit Try
                                            Else
                                                Sce = ""
                                            End If
                                        ' For iif the ｢exp argument must start with B. For switch,
                                        ' Ki5 counts arguments from 0, so positions 0, 2, 4 must
                                        ' start with B or J.
                                        Case "｢exp"
                                            If Sck = "iif" Then
                                                If Not Left(Scc, 1) = "B" Then
                                                    wErc = 5
                                                    P_EndSUb.Invoke
                                                    Exit Try
                                                End If
                                            End If
                                            If Sck = "switch" And Ki5 Mod 2 = 0 Then
                                                If Not Left(Scc, 1) = "B" And Not Left(Scc, 1) = "J" Then
                                                    wErc = 5
                                                    P_EndSUb.Invoke
                                                    Exit Try
                                                End If
                                            End If
                                        ' The ｢g items need the argument's Tx1 piece Scw to be all
                                        ' E or all F, else code 9; an empty piece passes, since
                                        ' StrDup(0, ...) is empty. ｢gnu forms then need B and ｢gst
                                        ' forms need A, with the bracketed ones checked only for a
                                        ' non-empty Scc.
                                        Case "｢gnu"
                                            If Scw IsNot Nothing AndAlso (Scw = StrDup(Scw.Length, "E"c) OrElse Scw = StrDup(Scw.Length, "F"c)) Then
                                                If Not Left(Scc, 1) = "B" Then
                                                    wErc = 5
                                                    P_EndSUb.Invoke
                                                    Exit Try
                                                End If
                                            Else
                                                wErc = 9
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        Case "[｢gn"
                                            If Scw IsNot Nothing AndAlso (Scw = StrDup(Scw.Length, "E"c) OrElse Scw = StrDup(Scw.Length, "F"c)) Then
                                                If Scc IsNot Nothing Then
                                                    If Scc.Length > 0 Then
                                                        If Not Left(Scc, 1) = "B" Then
                                                            wErc = 5
                                                            P_EndSUb.Invoke
                                                            Exit Try
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                wErc = 9
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        Case "｢gst"
                                            If Scw IsNot Nothing AndAlso (Scw = StrDup(Scw.Length, "E"c) OrElse Scw = StrDup(Scw.Length, "F"c)) Then
                                                If Not Left(Scc, 1) = "A" Then
                                                    wErc = 5
                                                    P_EndSUb.Invoke
                                                    Exit Try
                                                End If
                                            Else
                                                wErc = 9
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                        Case "[｢gs"
                                            If Scw IsNot Nothing AndAlso (Scw = StrDup(Scw.Length, "E"c) OrElse Scw = StrDup(Scw.Length, "F"c)) Then
                                                If Scc IsNot Nothing Then
                                                    If Scc.Length > 0 Then
                                                        If Not Left(Scc, 1) = "A" Then
                                                            wErc = 5
                                                            P_EndSUb.Invoke
                                                            Exit Try
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                wErc = 9
                                                P_EndSUb.Invoke
                                                Exit Try
                                            End If
                                    End Select
                                    ' Cuts past the 5 and one more character in each aligned
                                    ' string, so the next piece starts two positions after the
                                    ' separator.
                                    Scm = Mid(Scm, K11 + 2)
                                    Scy = Mid(Scy, K11 + 2)
                                    Scf = Mid(Scf, K11 + 2)
                                    Ki5 += 1
                                Loop
                                ' The result code fills all of Tx2: 0 gives B, 1 gives A, and any
                                ' other Kj5 repeats the first code of the last argument's piece.
                                Select Case Kj5
                                    Case 0
                                        Tx2 = StrDup(Tx2.Length, "B"c)
                                    Case 1
                                        Tx2 = StrDup(Tx2.Length, "A"c)
                                    Case Else
                                        Tx2 = StrDup(Tx2.Length, Left(Scc, 1))
                                End Select
                            Else
                                wErc = 12
                                P_EndSUb.Invoke
                                Exit Try
                            End If
                        Else
                            ' For names without a parenthesised A011 text, date, now and time make
                            ' the result C, select and case leave Tx2 unchanged, and any other
                            ' name gives code 11.
                            Select Case Sck
                                Case "date"
                                    Tx2 = StrDup(Tx2.Length, "C"c)
                                Case "now"
                                    Tx2 = StrDup(Tx2.Length, "C"c)
                                Case "time"
                                    Tx2 = StrDup(Tx2.Length, "C"c)
                                Case "select", "case"
                                Case Else
                                    wErc = 11
                                    P_EndSUb.Invoke
                                    Exit Try
                            End Select
                        End If
                    Else
                        wErc = 10
                        P_EndSUb.Invoke
                        Exit Try
                    End If
                Else
                    ' KanG's -1 means no usable row and becomes code 1; any other nonzero value,
                    ' such as an exception number, becomes -1.
                    If wErc = -1 Then
                        wErc = 1
                        P_EndSUb.Invoke
                        Exit Try
                    ElseIf Not wErc = 0 Then
                        wErc = IIf(True, 2 - 3, 0)
                        P_EndSUb.Invoke
                        Exit Try
                    End If
                End If
                ' An H still present in Tx1 after all collapses gives code 14.
                If InStr(1, Tx1, "H") > 0 Then
                    wErc = 14
                    P_EndSUb.Invoke
                    Exit Try
                End If
                ' A minus-prefixed name whose result starts with A gives code 13; this is the last
                ' check, so no Exit Try follows.
                If Left(TxA, 1) = "-" And Left(Tx2, 1) = "A" Then
                    wErc = 13
                    P_EndSUb.Invoke
                End If
            End If
        Catch ex As Exception
            If wErc = 0 Then
                ' When Err.Number is 0, the IIf falls back to -1, so a caught exception never
                ' returns 0.
                wErc = IIf(Err.Number <> 0, Err.Number, 2 - 3)
                wMsg &= ex.Message
            End If
            P_EndSUb.Invoke
        End Try
        ' Every Exit Try and the caught exception reach here. Tx1 and Tx2 may already be
        ' partly collapsed when an error is returned.
        Msg = wMsg
        Erc = wErc
    End Sub
End Class
