Namespace SkClasses.Common.SkStringMath

    ''' <summary>The parameter-string helpers of SkStringData as plain calls (PrmGet(...) without an instance).</summary>
    Public Module ModuleSkStringMath

        ''' <summary>
        ''' One SkStringData instance, created once for the module, serves every forwarding call
        ''' below.
        ''' </summary>
        Private ReadOnly _sd As New SkStringData

        ''' <summary>
        ''' Omitting the delimiter means ";"; an empty delimiter also falls back to ";". Example:
        ''' PrmGet("項目名=経費;出力=False", "出力") gives "False".
        ''' </summary>
        Public Function PrmGet(ByVal strPrm As Object, ByVal strKey As String, Optional ByVal strDelimita As String = SkStringData.DefaultDelimita) As String
            Return _sd.PrmGet(strPrm, strKey, strDelimita)
        End Function

        ''' <summary>
        ''' The string passed in is not changed; keep the returned one. Example: PrmSet("a=1",
        ''' "b=2") gives "a=1;b=2".
        ''' </summary>
        Public Function PrmSet(ByVal strPrm As Object, ByVal strKeyValue As String, Optional ByVal strDelimita As String = SkStringData.DefaultDelimita) As String
            Return _sd.PrmSet(strPrm, strKeyValue, strDelimita)
        End Function

        Public Function skReplace(ByVal str As Object, ByVal strFind As String, ByVal strReplace As String) As String
            Return _sd.skReplace(str, strFind, strReplace)
        End Function

        Public Function KeywordHenkanToKey(ByVal str As Object) As String
            Return _sd.KeywordHenkanToKey(str)
        End Function

        ''' <summary>
        ''' Every [改行] comes back as CRLF, so a lone CR or LF sent through KeywordHenkanToKey
        ''' returns as CRLF.
        ''' </summary>
        Public Function KeywordHenkanToWord(ByVal str As Object) As String
            Return _sd.KeywordHenkanToWord(str)
        End Function

    End Module

End Namespace
