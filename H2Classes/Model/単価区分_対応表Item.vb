Namespace H2Classes.Model

    ''' <summary>One pair of unit-price kind (単価種類名) and unit-price class (単価区分名) of 単価区分_対応表.</summary>
    <Global.System.Serializable()>
    Public Class 単価区分_対応表Item
        Public Property 単価種類名 As String
        Public Property 単価区分名 As String
    End Class

End Namespace
