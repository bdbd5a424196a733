Namespace H2Classes.Model

    ''' <summary>The correspondence of unit-price kinds and unit-price classes (単価区分).</summary>
    <Global.System.Serializable()>
    Partial Public Class 単価区分_対応表

        ''' <summary>The pairs of unit-price kind (単価種類名) and unit-price class (単価区分名).</summary>
        Public Property lst単価区分 As New List(Of 単価区分_対応表Item)

    End Class

End Namespace
