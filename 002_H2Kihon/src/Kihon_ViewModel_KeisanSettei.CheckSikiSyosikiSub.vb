' Rewrites a formula string into a canonical spaced form. It turns full-width and symbolic
' characters into ASCII operators, trims spaces around brackets and commas, pads each listed
' operator and keyword with spaces through repeated C000SeiSpa passes, then takes the padding back
' off minus signs judged unary. Each edit is located by searching Tx0 and applied at the same
' position in Tx1, so the two strings must start character-aligned and stay so. Each C000SeiSpa
' pass reads the previous result from Str/StrS and writes its own result there, using Radix/RadixS
' as scratch.
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.GridColumnExtensions
Imports GrapeCity.Windows.SpreadGrid.Input
Imports Microsoft.Win32
Imports SkClass = SkClasses.Common
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Master
Imports SkClasses
Imports H2Classes.Model
Imports H2.Select
Imports H2.PDFConv
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports Microsoft.Web.WebView2.Wpf
Imports H2Classes.Model.NknSimulation
Imports H2Classes.Model.KMS
Imports H2Classes.Api
Imports H2Classes.Model.BukkenInnsatuRoute
Imports H2Classes.Model.KM
Imports GrapeCity.Windows.SpreadGrid.GroupOutline
Imports H2Classes.Model.Kihon
Imports H2Classes.ViewModel
Imports System.Runtime.CompilerServices


Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' I1 works as a call counter: the leading-minus handling further down applies only when it is
    ''' 0 on entry, and it is incremented at the end unless an exception is caught, in which case
    ''' Tx0/Tx1 keep whatever partial edits were made.
    ''' </summary>
    Public Sub CheckSiki_Syosiki_Sub(ByRef I1 As Integer, ByRef Tx0 As String, ByRef Tx1 As String)
        Try
            Dim Radix As String = ""
            Dim RadixS As String = ""
            Dim Str As String = ""
            Dim StrS As String = ""
            Dim No As Integer = 0
            Dim frg As Integer = 0
            ' A blank or all-space Tx0 is left untouched but still counts as a call through I1.
            If Trim(Tx0).Length > 0 Then
                ' Both strings grow by one character at the same spot, which keeps positions found
                ' in Tx0 valid for Tx1.
                While InStr(1, Tx0, "≦") > 0
                    No = InStr(1, Tx0, "≦")
                    Tx0 = Left(Tx0, No - 1) & "<=" & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & "<=" & Mid(Tx1, No + 1)
                End While
                While InStr(1, Tx0, "≧") > 0
                    No = InStr(1, Tx0, "≧")
                    Tx0 = Left(Tx0, No - 1) & ">=" & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & ">=" & Mid(Tx1, No + 1)
                End While
                ' These one-for-one swaps use the Mid statement in place, so lengths do not
                ' change.
                While InStr(1, Tx0, "×") > 0
                    No = InStr(1, Tx0, "×")
                    Mid(Tx0, No, 1) = "*"
                    Mid(Tx1, No, 1) = "*"
                End While
                While InStr(1, Tx0, "÷") > 0
                    No = InStr(1, Tx0, "÷")
                    Mid(Tx0, No, 1) = "/"
                    Mid(Tx1, No, 1) = "/"
                End While
                While InStr(1, Tx0, "￥") > 0
                    No = InStr(1, Tx0, "￥")
                    Mid(Tx0, No, 1) = "\"
                    Mid(Tx1, No, 1) = "\"
                End While
                ' Brackets, periods and commas are converted in Tx1 only; because each swap is one
                ' character for one, positions still line up with Tx0.
                While InStr(1, Tx1, "（") > 0
                    No = InStr(1, Tx1, "（")
                    Mid(Tx1, No, 1) = "("
                End While
                While InStr(1, Tx1, "）") > 0
                    No = InStr(1, Tx1, "）")
                    Mid(Tx1, No, 1) = ")"
                End While
                While InStr(1, Tx1, "．") > 0
                    No = InStr(1, Tx1, "．")
                    Mid(Tx1, No, 1) = "."
                End While
                While InStr(1, Tx1, "，") > 0
                    No = InStr(1, Tx1, "，")
                    Mid(Tx1, No, 1) = ","
                End While
                ' Deletes one space of each pair until no double space is left, e.g. "a   b"
                ' becomes "a b".
                No = InStr(1, Tx0, "  ")
                While No > 0
                    Tx0 = Left(Tx0, No - 1) & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & Mid(Tx1, No + 1)
                    No = InStr(1, Tx0, "  ")
                End While
                No = InStr(1, Tx0, " (")
                While No > 0
                    Tx0 = Left(Tx0, No - 1) & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & Mid(Tx1, No + 1)
                    No = InStr(1, Tx0, " (")
                End While
                ' Left(Tx0, No) keeps the "(" and Mid from No + 2 drops the single space after it.
                No = InStr(1, Tx0, "( ")
                While No > 0
                    Tx0 = Left(Tx0, No) & Mid(Tx0, No + 2)
                    Tx1 = Left(Tx1, No) & Mid(Tx1, No + 2)
                    No = InStr(1, Tx0, "( ")
                End While
                No = InStr(1, Tx0, " )")
                While No > 0
                    Tx0 = Left(Tx0, No - 1) & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & Mid(Tx1, No + 1)
                    No = InStr(1, Tx0, " )")
                End While
                No = InStr(1, Tx0, " ,")
                While No > 0
                    Tx0 = Left(Tx0, No - 1) & Mid(Tx0, No + 1)
                    Tx1 = Left(Tx1, No - 1) & Mid(Tx1, No + 1)
                    No = InStr(1, Tx0, " ,")
                End While
                ' After the " ," cleanup above, this gives each comma exactly one following space,
                ' e.g. "f(a,b)" becomes "f(a, b)".
                No = InStr(1, Tx0, ",")
                While No > 0
                    If Mid(Tx0, No + 1, 1) = " " Then
                        Radix = Radix & Left(Tx0, No)
                        RadixS = RadixS & Left(Tx1, No)
                    Else
                        Radix = Radix & Left(Tx0, No) & " "
                        RadixS = RadixS & Left(Tx1, No) & " "
                    End If
                    Tx0 = Mid(Tx0, No + 1)
                    Tx1 = Mid(Tx1, No + 1)
                    No = InStr(1, Tx0, ",")
                End While
                ' The text after the last comma is appended unchanged.
                Radix = Radix & Tx0
                RadixS = RadixS & Tx1
                Str = Radix
                StrS = RadixS
                ' Multi-character comparisons are padded before the single "=", "<" and ">"
                ' passes, whose exception characters then stop "<>", "<=" and ">=" from being
                ' split.
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "^")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "/")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "*")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "\")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "mod")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "-")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "+")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "&")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "<>")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "<=")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", ">=")
                ' No space is inserted before "=" when it follows "<" or ">", and none after "<"
                ' before ">" or "=", so "a <= b" stays intact.
                C000SeiSpa(Radix, Str, RadixS, StrS, "<", ">", " ", " ", "=")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", ">", "=", "<")
                C000SeiSpa(Radix, Str, RadixS, StrS, "<", " ", " ", "=", ">")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "like")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "between")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "not")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "and")
                ' "or" gets no space before it after "x" or "f", and none after it before "m", so
                ' the "or" inside "xor" is left joined.
                C000SeiSpa(Radix, Str, RadixS, StrS, "x", "f", "m", " ", "or")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "xor")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "eqv")
                C000SeiSpa(Radix, Str, RadixS, StrS, " ", " ", " ", " ", "imp")
                ' Tx0/Tx1 are emptied here and rebuilt from Str/StrS while minus signs are
                ' examined.
                Tx0 = ""
                Tx1 = ""
                ' The padding turns a leading "-5" into " - 5", putting "-" at position 2; only
                ' the "-" is kept and Mid from 4 skips " - ", giving "-5".
                If I1 = 0 And InStr(1, Str, "-") = 2 Then
                    Tx0 = Mid(Str, 2, 1)
                    Tx1 = Mid(StrS, 2, 1)
                    Str = Mid(Str, 4)
                    StrS = Mid(StrS, 4)
                End If
                While InStr(1, Str, "-") > 0
                    No = InStr(1, Str, "-")
                    If No > 2 Then
                        frg = -1
                        ' Looks two characters back, past the pad space, at the token before the
                        ' minus; a bracket, comma, operator or keyword ending there marks it unary
                        ' (frg = 0).
                        Select Case Mid(Str, No - 2, 1)
                            ' Deletes the pad space between "(" and "-"; e.g. "( - b)" becomes "(-
                            ' b)" and No moves back to 2.
                            Case "("
                                Str = Left(Str, No - 2) & Mid(Str, No)
                                StrS = Left(StrS, No - 2) & Mid(StrS, No)
                                No = No - 1
                                frg = 0
                            Case ","
                                frg = 0
                            Case "t"
                                If No >= 5 AndAlso Mid(Str, No - 4, 3) = "not" Then
                                    frg = 0
                                End If
                            Case "^", "*", "/", "\"
                                frg = 0
                            Case "d"
                                If No >= 5 AndAlso (Mid(Str, No - 4, 3) = "mod" Or Mid(Str, No - 4, 3) = "and") Then
                                    frg = 0
                                End If
                            Case "-", "+", "&", "<", ">", "="
                                frg = 0
                            Case "e"
                                If No >= 6 AndAlso Mid(Str, No - 5, 4) = "like" Then
                                    frg = 0
                                End If
                            Case "n"
                                If No >= 9 AndAlso Mid(Str, No - 8, 7) = "between" Then
                                    frg = 0
                                End If
                            Case "r"
                                If No >= 5 AndAlso Mid(Str, No - 4, 3) = "xor" Then
                                    frg = 0
                                End If
                                If No >= 4 AndAlso Mid(Str, No - 3, 2) = "or" Then
                                    frg = 0
                                End If
                            Case "v"
                                If No >= 5 AndAlso Mid(Str, No - 4, 3) = "eqv" Then
                                    frg = 0
                                End If
                            Case "p"
                                If No >= 5 AndAlso Mid(Str, No - 4, 3) = "imp" Then
                                    frg = 0
                                End If
                        End Select
                        Tx0 = Tx0 & Left(Str, No)
                        Tx1 = Tx1 & Left(StrS, No)
                        ' A binary minus keeps its trailing space, while a unary one skips it,
                        ' e.g. "a * - b" is rebuilt as "a * -b".
                        If frg <> 0 Then
                            Str = Mid(Str, No + 1)
                            StrS = Mid(StrS, No + 1)
                        Else
                            Str = Mid(Str, No + 2)
                            StrS = Mid(StrS, No + 2)
                        End If
                    ElseIf I1 = 0 And No > 1 Then
                        Tx0 = Tx0 & Left(Str, No)
                        Tx1 = Tx1 & Left(StrS, No)
                        Str = Mid(Str, No + 2)
                        StrS = Mid(StrS, No + 2)
                    Else
                        Tx0 = Tx0 & Left(Str, No)
                        Tx1 = Tx1 & Left(StrS, No)
                        Str = Mid(Str, No + 1)
                        StrS = Mid(StrS, No + 1)
                    End If
                End While
                Tx0 = Tx0 & Str
                Tx1 = Tx1 & StrS
            End If
            I1 = I1 + 1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Pads every occurrence of txt with single spaces. Tx1/Tx3 are the inputs and are rebuilt as
    ''' outputs, while Tx0/Tx2 take the inputs and are consumed. Tx4/Tx5 list characters that
    ''' suppress the space before txt, and Tx6/Tx7 list those that suppress the space after it.
    ''' </summary>
    Public Sub C000SeiSpa(ByRef Tx0 As String, ByRef Tx1 As String, ByRef Tx2 As String, ByRef Tx3 As String, ByVal Tx4 As String, ByVal Tx5 As String, ByVal Tx6 As String, ByVal Tx7 As String, ByVal txt As String)
        Try
            Dim No As Integer = 0
            ' Moves the current text into the consumed slots so the output slots can be rebuilt
            ' from empty.
            Tx0 = Tx1
            Tx1 = ""
            Tx2 = Tx3
            Tx3 = ""
            No = InStr(1, Tx0, txt)
            While No > 0
                Tx1 = Tx1 & Left(Tx0, No - 1)
                Tx3 = Tx3 & Left(Tx2, No - 1)
                Dim Wtxt As String
                ' A space is added before txt unless the preceding character is a space or one of
                ' the exceptions.
                If No > 1 Then
                    Wtxt = Mid(Tx0, No - 1, 1)
                    If Wtxt <> " " AndAlso Wtxt <> Tx4 AndAlso Wtxt <> Tx5 Then
                        Tx1 = Tx1 & " "
                        Tx3 = Tx3 & " "
                    End If
                Else
                    ' When txt is at the start of the remaining text, a space is added unless the
                    ' output already ends in one; on the first match the output is empty, so "-a"
                    ' gains a leading space.
                    If Right(Tx1, 1) <> " " Then
                        Tx1 = Tx1 & " "
                        Tx3 = Tx3 & " "
                    End If
                End If
                ' txt itself is appended to both outputs, so Tx3 receives the text searched for in
                ' Tx0, not Tx2's own characters at that spot.
                Tx1 = Tx1 & txt
                Tx3 = Tx3 & txt
                ' Past the end, Mid returns an empty string, which differs from " ", so an
                ' operator at the very end still gets a trailing space.
                Wtxt = Mid(Tx0, No + txt.Length, 1)
                If Wtxt <> " " AndAlso Wtxt <> Tx6 AndAlso Wtxt <> Tx7 Then
                    Tx1 = Tx1 & " "
                    Tx3 = Tx3 & " "
                End If
                ' Both consumed strings drop the same number of characters, keeping them aligned
                ' for the next search.
                Tx0 = Mid(Tx0, No + txt.Length)
                Tx2 = Mid(Tx2, No + txt.Length)
                No = InStr(1, Tx0, txt)
            End While
            ' The unmatched remainder is appended, and Tx0/Tx2 are left holding that tail.
            Tx1 = Tx1 & Tx0
            Tx3 = Tx3 & Tx2
        Catch ex As Exception

        End Try
    End Sub
End Class
