''' <summary>
''' Holds one formula line of a unit-price table: its row, variable name, expression text, computed
''' value and rounding rule, with no logic of its own and no change notification.
''' </summary>
Public Class Tankahyou_Shiki
#Region "Field"

    Private _行 As String
    Private _変数 As String
    Private _式 As String
    Private _値 As Decimal
    Private _端数処理 As String

#End Region

#Region " Property "

    ''' <summary>
    ''' The only constructor, so every instance starts with all five values supplied; the properties
    ''' can change them later.
    ''' </summary>
    Public Sub New(ByVal 行 As String, ByVal 変数 As String, ByVal 式 As String, ByVal 値 As Decimal, ByVal 端数処理 As String)
        _行 = 行
        _変数 = 変数
        _式 = 式
        _値 = 値
        _端数処理 = 端数処理
    End Sub

    Public Property 行() As String
        Get
            Return _行
        End Get
        Set(ByVal Value As String)
            _行 = Value
        End Set
    End Property

    Public Property 変数() As String
        Get
            Return _変数
        End Get
        Set(ByVal Value As String)
            _変数 = Value
        End Set
    End Property

    Public Property 式() As String
        Get
            Return _式
        End Get
        Set(ByVal Value As String)
            _式 = Value
        End Set
    End Property

    Public Property 値() As Decimal
        Get
            Return _値
        End Get
        Set(ByVal Value As Decimal)
            _値 = Value
        End Set
    End Property

    Public Property 端数処理() As String
        Get
            Return _端数処理
        End Get
        Set(ByVal Value As String)
            _端数処理 = Value
        End Set
    End Property
#End Region

End Class
