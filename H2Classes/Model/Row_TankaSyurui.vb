Namespace H2Classes.Model

    ''' <summary>One kind of unit price (単価種類).</summary>
    <Global.System.Serializable()>
    Public Class Row_TankaSyurui

        Public Property TankaSyuruiNo As Integer
        Public Property TankaSyuruiName As String
        Public Property TableSyurui As String

    End Class

End Namespace
