Namespace H2Classes.Model

    ''' <summary>One search hit of the master search: code, note text and the score it reached.</summary>
    <Global.System.Serializable()>
    Public Class Row_Select_検索結果
        Inherits Row_Select_Base

        Public Property 単価コード As String
        Public Property Bikou As String
        Public Property ポイント As Integer
        Public Property 階層名 As String
        Public Property 工種別歩掛年月日 As String

    End Class

End Namespace
