Namespace H2Classes.Model.Kihon_Model

    Partial Public Class row_単価適用日_ComboBox

        ''' <summary>
        ''' The unit-price month as shown in the era form ("令和06年04月"); labour-price entries read
        ''' "+令和06年04月労務単価" (002 Kihon_ViewModel.JidoYomikomi get単価適用日文字_労務単価名取得 looks them up by it).
        ''' </summary>
        Public Property 単価適用年月表示 As String = ""

    End Class

End Namespace
