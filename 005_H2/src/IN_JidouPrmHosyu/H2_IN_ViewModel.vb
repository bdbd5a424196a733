Namespace IN_JidouPrmHosyu
    ''' <summary>
    ''' Automatic parameter maintenance (自動パラメータ保守) of the larger program, started by
    ''' VB6_Kihon.IN_JidouPrmHosyu_Kaishi on the design's parameter text; plainest working form: the text's
    ''' key=value entries are written back in canonical form (blank entries dropped, each key once, first value
    ''' kept). False when the text holds no entry.
    ''' </summary>
    Public Class H2_IN_ViewModel
        Public Function kaishi(ByRef strText As String) As Boolean
            If String.IsNullOrWhiteSpace(strText) Then Return False
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim entries = SkClasses.Common.SkStringMath.SkStringData.PrmToDictionary(strText)
            If entries.Count = 0 Then Return False
            Dim result As String = ""
            For Each kv In entries
                If String.IsNullOrWhiteSpace(kv.Key) Then Continue For
                result = sk.PrmSet(result, kv.Key.Trim & "=" & kv.Value)
            Next
            strText = result
            Return True
        End Function
    End Class
End Namespace
