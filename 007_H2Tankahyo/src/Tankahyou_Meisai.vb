' Represents one detail line of a unit-price table for display in a bound grid: code, category,
' user and type marks, name and specification, ratios, quantity, unit price, amount, and a set of
' coded attribute strings. Most properties simply store and return their field, but a few derive
' display values. 名称_規格 checks the shared T040 record for this line to decide whether to show a
' pending-line message. 基準構成比 hides zero for miscellaneous items, and the three Image properties
' build icon keys from the marks. Only some setters raise PropertyChanged, so only those values
' refresh on their own in bound views.
Imports System.ComponentModel

Public Class Tankahyou_Meisai
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Parser used to pull named values out of parameter strings: the tab-separated T040 record in
    ''' 名称_規格, and M900 in 明細ユーザー集計区分.
    ''' </summary>
    Dim skData As New SkClasses.Common.SkStringMath.SkStringData
    ''' <summary>
    ''' Shown under the name in 名称_規格 in place of the specification while a line is pending; it
    ''' tells the user to double-click the line.
    ''' </summary>
    Private Const MESSAGE_明細未確定行 As String = " ※未確定　ダブルクリックしてください。"

#Region "Field"

    ''' <summary>
    ''' Kept as text but exposed as Integer through 行. It also forms the T040 lookup key, and while
    ''' it is Nothing the lookup is skipped.
    ''' </summary>
    Private _行 As String

    Private _名称 As String
    Private _規格 As String
    ''' <summary>
    ''' Kept in step by the 名称 and 規格 setters, but the 名称_規格 getter builds its text from _名称 and _規格
    ''' instead of reading this field.
    ''' </summary>
    Private _名称_規格 As String
    Private _単位 As String
    ''' <summary>
    ''' Stored as text although the 単価 property and the constructor use Decimal, so the value is
    ''' converted on each assignment and read; _基準単価 works the same way.
    ''' </summary>
    Private _単価 As String
    Private _比較単価 As Decimal
    Private _基準単価 As String
    Private _基準構成比 As Decimal
    Private _明細ユーザー集計区分 As String
    Private _コード As String
    Private _区分 As String
    Private _ユーザー As String
    Private _タイプ As String
    Private _構成比 As Decimal
    Private _数量 As Decimal
    Private _金額 As Decimal

    Private _端数処理 As String
    Private _M010 As String
    Private _M011 As String
    Private _M013 As String
    Private _M014 As String
    Private _M900 As String
    Private _dicNo As String
    Private _付替コード As String
    Private _備考 As String
    Private _資料 As String
    Private _採用単価名 As String
    Private _資料名 As String
    Private _C014 As Decimal
    Private _A001 As String
    Private _I000 As Integer
    Private _I020 As Integer
    Private _機労材区分 As String
    Private _出現条件 As String
    Private _単価補正値 As String
    Private _構成番号 As Integer
    Private _一覧定義 As String

#End Region

