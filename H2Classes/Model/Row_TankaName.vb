Namespace H2Classes.Model

    ''' <summary>One unit-price table (単価名): the table file and name of a price list by kind, region and month.</summary>
    <Global.System.Serializable()>
    Public Class Row_TankaName

        Public Property TankaName As String
        Public Property TankaSyuruiNo As Integer
        Public Property TankaKijyunTable As String
        Public Property ChikuName As String
        Public Property TableName As String
        Public Property FileName As String
        Public Property TableName_地区コード As String
        Public Property TableName_単価区分_文字 As String
        Public Property TableName_年月 As Integer
        Public Property 権限 As Boolean
        ''' <summary>The table's region code (県 and 地区, as TableName_地区コード): part 004 matches the regions chosen for a client against it (006's region picker gives these codes as IDs).</summary>
        Public Property TableName_単価区分_県_地区コード As String

    End Class

End Namespace
