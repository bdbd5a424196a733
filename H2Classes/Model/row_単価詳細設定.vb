Namespace H2Classes.Model

    ''' <summary>One line of the unit-price detail settings (単価詳細設定): which price table is used at which priority.</summary>
    <Global.System.Serializable()>
    Public Class row_単価詳細設定

        Public Property Order As Integer
        Public Property TankaSyuruiNo As Integer
        Public Property TankaName As String
        Public Property TankaKijyunTable As String
        Public Property Chiku As String
        Public Property TekiyouNengetu As String
        Public Property Saiyou As String
        Public Property Comments As String

    End Class

End Namespace
