Namespace H2Classes.Model.Kihon_Model
    ''' <summary>
    ''' One entry of the 単価適用日 (unit-price date) choices of a client: the date as a number (yyyyMMdd, as the
    ''' search view models compare it) and as the text shown. Written from its users (002 Kihon_ViewModel / d,
    ''' 006 Select_ViewModel_Kensaku_基礎単価 and the search panel's ComboBox_単価適用日).
    ''' </summary>
    Public Class row_単価適用日_ComboBox
        Public Property int単価適用日 As Integer
        Public Property str単価適用日 As String = ""

        Public Overrides Function ToString() As String
            Return str単価適用日
        End Function
    End Class
End Namespace
