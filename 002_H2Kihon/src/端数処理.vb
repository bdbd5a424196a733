''' <summary>
''' 端数処理 (rounding) methods. The item lists (____Items.vb, ____________Items.vb) and HasuKeisan name
''' them and show them by name (ToString("F")); no file of the first commit declares the type. The
''' values follow the lists' Value column: 四捨五入 0, 切り上げ 1, 切り捨て 2, 処理しない 3.
''' </summary>
Public Enum 端数処理 As Integer
    四捨五入 = 0
    切り上げ = 1
    切り捨て = 2
    処理しない = 3
End Enum
