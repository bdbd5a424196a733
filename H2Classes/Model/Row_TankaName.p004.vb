Namespace H2Classes.Model

    Partial Public Class Row_TankaName
        ''' <summary>The table's 単価区分, 県 and 地区 code as one key (part 004: the 地区 chosen for a client are matched against it).</summary>
        Public Property TableName_単価区分_県_地区コード As String
    End Class

End Namespace
