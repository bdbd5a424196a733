Namespace H2Classes.Model

    ''' <summary>One entry of the display settings (表示設定): kind, the text saved in the database, shown or not and its priority.</summary>
    <Global.System.Serializable()>
    Public Class Row_表示設定

        Public Property 区分 As String
        Public Property DB保存文字 As String
        Public Property 表示_非表示 As Boolean
        Public Property 優先度 As Integer

    End Class

End Namespace
