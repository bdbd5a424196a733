Namespace H2Classes.Model

    ''' <summary>
    ''' A 計算設定 (calculation settings) set: where it belongs (設計書No, 積算No, 階層ID, 計算設定ID)
    ''' and its items (Row_KeisanSettei_Meisai1). It is the root that KeisanSettei_LoadAndSave (002)
    ''' reads from and writes to XML with XmlSerializer. Written from the uses in 002 (H2.Kihon).
    ''' </summary>
    Public Class Row_KeisanSettei_Header

        Public Property 設計書No As Integer
        Public Property 積算No As Integer
        Public Property 階層ID As Integer
        Public Property 計算設定ID As String
        Public Property 備考 As String

        Public Property Row_KeisanSettei_Meisai1 As New List(Of Row_KeisanSettei_Meisai)

    End Class

End Namespace
