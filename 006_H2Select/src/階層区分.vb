''' <summary>
''' Pairs a 区分 and a 階層名 with a numeric レベル, all set together by the constructor but writable
''' afterwards.
''' </summary>
Friend Class 階層区分

    Public Sub New(arg区分 As String, arg階層名 As String, argレベル As Integer)
        区分 = arg区分
        階層名 = arg階層名
        レベル = argレベル
    End Sub

    Public Property 区分 As String
    Public Property 階層名 As String
    Public Property レベル As Integer

End Class
