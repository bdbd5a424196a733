' Holds one selectable item for a work-type list, keeping a check mark, hierarchy name, A010 code,
' name, specification and unit, all as strings. It implements INotifyPropertyChanged, yet none of
' its setters call OnPropertyChanged, so a bound view sees changes only when it re-reads the
' values.
Imports System.ComponentModel

''' <summary>
''' リスト_工種項目
''' </summary>
Public Class rec結果_w
    Implements INotifyPropertyChanged

#Region "Field"
    Private _チェック As String
    Private _階層名 As String
    Private _A010 As String
    Private _名称 As String
    Private _規格 As String
    Private _単位 As String

#End Region

#Region "Cnstracter"

    ''' <summary>
    ''' Leaves every field Nothing, for callers that fill in the properties afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal チェック As Boolean, ByVal 階層名 As String, ByVal A010 As String, ByVal 名称 As String, _
                   ByVal 規格 As String, ByVal 単位 As String)
        ' The Boolean is stored as text through CType, giving "True" or "False", and チェック then
        ' reads back that text rather than a Boolean.
        _チェック = CType(チェック, String)
        _階層名 = 階層名
        _A010 = A010
        _名称 = 名称
        _規格 = 規格
        _単位 = 単位
    End Sub

#End Region

#Region " Property "

    Public Property チェック() As String
        Get
            Return _チェック
        End Get
        Set(ByVal Value As String)
            _チェック = Value
        End Set
    End Property

    Public Property 階層名() As String
        Get
            Return _階層名
        End Get
        Set(ByVal Value As String)
            _階層名 = Value
        End Set
    End Property

    Public Property A010() As String
        Get
            Return _A010
        End Get
        Set(ByVal Value As String)
            _A010 = Value
        End Set
    End Property

    Public Property 名称() As String
        Get
            Return _名称
        End Get
        Set(ByVal Value As String)
            _名称 = Value
        End Set
    End Property

    Public Property 規格() As String
        Get
            Return _規格
        End Get
        Set(ByVal Value As String)
            _規格 = Value
        End Set
    End Property

    Public Property 単位() As String
        Get
            Return _単位
        End Get
        Set(ByVal Value As String)
            _単位 = Value
        End Set
    End Property

#End Region

#Region " INotifyPropertyChanged "

    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' Lets this class or a subclass announce a change by property name.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler _
        Implements INotifyPropertyChanged.PropertyChanged
#End Region

End Class
