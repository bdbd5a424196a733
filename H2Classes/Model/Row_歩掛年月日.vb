Namespace H2Classes.Model

    ''' <summary>One labour-estimate date (歩掛年月日) with its fiscal year (歩掛年度).</summary>
    <Global.System.Serializable()>
    Public Class Row_歩掛年月日
        Inherits Row_Select_Base

        Public Property 歩掛年月日 As Date
        Public Property 歩掛年度 As String
        Public Property 設定変更日 As Date
        Public Property 表示区分 As String
        Public Property 年度内最新 As Boolean
        Public Property DispLabel As String

        Public Function Clone() As Row_歩掛年月日
            Return CType(Me.MemberwiseClone(), Row_歩掛年月日)
        End Function

    End Class

End Namespace
