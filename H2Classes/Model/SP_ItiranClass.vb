Namespace H2Classes.Model

    ''' <summary>One list entry of the construction-package lists (一覧).</summary>
    <Global.System.Serializable()>
    Partial Public Class SP_ItiranClass


    End Class

End Namespace
