''' <summary>
''' 端数処理 (rounding) methods. The item lists (端数処理ItemsWith五捨五入.vb, 単位当り金額小数端数処理Items.vb) and HasuKeisan name
''' them and show them by name (ToString("F")); no file of the first commit declares the type. The
''' values follow the lists' Value column: 四捨五入 0, 切り上げ 1, 切り捨て 2, 処理しない 3.
''' </summary>
Public Enum 端数処理 As Integer
    四捨五入 = 0
    切り上げ = 1
    切り捨て = 2
    処理しない = 3
End Enum
