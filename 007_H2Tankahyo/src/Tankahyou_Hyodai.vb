' Holds the heading values of one unit-price table entry: row, code, name, specification,
' quantity, unit, total, per-unit amount and rounding. It also reports some changes to data-bound
' views. Values arrive either all at once through the full constructor or one by one through the
' properties, and the parameterless constructor leaves strings as Nothing and decimals at zero.
' Only the 名称 and 規格 setters raise PropertyChanged, and each also raises it for 名称_規格, the
' read-only line that joins them.
Imports System.ComponentModel
Public Class Tankahyou_Hyodai
    Implements INotifyPropertyChanged
    Dim skData As New SkClasses.Common.SkStringMath.SkStringData

#Region "Field"

    Private _名称 As String
    Private _規格 As String
    Private _行 As String
    Private _コード As String
    Private _備考 As String
    Private _算定数量 As String
    Private _単位 As String
    Private _合計 As Decimal
    Private _単位当たり As Decimal
    Private _端数処理 As String
    Private _M900 As String
    ''' <summary>
    ''' Starts as Nothing and is set only through its property, since neither constructor assigns
    ''' it.
    ''' </summary>
    Private _単価計算式 As String = Nothing
#End Region

#Region " Property "

    Public Sub New(ByVal 行 As String, ByVal コード As String, ByVal 名称 As String, ByVal 規格 As String, ByVal 備考 As String, ByVal 算定数量 As Decimal,
               ByVal 単位 As String, ByVal 合計 As Decimal, ByVal 単位当たり As Decimal, ByVal 端数処理 As String, ByVal M900 As String)
        _行 = 行
        _コード = コード
        _名称 = 名称
        _規格 = 規格
        _備考 = 備考
        ' The Decimal argument is converted to text here because the backing field is a String, so
        ' 算定数量 reads back as the number's string form.
        _算定数量 = 算定数量
        _単位 = 単位
        _合計 = 合計
        _単位当たり = 単位当たり
        _端数処理 = 端数処理
        _M900 = M900
    End Sub
    Public Sub New()

    End Sub

    Public Property 行() As String
        Get
            Return _行
        End Get
        Set(ByVal Value As String)
            _行 = Value
        End Set
    End Property

    Public Property コード() As String
        Get
            Return _コード
        End Get
        Set(ByVal Value As String)
            _コード = Value
        End Set
    End Property

    Public Property 名称() As String
        Get
            Return _名称
        End Get
        Set(ByVal Value As String)
            _名称 = Value
            OnPropertyChanged("名称")
            ' 名称_規格 has no setter of its own, so both of its parts announce it here to make bound
            ' views re-read the combined text.
            OnPropertyChanged("名称_規格")
        End Set
    End Property

    Public Property 規格() As String
        Get
            Return _規格
        End Get
        Set(ByVal Value As String)
            _規格 = Value
            OnPropertyChanged("規格")
            OnPropertyChanged("名称_規格")
        End Set
    End Property
    Public ReadOnly Property 名称_規格() As String
        Get
            ' Built on each read from the current fields and joined by a single carriage return;
            ' e.g. 名称 "A" and 規格 "B" give "A", CR, "B".
            Return _名称 & vbCr & _規格
        End Get
    End Property

    Public Property 備考() As String
        Get
            Return _備考
        End Get
        Set(ByVal Value As String)
            _備考 = Value
        End Set
    End Property

    Public Property 算定数量() As String
        Get
            Return _算定数量
        End Get
        Set(ByVal Value As String)
            _算定数量 = Value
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

    Public Property 合計() As Decimal
        Get
            Return _合計
        End Get
        Set(ByVal Value As Decimal)
            _合計 = Value
        End Set
    End Property

    Public Property 単位当たり() As Decimal
        Get
            Return _単位当たり
        End Get
        Set(ByVal Value As Decimal)
            _単位当たり = Value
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

    Public Property M900() As String
        Get
            Return _M900
        End Get
        Set(ByVal Value As String)
            _M900 = Value
        End Set
    End Property

    Public Property 単価計算式() As String
        Get
            Return _単価計算式
        End Get
        Set(ByVal Value As String)
            _単価計算式 = Value
        End Set
    End Property
#End Region

    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' Raised only from the 名称 and 規格 setters; the other setters store their value without
        ' notifying.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler _
     Implements INotifyPropertyChanged.PropertyChanged

End Class
