''' <summary>
''' Pairs a year string with a date string, and its text form shows only the year.
''' </summary>
Class 工事情報_年度コンボ
    Public Property 年度 As String
    Public Property 日付 As String

    Public Overrides Function ToString() As String
        Return 年度
    End Function
End Class