#Region " Property "

    Public Sub New(ByVal 行 As Integer, ByVal コード As String, ByVal 区分 As String, ByVal ユーザー As String, ByVal タイプ As String, ByVal 名称_規格 As String,
    ByVal 名称 As String, ByVal 規格 As String, ByVal 基準構成比 As Decimal, ByVal 構成比 As Decimal, ByVal 数量 As Decimal, ByVal 単位 As String, ByVal 単価 As Decimal,
    ByVal 金額 As Decimal, ByVal 端数処理 As String, ByVal 基準単価 As Decimal, ByVal 比較単価 As Decimal, ByVal M010 As String, ByVal M011 As String,
    ByVal M013 As String, ByVal M014 As String, ByVal M900 As String, ByVal dicNo As String, ByVal 付替コード As String, ByVal 備考 As String, ByVal 採用単価名 As String, ByVal 資料名 As String,
    ByVal C014 As Decimal, ByVal A001 As String, ByVal I000 As Integer, ByVal I020 As Integer, ByVal 機労材区分 As String, ByVal 出現条件 As String, ByVal 単価補正値 As String, ByVal 構成番号 As Integer, ByVal 一覧定義 As String)
        ' The Integer row number is turned into its string form for the text field.
        _行 = 行
        _コード = コード
        _区分 = 区分
        _ユーザー = ユーザー
        _タイプ = タイプ
        _名称_規格 = 名称_規格
        _名称 = 名称
        _規格 = 規格
        _基準構成比 = 基準構成比
        _構成比 = 構成比
        _数量 = 数量
        _単位 = 単位
        _単価 = 単価
        _金額 = 金額
        _端数処理 = 端数処理
        _基準単価 = 基準単価
        _比較単価 = 比較単価
        _M010 = M010
        _M011 = M011
        _M013 = M013
        _M014 = M014
        _M900 = M900
        _dicNo = dicNo
        _付替コード = 付替コード
        _備考 = 備考
        _採用単価名 = 採用単価名
        _資料名 = 資料名
        _C014 = C014
        _A001 = A001
        _I000 = I000
        _I020 = I020
        ' No parameter has this name, so it resolves to the 明細ユーザー集計区分 property, whose getter
        ' parses _M900. _M900 must therefore be assigned above this line, or the value read here
        ' would come from Nothing.
        _明細ユーザー集計区分 = 明細ユーザー集計区分
        _機労材区分 = 機労材区分
        _出現条件 = 出現条件
        _単価補正値 = 単価補正値
        _構成番号 = 構成番号
        _一覧定義 = 一覧定義
    End Sub
    Public Sub New()

    End Sub

    Public Property 行() As Integer
        Get
            Return CType(_行, Integer)
        End Get
        Set(ByVal Value As Integer)
            _行 = CType(Value, String)
            OnPropertyChanged("行")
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

    Public Property 区分() As String
        Get
            Return _区分
        End Get
        Set(ByVal Value As String)
            _区分 = Value
        End Set
    End Property

    Public Property ユーザー() As String
        Get
            Return _ユーザー
        End Get
        Set(ByVal Value As String)
            _ユーザー = Value
        End Set
    End Property

    Public Property タイプ() As String
        Get
            Return _タイプ
        End Get
        Set(ByVal Value As String)
            _タイプ = Value
        End Set
    End Property
    Public Property 名称() As String
        Get
            Return _名称
        End Get
        Set(ByVal Value As String)
            _名称 = Value
            ' Refreshes the cached pair, then notifies both 名称 and the derived 名称_規格 so the grid
            ' redraws the two-line cell.
            _名称_規格 = _名称 + vbCr + _規格
            OnPropertyChanged("名称")
            OnPropertyChanged("名称_規格")
        End Set
    End Property

    Public Property 規格() As String
        Get
            Return _規格
        End Get
        Set(ByVal Value As String)
            _規格 = Value
            _名称_規格 = _名称 + vbCr + _規格
            OnPropertyChanged("規格")
            OnPropertyChanged("名称_規格")
        End Set
    End Property
    Public ReadOnly Property 名称_規格() As String
        Get
            Dim rtn As String = _名称 + vbCrLf + _規格

            If _行 IsNot Nothing Then
                ' Fetches this line's T040 record from the shared dictionary, using "T040_" plus
                ' the trimmed row as the key; e.g. row " 5" gives "T040_5".
                Dim row = H2_SP_Yobidashi.gdicT040("T040_" & Trim(_行))
                ' Reads the I000 item from that record, whose items are tab-separated.
                Dim str_I000 = skData.PrmGet(row, "I000", vbTab)
                ' The line is treated as pending only when the global 公土研 flag is off, the
                ' category is B and I000 is "1". In that case the specification is dropped and the
                ' message is shown under the name; any other combination keeps the default
                ' name-and-specification text.
                If H2_SP_Yobidashi.gblnEH公土研 = False _
                    AndAlso _区分 = "B" _
                    AndAlso str_I000 = "1" Then
                    rtn = _名称 + vbCrLf + MESSAGE_明細未確定行
                End If
            End If
            Return rtn
        End Get
    End Property
    ''' <summary>
    ''' Nullable so the grid can show an empty cell instead of zero.
    ''' </summary>
    Public Property 基準構成比() As Decimal?
        Get
            'その他、諸雑費で基準構成比が0だったら、返さない
            If 名称_規格.Contains("その他") OrElse 名称_規格.Contains("諸雑費") Then
                ' The test runs on 名称_規格, so it sees the name plus either the specification or the
                ' pending message. For example, a row named 諸雑費 with a stored ratio of 0 returns
                ' Nothing and shows blank, while a stored 2.5 is returned as 2.5.
                If _基準構成比 = 0 Then Return Nothing
            End If
            Return _基準構成比
        End Get
        Set(ByVal Value As Decimal?)
            ' A cleared value (Nothing) is stored as 0, which the getter may hide again for その他
            ' and 諸雑費 rows.
            _基準構成比 = Value.GetValueOrDefault()
            OnPropertyChanged("基準構成比")
        End Set
    End Property
    Public Property 構成比() As Decimal
        Get
            Return _構成比
        End Get
        Set(ByVal Value As Decimal)
            _構成比 = Value
        End Set
    End Property

    Public Property 数量() As Decimal
        Get
            Return _数量
        End Get
        Set(ByVal Value As Decimal)
            _数量 = Value
        End Set
    End Property

    Public Property 単位() As String
        Get
            Return _単位
        End Get
        Set(ByVal Value As String)
            _単位 = Value
            OnPropertyChanged("単位")
        End Set
    End Property

    Public Property 単価() As Decimal
        Get
            Return _単価
        End Get
        Set(ByVal Value As Decimal)
            _単価 = Value
            OnPropertyChanged("単価")
        End Set
    End Property

    Public Property 金額() As Decimal
        Get
            Return _金額
        End Get
        Set(ByVal Value As Decimal)
            _金額 = Value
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

    Public Property 基準単価() As Decimal
        Get
            Return _基準単価
        End Get
        Set(ByVal Value As Decimal)
            _基準単価 = Value
            OnPropertyChanged("基準単価")
        End Set
    End Property

    Public Property 比較単価() As Decimal
        Get
            Return _比較単価
        End Get
        Set(ByVal Value As Decimal)
            _比較単価 = Value
            OnPropertyChanged("比較単価")
        End Set
    End Property


    Public Property M010() As String
        Get
            Return _M010
        End Get
        Set(ByVal Value As String)
            _M010 = Value
        End Set
    End Property
    Public Property M011() As String
        Get
            Return _M011
        End Get
        Set(ByVal Value As String)
            _M011 = Value
        End Set
    End Property
    Public Property M013() As String
        Get
            Return _M013
        End Get
        Set(ByVal Value As String)
            _M013 = Value
        End Set
    End Property
    Public Property M014() As String
        Get
            Return _M014
        End Get
        Set(ByVal Value As String)
            _M014 = Value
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
    Public Property dicNo() As String
        Get
            Return _dicNo
        End Get
        Set(ByVal Value As String)
            _dicNo = Value
        End Set
    End Property
    Public Property 付替コード() As String
        Get
            Return _付替コード
        End Get
        Set(ByVal Value As String)
            _付替コード = Value
        End Set
    End Property
    Public Property 備考() As String
        Get
            Return _備考
        End Get
        Set(ByVal Value As String)
            _備考 = Value
        End Set
    End Property

    Public Property 資料() As String
        Get
            Return _資料
        End Get
        Set(ByVal Value As String)
            _資料 = Value
        End Set
    End Property
    Public Property 採用単価名() As String
        Get
            Return _採用単価名
        End Get
        Set(ByVal Value As String)
            _採用単価名 = Value
        End Set
    End Property
    Public Property 資料名() As String
        Get
            Return _資料名
        End Get
        Set(ByVal Value As String)
            _資料名 = Value
        End Set
    End Property
    Public Property C014() As Decimal
        Get
            Return _C014
        End Get
        Set(ByVal Value As Decimal)
            _C014 = Value
        End Set
    End Property
    Public Property A001() As String
        Get
            Return _A001
        End Get
        Set(ByVal Value As String)
            _A001 = Value
        End Set
    End Property
    Public Property I000() As Integer
        Get
            Return _I000
        End Get
        Set(ByVal Value As Integer)
            _I000 = Value
        End Set
    End Property
    Public Property I020() As Integer
        Get
            Return _I020
        End Get
        Set(ByVal Value As Integer)
            _I020 = Value
        End Set
    End Property
    Public Property 機労材区分() As String
        Get
            Return _機労材区分
        End Get
        Set(ByVal Value As String)
            _機労材区分 = Value
        End Set
    End Property
    Public Property 出現条件() As String
        Get
            Return _出現条件
        End Get
        Set(ByVal Value As String)
            _出現条件 = Value
        End Set
    End Property
    Public Property 単価補正値() As String
        Get
            Return _単価補正値
        End Get
        Set(ByVal Value As String)
            _単価補正値 = Value
        End Set
    End Property
    Public Property 構成番号() As Integer
        Get
            Return _構成番号
        End Get
        Set(ByVal Value As Integer)
            _構成番号 = Value
        End Set
    End Property
    Public Property 一覧定義() As String
        Get
            Return _一覧定義
        End Get
        Set(ByVal Value As String)
            _一覧定義 = Value
        End Set
    End Property
    Public Property 明細ユーザー集計区分() As String
        Get
            ' Taken from the M900 parameter string on every read, not from _明細ユーザー集計区分, so the
            ' setter's value reaches only the field and the change notification.
            Return skData.PrmGet(_M900, "明細ユーザー集計区分")
        End Get
        Set(ByVal Value As String)
            _明細ユーザー集計区分 = Value
            OnPropertyChanged("明細ユーザー集計区分")
        End Set
    End Property

    Public ReadOnly Property 区分Image() As String
        Get
            ' Trim runs before the emptiness test, so this relies on _区分 holding a string; an
            ' empty or blank category maps to the blank icon "__32px".
            If String.IsNullOrEmpty(_区分.Trim) Then
                Return "__32px"
            Else
                ' Categories D and E carry the I020 number inside the key, e.g. D with I020 = 3
                ' gives "D3_32px"; any other category gives a key such as "B_32px".
                If _区分.Trim = "D" Or _区分.Trim = "E" Then
                    Return _区分.Trim & _I020.ToString & "_32px"
                Else
                    Return _区分.Trim & "_32px"
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property ユーザーImage() As String
        Get
            If String.IsNullOrEmpty(_ユーザー.Trim) Then
                Return "__32px"
            Else
                ' A user mark of "0" is shown like an empty one; otherwise e.g. "2" gives
                ' "User_2_32px".
                If _ユーザー.Trim = "0" Then
                    Return "__32px"
                End If
                Return "User_" & _ユーザー.Trim & "_32px"
            End If
        End Get
    End Property
    Public ReadOnly Property タイプImage() As String
        Get
            If String.IsNullOrEmpty(_タイプ.Trim) Then
                Return "__32px"
            Else
                ' For example, type "A" gives "Type_A_32px"; as with the other icons, _タイプ must
                ' hold a string because it is trimmed first.
                Return "Type_" & _タイプ.Trim & "_32px"
            End If
        End Get
    End Property

    ''' <summary>
    ''' 明細単価に直接単価が設定されているか？
    ''' </summary>
    ''' <returns></returns>
    Public Function IsTyokusetuTankaAndHosei() As Boolean
        ' A blank or missing M014 means no direct price.
        If String.IsNullOrWhiteSpace(Me.M014) Then Return False
        ' Matches a number followed by at least one operator-and-number pair, with whitespace on
        ' both sides of each operator. For example, "1200 * 1.1" and "1200 + 50 - 10" match, but
        ' "1200" alone and "1200*1.1" do not; the value is trimmed first, so outer spaces are
        ' ignored.
        Dim result = System.Text.RegularExpressions.Regex.IsMatch(Me.M014.Trim(), "^\d+(\.\d+)?(\s+[+-/*]\s+\d+(\.\d+)?)+$")
        If result Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 明細単価計算式か？ 明細単価 + 30% など
    ''' </summary>
    ''' <returns></returns>
    Public Function IsMeisaiTankaKeisansiki() As Boolean
        If String.IsNullOrWhiteSpace(Me.M014) Then Return False
        ' Same shape as the direct-price test, but the first operand must be the literal 明細単価;
        ' e.g. "明細単価 * 1.3" matches, while "明細単価" alone or "明細単価*1.3" does not.
        Dim result = System.Text.RegularExpressions.Regex.IsMatch(Me.M014.Trim(), "^明細単価(\s+[+-/*]\s+\d+(\.\d+)?)+$")
        If result Then
            Return True
        End If
        Return False
    End Function
#End Region

    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' Raised only by the setters of 行, 名称, 規格, 基準構成比, 単位, 単価, 基準単価, 比較単価 and 明細ユーザー集計区分; the
        ' other properties change silently.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler _
     Implements INotifyPropertyChanged.PropertyChanged
End Class
