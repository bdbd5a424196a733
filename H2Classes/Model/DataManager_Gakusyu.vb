Namespace H2Classes.Model

    ''' <summary>
    ''' Learned settings (学習 database: T304, T330 per-user values) through System.Data.OleDb with
    ''' the connection string Global_Variable.CS_Gakusyu.
    ''' </summary>
    Public Class DataManager_Gakusyu
        Inherits DataManager_Base

        Public Sub New(Optional ByVal strConnectionString As String = "")
            MyBase.New(strConnectionString)
        End Sub

        Public Function T304_FillBy_L000_L001(ByVal ds As DataSet_Gakusyu, ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return Run(Function() FillBy(ds.T304, New String() {"L000", "L001"}, True, L000, L001))
        End Function

        Public Function T304_Update(ByVal ds As DataSet_Gakusyu) As Boolean
            Return Run(Function() UpdateTable(ds.T304))
        End Function

        ''' <summary>Deletes the T304 rows of (L000, L001) straight in the database.</summary>
        Public Function ADO_Delete_T304_L000_L001(ByVal L000 As Integer, ByVal L001 As Integer) As Boolean
            Return Run(Function()
                           Dim t As New DataSet_Gakusyu
                           ExecuteSql("DELETE FROM [T304] WHERE " & WhereOf(t.T304, "L000", "L001"), L000, L001)
                           Return True
                       End Function)
        End Function

        Public Function T330_Fill(ByVal ds As DataSet_Gakusyu) As Boolean
            Return Run(Function() FillBy(ds.T330, New String() {}, True))
        End Function

        ''' <summary>The T330 row of (領域区分 L000, Form A000, Index I000, KeyName A001); False when there is none.</summary>
        Public Function GetRow_T330_L000_A000_I000_A001(ByVal ds As DataSet_Gakusyu, ByRef row As DataSet_Gakusyu.T330Row, ByVal L000 As Integer, ByVal A000 As String, ByVal I000 As Short, ByVal A001 As String) As Boolean
            Return FirstRow(ds.T330, row, {"L000", "A000", "I000", "A001"}, L000, A000, I000, A001)
        End Function

        Public Function Add_T330(ByVal ds As DataSet_Gakusyu, ByVal row As DataSet_Gakusyu.T330Row) As Boolean
            Return Run(Function()
                           ds.T330.AddT330Row(row)
                           Return True
                       End Function)
        End Function

        Public Function T330_Update(ByVal ds As DataSet_Gakusyu) As Boolean
            Return Run(Function() UpdateTable(ds.T330))
        End Function

    End Class

End Namespace
