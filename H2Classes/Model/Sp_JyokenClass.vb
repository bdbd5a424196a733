Namespace H2Classes.Model

    ''' <summary>The conditions of a construction package (施工パッケージ 条件).</summary>
    <Global.System.Serializable()>
    Partial Public Class Sp_JyokenClass

        Public Property 構成番号 As String
        Public Property 条件 As String
        Public Property Rem2 As String

    End Class

End Namespace
