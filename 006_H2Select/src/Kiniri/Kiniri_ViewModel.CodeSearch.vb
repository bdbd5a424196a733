Imports H2Classes.Model

Namespace Global.H2.Kiniri

    Partial Public Class Kiniri_ViewModel

        ''' <summary>
        ''' The candidates whose code (A001) is strCode (H2_ViewModelClass.ListHoshiHenko of 007 calls this form). The
        ''' candidates are the same whether or not bln直工明細 asks for the direct-cost details, since no
        ''' 対象区分 narrows them.
        ''' </summary>
        Public Function コード検索(ByVal strCode As String, ByVal dicパラメータセンタ As Dictionary(Of String, Object), ByVal bln直工明細 As Boolean) As List(Of KensakuTaisyoMeisai_Model)
            Return コード検索(strCode, dicパラメータセンタ)
        End Function

    End Class

End Namespace
