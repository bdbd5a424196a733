Namespace H2Classes.Model

    ''' <summary>One list entry of the T400 list master (その他 database), copied from its row.</summary>
    Public Class Row_T400

        Public Property A000_名称_区分 As String
        Public Property A001_セクション As String
        Public Property A010_リストデータ As String
        Public Property L003_行 As Integer
        Public Property M010_備考 As String
        Public Property M900_M_予備1 As String

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each column is copied only when the row holds a value there. A null column leaves the
        ''' property at its default: Nothing for the strings and 0 for L003_行. Reading a null column
        ''' of a typed row directly would throw.
        ''' </summary>
        Public Sub New(ByVal row As DataSet_Sonota.T400Row)
            If Not row.IsA000_名称_区分Null Then A000_名称_区分 = row.A000_名称_区分
            If Not row.IsA001_セクションNull Then A001_セクション = row.A001_セクション
            If Not row.IsA010_リストデータNull Then A010_リストデータ = row.A010_リストデータ
            ' After the copy, L003_行 is 0 both when the row holds 0 and when the column is null.
            If Not row.IsL003_行Null Then L003_行 = row.L003_行
            If Not row.IsM010_備考Null Then M010_備考 = row.M010_備考
            If Not row.IsM900_M_予備1Null Then M900_M_予備1 = row.M900_M_予備1
        End Sub

    End Class

End Namespace
