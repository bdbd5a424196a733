Namespace H2Classes.Model

    ''' <summary>One list definition (一覧定義) of the unit-price table jobs.</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_一覧定義リスト

        ''' <summary>
        ''' The title object and the 分類１ to 検索方法 and 一覧定義名 strings below carry the same fields, and
        ''' nothing here keeps them equal.
        ''' </summary>
        Public Property rec一覧定義表題 As Row_一覧定義表題
        Public Property 分類１ As String
        Public Property 分類２ As String
        Public Property 分類３ As String
        Public Property 検索方法 As String
        Public Property 一覧定義名 As String
        Public Property 更新 As String
        ''' <summary>
        ''' Both lists start as Nothing, so a caller must create them before adding entries.
        ''' </summary>
        Public Property lst一覧定義詳細 As List(Of Row_一覧定義詳細)
        Public Property lst一覧定義履歴 As List(Of Row_一覧定義履歴)
        Public Property 一覧定義表題 As String
        Public Property 一覧定義履歴 As String
        Public Property 一覧定義詳細 As String
        Public Property 備考 As String
        Public Property 備考_社内 As String

    End Class

End Namespace
