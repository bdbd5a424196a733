Namespace H2Classes.Model

    ''' <summary>One replacement of a detail (明細置換) with its matching keyword.</summary>
    <Global.System.Serializable()>
    Partial Public Class MeisaiChikanClass

        Public Property 照合キーワード As String

    End Class

End Namespace
