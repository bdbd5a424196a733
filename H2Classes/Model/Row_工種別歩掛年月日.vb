Namespace H2Classes.Model

    ''' <summary>The labour-estimate date (歩掛年月日) used for one work type (工種).</summary>
    <Global.System.Serializable()>
    Partial Public Class Row_工種別歩掛年月日

        Public Property 工種 As String
        Public Property 歩掛年度 As String
        Public Property 歩掛年月日 As Date

    End Class

End Namespace
