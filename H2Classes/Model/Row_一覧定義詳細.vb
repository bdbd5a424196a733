Namespace H2Classes.Model

    ''' <summary>One detail line of a list definition (一覧定義詳細).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_一覧定義詳細

        ''' <summary>
        ''' All fields start as Nothing, not "". VB's = "" treats Nothing as empty, but calling
        ''' Length or Split on an unset field throws NullReferenceException.
        ''' </summary>
        Public Property 区分 As String
        Public Property 階層 As String
        Public Property キーワード As String
        Public Property 除外キーワード As String
        Public Property 単位 As String
        Public Property 除外単位 As String
        Public Property 除外コード As String
        Public Property 備考 As String

    End Class

End Namespace
