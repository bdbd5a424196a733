Imports System.ComponentModel

Namespace H2Classes.Model

    ''' <summary>
    ''' One item of a 計算設定 (calculation settings): its place in the settings tree (分類１-３, 名称,
    ''' 名称_ID), its kind (設定区分, 集計区分, 区分) and its value (設定値, kept as text). A settings set is
    ''' a Row_KeisanSettei_Header holding these rows and is stored as XML (XmlSerializer), so every
    ''' member is a public read/write property. Written from the uses in 002 (H2.Kihon): the rows are
    ''' edited in bound grids (ItemPropertyChangedObservableCollection), hence the change notification.
    ''' </summary>
    Public Class Row_KeisanSettei_Meisai
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal PropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
        End Sub

        Private _設定値 As String
        Private _名称 As String
        Private _名称_ID As String
        Private _名称_表示用 As String
        Private _分類１ As String
        Private _分類２ As String
        Private _分類３ As String
        Private _設定区分 As String
        Private _集計区分 As String
        Private _区分 As String
        Private _条件式 As String
        Private _端数処理項目名 As String
        Private _明細区分 As String
        Private _備考 As String
        Private _端数処理設定項目 As String

        Public Property 設計書No As Integer
        Public Property 積算No As Integer
        Public Property 階層ID As Integer
        Public Property 設定ID As String
        Public Property 分類 As String
        Public Property 親区分 As String
        Public Property データ型 As String

        ''' <summary>
        ''' The item the row stands for, which 002's Get計算設定明細 looks rows up by (the part before "@"):
        ''' its 名称_ID where nothing else names it, so a row made or read without one is still found as
        ''' itself, and the value is written with the row.
        ''' </summary>
        Public Property 端数処理設定項目 As String
            Get
                Return If(_端数処理設定項目, _名称_ID)
            End Get
            Set(value As String)
                _端数処理設定項目 = value
            End Set
        End Property

        Public Property 計算設定ID As String

        Public Property 設定値 As String
            Get
                Return _設定値
            End Get
            Set(value As String)
                If _設定値 <> value Then
                    _設定値 = value
                    OnPropertyChanged("設定値")
                End If
            End Set
        End Property

        Public Property 名称 As String
            Get
                Return _名称
            End Get
            Set(value As String)
                _名称 = value
                OnPropertyChanged("名称")
            End Set
        End Property

        Public Property 名称_ID As String
            Get
                Return _名称_ID
            End Get
            Set(value As String)
                _名称_ID = value
                OnPropertyChanged("名称_ID")
            End Set
        End Property

        Public Property 名称_表示用 As String
            Get
                Return _名称_表示用
            End Get
            Set(value As String)
                _名称_表示用 = value
                OnPropertyChanged("名称_表示用")
            End Set
        End Property

        Public Property 分類１ As String
            Get
                Return _分類１
            End Get
            Set(value As String)
                _分類１ = value
                OnPropertyChanged("分類１")
            End Set
        End Property

        Public Property 分類２ As String
            Get
                Return _分類２
            End Get
            Set(value As String)
                _分類２ = value
                OnPropertyChanged("分類２")
            End Set
        End Property

        Public Property 分類３ As String
            Get
                Return _分類３
            End Get
            Set(value As String)
                _分類３ = value
                OnPropertyChanged("分類３")
            End Set
        End Property

        Public Property 設定区分 As String
            Get
                Return _設定区分
            End Get
            Set(value As String)
                _設定区分 = value
                OnPropertyChanged("設定区分")
            End Set
        End Property

        Public Property 集計区分 As String
            Get
                Return _集計区分
            End Get
            Set(value As String)
                _集計区分 = value
                OnPropertyChanged("集計区分")
            End Set
        End Property

        Public Property 区分 As String
            Get
                Return _区分
            End Get
            Set(value As String)
                _区分 = value
                OnPropertyChanged("区分")
            End Set
        End Property

        Public Property 条件式 As String
            Get
                Return _条件式
            End Get
            Set(value As String)
                _条件式 = value
                OnPropertyChanged("条件式")
            End Set
        End Property

        Public Property 端数処理項目名 As String
            Get
                Return _端数処理項目名
            End Get
            Set(value As String)
                _端数処理項目名 = value
                OnPropertyChanged("端数処理項目名")
            End Set
        End Property

        Public Property 明細区分 As String
            Get
                Return _明細区分
            End Get
            Set(value As String)
                _明細区分 = value
                OnPropertyChanged("明細区分")
            End Set
        End Property

        Public Property 備考 As String
            Get
                Return _備考
            End Get
            Set(value As String)
                _備考 = value
                OnPropertyChanged("備考")
            End Set
        End Property

        ''' <summary>設定値 as an Integer; text that is not a whole number gives 0.</summary>
        Public Function Get設定値ToInteger() As Integer
            Dim result As Integer
            If Integer.TryParse(If(_設定値, "").Trim(), result) Then Return result
            Return 0
        End Function

        ''' <summary>設定値 as a Decimal; text that is not a number gives 0.</summary>
        Public Function Get設定値ToDecimal() As Decimal
            Dim result As Decimal
            If Decimal.TryParse(If(_設定値, "").Trim(), result) Then Return result
            Return 0D
        End Function

        ''' <summary>設定値 as a Single; text that is not a number gives 0.</summary>
        Public Function Get設定値ToSingle() As Single
            Dim result As Single
            If Single.TryParse(If(_設定値, "").Trim(), result) Then Return result
            Return 0.0F
        End Function

        ''' <summary>
        ''' 設定値 as the integer flag the VB6 side stores: the number as written ("1", "0"), or 1 / 0
        ''' for the texts True / False; anything else gives 0.
        ''' </summary>
        Public Function Get設定値ToVB6Boolean() As Integer
            Dim text As String = If(_設定値, "").Trim()
            Dim n As Integer
            If Integer.TryParse(text, n) Then Return n
            Dim b As Boolean
            If Boolean.TryParse(text, b) Then Return If(b, 1, 0)
            Return 0
        End Function

    End Class

End Namespace
