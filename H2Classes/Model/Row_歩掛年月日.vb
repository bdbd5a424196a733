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
        ''' <summary>The period this 歩掛年月日 stands for: from its own date to the day before the next one.</summary>
        Public Property 歩掛年月日_開始年月日 As Date
        Public Property 歩掛年月日_終了年月日 As Date

        ' Names other callers read the same values under (part 005: 開始年月日/終了年月日; 002: 年月日).
        Public ReadOnly Property 開始年月日 As Date
            Get
                Return 歩掛年月日_開始年月日
            End Get
        End Property
        Public ReadOnly Property 終了年月日 As Date
            Get
                Return 歩掛年月日_終了年月日
            End Get
        End Property
        Public ReadOnly Property 年月日 As Date
            Get
                Return 歩掛年月日
            End Get
        End Property

        Public Function Clone() As Row_歩掛年月日
            Return CType(Me.MemberwiseClone(), Row_歩掛年月日)
        End Function

    End Class

End Namespace
