Namespace H2Classes.Model

    ''' <summary>One T436 entry (その他 database) of an ID: the ID and the values of its row by column name.</summary>
    Public Class Row_T436

        Public Property L000 As Integer
        Public Property Values As New Dictionary(Of String, Object)

        Public Sub New()
        End Sub

        Public Sub New(ByVal row As DataSet_Sonota.T436Row)
            For Each c As DataColumn In row.Table.Columns
                Values(c.ColumnName) = If(row.IsNull(c), Nothing, row(c))
                If c.ColumnName = "L000" OrElse c.ColumnName.StartsWith("L000_") Then
                    If Not row.IsNull(c) Then L000 = CInt(row(c))
                End If
            Next
        End Sub

    End Class

End Namespace
