Imports System.Data.OleDb

Namespace H2Classes.Model.DataSet_HyoujyunTableAdapters

    ''' <summary>
    ''' Table adapter of DataSet_Hyoujyun.T122 in the style of a Visual Studio table adapter: Fill and
    ''' GetData read every T122 row of the standard database (Global_Variable.CS_Hyoujyun unless a
    ''' connection string is given).
    ''' </summary>
    Public Class T122TableAdapter

        Public Property ConnectionString As String
        Public Property ClearBeforeFill As Boolean = True

        Public Sub New()
            ConnectionString = Global_Variable.CS_Hyoujyun
        End Sub

        Public Function Fill(ByVal dataTable As DataSet_Hyoujyun.T122DataTable) As Integer
            If ClearBeforeFill Then dataTable.Clear()
            Using cn As New OleDbConnection(ConnectionString)
                Using da As New OleDbDataAdapter("SELECT * FROM [T122]", cn)
                    Return da.Fill(dataTable)
                End Using
            End Using
        End Function

        Public Function GetData() As DataSet_Hyoujyun.T122DataTable
            Dim t As New DataSet_Hyoujyun.T122DataTable
            Fill(t)
            Return t
        End Function

    End Class

End Namespace
