Namespace H2Classes.Model

    ''' <summary>What a master search looks through (検索対象).</summary>
    <Global.System.Serializable()>
    Partial Public Class 検索対象

        Public Property A010 As String

    End Class

End Namespace
