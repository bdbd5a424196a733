Namespace H2Classes.Model

    ''' <summary>The title of a list definition (一覧定義表題).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_一覧定義表題


    End Class

End Namespace
