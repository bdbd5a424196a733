Namespace SkClasses.Common.SkStringMath

    ''' <summary>
    ''' Parameter-center call forms part 007 (H2.Tankahyo) uses with an attribute-name array: the values of one
    ''' record as "属性名" &amp; vbTab &amp; "値" entries, one attribute read with the array, and the period check on
    ''' such entries.
    ''' </summary>
    Partial Public Class SkStringData

        ''' <summary>One entry per name of str属性名: the name, a tab, and its value in strRecord ("" when absent).</summary>
        Public Function ParameterCenter値取出(ByVal strRecord As String, ByVal str属性名() As String) As String()
            Dim lst As New List(Of String)
            If str属性名 Is Nothing Then Return lst.ToArray
            For Each name As String In str属性名
                lst.Add(name & vbTab & 属性値(strRecord, str属性名, name))
            Next
            Return lst.ToArray
        End Function

        ''' <summary>The attribute str取出属性名 of strRecord, the other names of str属性名 ending its value.</summary>
        Public Function ParameterCenter値取出(ByVal strRecord As String, ByVal str属性名() As String, ByVal str取出属性名 As String) As String
            Return 属性値(strRecord, str属性名, str取出属性名)
        End Function

        ''' <summary>
        ''' The period check on entries made by ParameterCenter値取出(record, names): True when 開始年月日..終了年月日
        ''' (both inclusive, blank = open) holds str歩掛年月; a blank or unreadable str歩掛年月 is not checked.
        ''' </summary>
        Public Function ParameterCenter値取出_有効範囲判定(ByVal str歩掛年月 As Object, ByVal str属性値() As String) As Boolean
            Dim d As Date
            If str歩掛年月 Is Nothing OrElse Not Date.TryParse(CStr(str歩掛年月), d) Then Return True
            If str属性値 Is Nothing Then Return True
            For Each entry As String In str属性値
                If entry Is Nothing Then Continue For
                Dim p As Integer = entry.IndexOf(vbTab)
                If p < 0 Then Continue For
                Dim name As String = entry.Substring(0, p)
                Dim dValue As Date
                If Not Date.TryParse(entry.Substring(p + 1), dValue) Then Continue For
                If name = "開始年月日" AndAlso d < dValue Then Return False
                If name = "終了年月日" AndAlso d > dValue Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
