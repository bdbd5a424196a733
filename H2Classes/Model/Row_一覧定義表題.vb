Namespace H2Classes.Model

    ''' <summary>The title of a list definition (一覧定義表題).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_一覧定義表題

        ''' <summary>
        ''' Each field here also exists with the same name and type on Row_一覧定義リスト, so values can be
        ''' copied across member by member.
        ''' </summary>
        Public Property 一覧定義名 As String
        Public Property 分類１ As String
        Public Property 分類２ As String
        Public Property 分類３ As String
        Public Property 検索方法 As String
        Public Property 備考 As String
        Public Property 備考_社内 As String


    End Class

End Namespace
