Namespace H2Classes.Model

    ''' <summary>One hierarchy name of the design documents (T090).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_T090_設計書階層名


    End Class

End Namespace
