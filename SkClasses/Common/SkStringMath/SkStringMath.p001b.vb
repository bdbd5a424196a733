Namespace SkClasses.Common.SkStringMath

    ''' <summary>The number layout part 001 (H2.Innsatu) uses for print cells (小数桁合わせ).</summary>
    Partial Public Class SkStringMath

        ''' <summary>
        ''' Lines a number up on its decimal point for printing: the decimal point stands in column
        ''' intShosuLen (the integer part right-aligned in intShosuLen - 1 characters) and the decimal part is padded with spaces to intShosuLen_大 digits (a value
        ''' without decimals gets blanks where the point and digits would stand), the whole right-aligned in
        ''' intAtaiLen characters. Example: ("12.5", 15, 12, 3) gives "12.5  " right-aligned in 15 characters.
        ''' Digits are never cut; a text that is no number comes back unchanged.
        ''' </summary>
        Public Function SyosyKetaHyoji(ByVal strAtai As String, ByVal intAtaiLen As Integer, ByVal intShosuLen As Integer, ByVal intShosuLen_大 As Integer) As String
            If strAtai Is Nothing Then Return ""
            Dim s As String = strAtai.Trim
            If s = "" OrElse Not IsNumeric(s) Then Return strAtai
            Dim p As Integer = s.IndexOf(".")
            Dim strInt As String = If(p < 0, s, s.Substring(0, p))
            Dim strDec As String = If(p < 0, "", s.Substring(p + 1))
            Dim strDecPart As String = ""
            If intShosuLen_大 > 0 Then
                If strDec = "" Then
                    strDecPart = Space(intShosuLen_大 + 1)
                ElseIf strDec.Length < intShosuLen_大 Then
                    strDecPart = "." & strDec & Space(intShosuLen_大 - strDec.Length)
                Else
                    strDecPart = "." & strDec
                End If
            ElseIf strDec <> "" Then
                strDecPart = "." & strDec
            End If
            Return (strInt.PadLeft(Math.Max(intShosuLen - 1, 0)) & strDecPart).PadLeft(intAtaiLen)
        End Function

    End Class

End Namespace
