''' <summary>
''' Holds the decimal amounts, unit strings, 表末名称 and selection condition string for one 表末 entry,
''' with no logic of its own beyond storing values.
''' </summary>
Public Class HyomatuProperty
    Public Property 表題算定数量 As Decimal
    Public Property 合計金額 As Decimal
    Public Property 表題金額 As Decimal
    Public Property 表題単位 As String
    Public Property 表題単位当金額 As Decimal
    Public Property 表末名称 As String
    ''' <summary>
    ''' 20231219　調査　表題　処分費　管材費
    ''' </summary>
    Public Property 表題処分費 As Decimal
    Public Property 表題処分費単位当 As Decimal

    Public Property 表題管材費 As Decimal
    Public Property 表題管材費単位当 As Decimal
    Public Property 選択条件文字列 As String


End Class
