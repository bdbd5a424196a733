Namespace H2Classes.Model

    ''' <summary>A detail to search, as read in connected mode from the hierarchy table (T116): the same fields as KensakuTaisyoMeisai_Model.</summary>
    <Global.System.Serializable()>
    Partial Public Class KensakuTaisyoMeisai_Model_Structure


    End Class

End Namespace
