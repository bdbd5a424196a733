Namespace SkClasses.Common

    ''' <summary>Call forms part 007 (H2.Tankahyo) uses: ValueGet and valueGet2 without a default / message argument.</summary>
    Partial Public Class Dictionary

        ''' <summary>The value stored under strKey; Nothing when the key is missing or holds Nothing.</summary>
        Public Overloads Function ValueGet(ByVal dic As Dictionary(Of String, Object), ByVal strKey As String) As Object
            Return ValueGet(dic, strKey, Nothing)
        End Function

        ''' <summary>valueGet2 when the caller does not want the failure message: "" on any failure.</summary>
        Public Overloads Function valueGet2(ByVal dic親 As Dictionary(Of String, Object), ByVal strKeyWord As String) As String
            Dim strMes As String = ""
            Return valueGet2(dic親, strKeyWord, strMes)
        End Function

    End Class

End Namespace
