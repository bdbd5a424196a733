Namespace H2Classes.Model

    ''' <summary>One composition line of a construction package (構成).</summary>
    <Global.System.Serializable()>
    Partial Public Class SP_KoseiClass

        Public Property 構成 As String
        Public Property C_code_branch As String

    End Class

End Namespace
