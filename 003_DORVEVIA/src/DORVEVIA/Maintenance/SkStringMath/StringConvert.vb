Namespace DORVEVIA.Maintenance.SkStringMath
Public Class StringConvert

    ''' <summary>
    ''' Nothing gives an empty string. After StrConv widens the text, any remaining backslash is
    ''' replaced with the fullwidth yen sign.
    ''' </summary>
    Public Function Zenkaku(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return Microsoft.VisualBasic.StrConv(TargetMoji, vbWide).Replace("\", "￥")
    End Function

    ''' <summary>
    ''' This overload matches the MatchEvaluator form, so the Regex.Replace calls below can convert
    ''' each match.
    ''' </summary>
    Public Function Zenkaku(regmatch As System.Text.RegularExpressions.Match) As String
        Return Zenkaku(regmatch.ToString)
    End Function

    Public Function Hankaku(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return Microsoft.VisualBasic.StrConv(TargetMoji, vbNarrow)
    End Function

    Public Function Hankaku(regmatch As System.Text.RegularExpressions.Match) As String
        Dim TargetMoji As String = regmatch.ToString
        Return Hankaku(TargetMoji)
    End Function

    ''' <summary>
    ''' Only runs of fullwidth hyphen, period, digits and Latin letters become halfwidth; for
    ''' example, "ＡＢ１２あ" gives "AB12あ".
    ''' </summary>
    Public Function EisuHankakuHenkan(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(TargetMoji, "[－．０-９ａ-ｚＡ-Ｚ]+",
            AddressOf Hankaku)
    End Function

    ''' <summary>
    ''' Works the other way from EisuHankakuHenkan: "A-1あ" gives "Ａ－１あ", and other characters are
    ''' left alone.
    ''' </summary>
    Public Function EisuZenkakuHenkan(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(TargetMoji, "[-.0-9a-zA-Z]+",
            AddressOf Zenkaku)
    End Function

    ''' <summary>
    ''' Only runs of halfwidth katakana are widened; every other character stays as it is.
    ''' </summary>
    Public Function KanaZenkakuHenkan(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(TargetMoji, "[ｦ-ﾟ]+",
            AddressOf Zenkaku)
    End Function

    ''' <summary>
    ''' Narrows fullwidth katakana from ァ to ヴ and the long vowel mark, leaving hiragana and kanji
    ''' unchanged.
    ''' </summary>
    Public Function KanaHankakuHenkan(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(TargetMoji, "[ァ-ヴー]+",
            AddressOf Hankaku)
    End Function

    ''' <summary>
    ''' Uses the opposite set: everything except fullwidth katakana and ー is narrowed, so katakana
    ''' stays fullwidth.
    ''' </summary>
    Public Function KanaIgaiHankakuHenkan(TargetMoji As String) As String
        If TargetMoji Is Nothing Then
            Return ""
        End If
        Return System.Text.RegularExpressions.Regex.Replace(TargetMoji, "[^ァ-ヴー]+",
            AddressOf Hankaku)
    End Function

End Class
End Namespace
