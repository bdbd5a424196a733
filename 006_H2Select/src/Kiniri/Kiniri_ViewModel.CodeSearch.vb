Imports H2Classes.Model

Namespace Global.H2.Kiniri

    Partial Public Class Kiniri_ViewModel

        ''' <summary>
        ''' The candidates whose code (A001) is strCode; with bln直工明細 the search runs over the
        ''' direct-cost details (H2_ViewModelClass.15 of 007 calls this form).
        ''' </summary>
        Public Function コード検索(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object), ByVal bln直工明細 As Boolean) As List(Of KensakuTaisyoMeisai_Model)
            If bln直工明細 Then Return コード検索_直工明細(strCode, dicパラメータセンタ, "")
            Return コード検索(strCode, dicパラメータセンタ)
        End Function

    End Class

End Namespace
