Imports H2Classes.Model

Namespace H2Classes.ViewModel

    ''' <summary>
    ''' The master search over the 基礎単価 (basic unit price) master: its result rows carry the price and the
    ''' expense flags of the entry's list values (特殊製品, 共通仮設費, 現場管理費, 一般管理費, 諸経費).
    ''' </summary>
    Public Class ViewModel_マスター検索_基礎単価
        Inherits ViewModel_マスター検索

        Public Overrides Function KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(ByVal model As KensakuTaisyoMeisai_Model) As Row_Select_検索結果
            Dim row As New Row_Select_検索結果_基礎単価
            FillRow(row, model)
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            row.単価 = model.単価
            row.特殊製品 = sk.PrmGet(model.DicItiran, "特殊製品")
            row.共通仮設費 = sk.PrmGet(model.DicItiran, "共通仮設費")
            row.現場管理費 = sk.PrmGet(model.DicItiran, "現場管理費")
            row.一般管理費 = sk.PrmGet(model.DicItiran, "一般管理費")
            row.諸経費 = sk.PrmGet(model.DicItiran, "諸経費")
            Return row
        End Function
    End Class

End Namespace
