Namespace H2Classes.Model

    ''' <summary>An overhead-classification master (経費区分マスター, T164/T264 with its T166/T266 hierarchy).</summary>
    <Global.System.Serializable()>
    Public Class Row_KeihikubunMaster
        Inherits Row_Select_Base

        Public Property 更新日 As Date
        Public Property 更新番号 As Integer
        Public Property StartDate As Date
        Public Property EndDate As Date

    End Class

End Namespace
