Namespace H2Classes.Model

    ''' <summary>Data helpers of the construction-package unit prices (施工パッケージ).</summary>
    <Global.System.Serializable()>
    Partial Public Class H2_SP_Models


    End Class

End Namespace
