Namespace H2Classes.Model

    ''' <summary>The cover data (鏡) of a construction-package unit price.</summary>
    <Global.System.Serializable()>
    Partial Public Class Sp_Kagami


    End Class

End Namespace
