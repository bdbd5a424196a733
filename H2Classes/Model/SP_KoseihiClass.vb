Namespace H2Classes.Model

    ''' <summary>One composition-ratio line of a construction package (構成比).</summary>
    <Global.System.Serializable()>
    Partial Public Class SP_KoseihiClass


    End Class

End Namespace
