' Reformats a display formula and checks its syntax: quoted, #-delimited and bracketed literals
' are masked out of a normalized copy, so that only the plain expression text between them goes to
' CheckSiki_Syosiki_Sub, while the literals themselves are copied into the result unchanged. Two
' strings move in step: a normalized working copy used to find delimiters, and the trimmed
' original that supplies the output. Each masking step keeps their lengths equal, so one position
' indexes both. The error code and message are held in locals and written back to the caller in
' Finally on every exit path.
Option Strict Off
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon.H2Kihon_Consts
Imports H2.Kihon.Kihon_ViewModel_KeisanSettei.CalculatorCheck.H2Enums
Imports H2.Kihon.Kihon_ViewModel_KeisanSettei.CalculatorImp.H2Enums
Imports H2.Kihon.Kihon_ViewModel_KeisanSettei.ImportRefClass
Imports H2.Kihon.H2KihonEnums
Imports SkClasses.CalculatorNET60.LibCalculatorNET
Imports SkCommonEnums
Imports SkCalculate
Imports SkCommonCalculate
Partial Public Class Kihon_ViewModel_KeisanSettei

    ''' <summary>
    ''' 表示計算式の構文チェック(NET)
    ''' </summary>
    Public Sub CheckSiki_Syosiki(ByRef m010 As String, ByRef Erc As Integer, ByRef Msg As String)
        ' The caller's Erc is kept unless a rule below sets it, and new messages are appended to
        ' the incoming Msg rather than replacing it.
        Dim lErc As Integer = Erc
        Dim lMsg As String = Msg
        Dim sSiki As String = "" ''再編成式
        Dim lSiki As String = ""
        Dim lSiki1 As String = ""
        Dim lSiki2 As String = ""
        Dim wString As String = ""
        Dim lSiki3 As String = ""
        Dim lSiki4 As String = ""
        Dim iPos As Integer = 0
        Dim jPos As Integer = 0
        Dim iCnt As Integer = 0
        Try
            ' The kana, case and width normalized copy is used only to search for delimiters, so
            ' they are found whatever form they were typed in.
            lSiki = StrConv(m010, VbStrConv.Hiragana)
            lSiki = StrConv(lSiki, VbStrConv.Lowercase Or VbStrConv.Narrow)

            ' On this error m010 is returned unchanged, and Finally still copies the error code
            ' and message back.
            If InStr(1, lSiki, """") > 0 Then
                lErc = 1
                lMsg = lMsg & "計算式 " & m010 & "にはダブルコーテイションは使えません。"
                Exit Sub
            End If

            lSiki = lSiki.Trim
            ' lSiki2 keeps the original characters; every position found in lSiki is applied to it
            ' as well.
            lSiki2 = m010.Trim
            iPos = InStr(1, lSiki, "'")
            ' For "a+'xy'", iPos=3 and jPos=3, so lSiki becomes "a+" then CR, two spaces, CR; the
            ' literal keeps its length of 4 but can no longer be seen by the later searches.
            While iPos > 0
                lSiki1 = Mid(lSiki, iPos + 1)
                wString = Mid(lSiki2, iPos + 1)
                jPos = InStr(1, lSiki1, "'")
                If jPos > 0 Then
                    jPos = InStr(1, lSiki1, "'")
                    lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                    lSiki2 = Left(lSiki2, iPos - 1) + "'" + Left(wString, jPos - 1) + "'" + Mid(wString, jPos + 1)
                Else
                    ' An opener with no closer stops this loop, so it and any later openers of the
                    ' same kind stay unmasked and are treated as plain text.
                    Exit While
                End If
                iPos = InStr(1, lSiki, "'")
            End While

            iPos = InStr(1, lSiki, "#")
            While iPos > 0
                lSiki1 = Mid(lSiki, iPos + 1)
                wString = Mid(lSiki2, iPos + 1)
                jPos = InStr(1, lSiki1, "#")
                If jPos > 0 Then
                    lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                    lSiki2 = Left(lSiki2, iPos - 1) + "#" + Left(wString, jPos - 1) + "#" + Mid(wString, jPos + 1)
                Else
                    Exit While
                End If
                iPos = InStr(1, lSiki, "#")
            End While

            ' Unlike the quote loops, a minus directly before the bracket is absorbed into the
            ' masked region. For "a-｢b｣", iPos=3 and jPos=2, so positions 2 to 5 become CR, two
            ' spaces, CR, and the length stays at 5.
            iPos = InStr(1, lSiki, "｢")
            While iPos > 0
                lSiki1 = Mid(lSiki, iPos + 1)
                wString = Mid(lSiki2, iPos + 1)
                jPos = InStr(1, lSiki1, "｣")
                If jPos > 0 Then
                    If iPos > 1 Then
                        If Mid(lSiki, iPos - 1, 1) = "-" Then
                            lSiki = Left(lSiki, iPos - 2) + vbCr + Space(jPos) + vbCr + Mid(lSiki1, jPos + 1)
                            lSiki2 = Left(lSiki2, iPos - 2) + "-｢" + Left(wString, jPos - 1) + "｣" + Mid(wString, jPos + 1)
                        Else
                            lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                            lSiki2 = Left(lSiki2, iPos - 1) + "｢" + Left(wString, jPos - 1) + "｣" + Mid(wString, jPos + 1)
                        End If
                    Else
                        lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                        lSiki2 = Left(lSiki2, iPos - 1) + "｢" + Left(wString, jPos - 1) + "｣" + Mid(wString, jPos + 1)
                    End If
                Else
                    Exit While
                End If
                iPos = InStr(1, lSiki, "｢")
            End While

            iPos = InStr(1, lSiki, "[")
            While iPos > 0
                lSiki1 = Mid(lSiki, iPos + 1)
                wString = Mid(lSiki2, iPos + 1)
                jPos = InStr(1, lSiki1, "]")
                If jPos > 0 Then
                    If iPos > 1 Then
                        If Mid(lSiki, iPos - 1, 1) = "-" Then
                            lSiki = Left(lSiki, iPos - 2) + vbCr + Space(jPos) + vbCr + Mid(lSiki1, jPos + 1)
                            lSiki2 = Left(lSiki2, iPos - 2) + "-[" + Left(wString, jPos - 1) + "]" + Mid(wString, jPos + 1)
                        Else
                            lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                            lSiki2 = Left(lSiki2, iPos - 1) + "[" + Left(wString, jPos - 1) + "]" + Mid(wString, jPos + 1)
                        End If
                    Else
                        lSiki = Left(lSiki, iPos - 1) + vbCr + Space(jPos - 1) + vbCr + Mid(lSiki1, jPos + 1)
                        lSiki2 = Left(lSiki2, iPos - 1) + "[" + Left(wString, jPos - 1) + "]" + Mid(wString, jPos + 1)
                    End If
                Else
                    Exit While
                End If
                iPos = InStr(1, lSiki, "[")
            End While

            ' Each CR pair now marks one literal; the text before it is checked, and the literal
            ' itself is taken from lSiki2.
            iPos = InStr(1, lSiki, vbCr)
            While iPos > 0
                lSiki1 = Mid(lSiki, iPos + 1)
                wString = Mid(lSiki2, iPos + 1)
                jPos = InStr(1, lSiki1, vbCr)
                If jPos > 0 Then
                    lSiki3 = Left(lSiki, iPos - 1)
                    lSiki4 = Left(lSiki2, iPos - 1)
                    ' iCnt and both copies of the preceding text go to the sub, and lSiki4 is used
                    ' as it stands after that call.
                    CheckSiki_Syosiki_Sub(iCnt, lSiki3, lSiki4)
                    If iPos > 1 Then
                        ' A separating space is added unless the preceding text already ends in a
                        ' space or "(", and never when the literal starts the formula.
                        If Not (lSiki4.EndsWith(" ") Or lSiki4.EndsWith("(")) Then
                            lSiki3 = lSiki3 + " "
                            lSiki4 = lSiki4 + " "
                        End If
                    End If
                    ' This span runs from the opening delimiter, or the absorbed minus, through
                    ' the closing delimiter, because jPos counts from just after the first CR.
                    sSiki = sSiki + lSiki4 + Mid(lSiki2, iPos, jPos + 1)
                    lSiki = Mid(lSiki1, jPos + 1)
                    lSiki2 = Mid(wString, jPos + 1)
                    ' A space is inserted before the following text unless it starts with a space,
                    ' ")" or ","; it is added to both strings so they stay aligned.
                    If Mid(wString, jPos + 1).Length > 0 Then
                        If Not (Mid(wString, jPos + 1, 1) = " " Or Mid(wString, jPos + 1, 1) = ")" Or Mid(wString, jPos + 1, 1) = ",") Then
                            lSiki = " " + lSiki
                            lSiki2 = " " + lSiki2
                        End If
                    End If
                Else
                    Exit While
                End If
                iPos = InStr(1, lSiki, vbCr)
            End While


            ' The text after the last literal, or the whole formula if there are none, gets the
            ' same check.
            lSiki3 = lSiki
            lSiki4 = lSiki2
            CheckSiki_Syosiki_Sub(iCnt, lSiki3, lSiki4)
            ' m010 is replaced only on this path.
            m010 = sSiki + lSiki4
            Exit Sub
        Catch ex As Exception
        Finally
            ' The empty Catch swallows any exception, leaving m010 as passed in while Erc and Msg
            ' still receive the locals.
            Erc = lErc
            Msg = lMsg

        End Try
    End Sub

End Class
