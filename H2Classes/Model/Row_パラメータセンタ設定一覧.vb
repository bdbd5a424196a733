Namespace H2Classes.Model

    ''' <summary>One entry of the parameter-centre settings list (パラメータセンタ設定一覧).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_パラメータセンタ設定一覧

        ''' <summary>
        ''' Holds the whole SetteiTemplate while the members below repeat several of its fields by
        ''' name. Nothing here copies between them, so a change on one side leaves the other as it
        ''' was.
        ''' </summary>
        Public Property Based設定テンプレート As SetteiTemplate
        Public Property ユーザー編集不可 As Row_SetteiBase_編集モード
        Public Property 初期値 As String
        Public Property 設定Type As String
        Public Property 設定レベル As String
        Public Property 設定値Item As String
        Public Property 名称 As String
        Public Property 名称_ID As String
        Public Property パラメータセンタ設定グループ名 As String
        Public Property DataVersion As String

    End Class

End Namespace
