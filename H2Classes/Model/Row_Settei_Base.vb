Namespace H2Classes.Model

    ''' <summary>One setting item of a settings list (設定): its value and the data version it belongs to.</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_Settei_Base

        Public Property DataVersion As String
        Public Property PropertyChanged As String
        Public Property 設定値 As String

    End Class

End Namespace
