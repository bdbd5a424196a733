Option Strict Off
Option Explicit On

''' <summary>
''' Names of the user corrections as they stand in the unit-price table variables (単価表変数 変数), e.g.
''' 補正 [施工量補正=1] is found by the name "施工量補正" (see H2_ViewModelClass.MakeShikiSub).
''' </summary>
Public NotInheritable Class user_hosei_Value_name
    Public Const 施工量補正 As String = "施工量補正"
    Public Const 散布量補正 As String = "散布量補正"
    Public Const 乳剤補正 As String = "乳剤補正"
    Public Const 全明細補正 As String = "全明細補正"
End Class
