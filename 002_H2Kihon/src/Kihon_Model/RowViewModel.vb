' Row objects that a WPF settings screen binds to, mainly for rounding settings per item and for
' alias functions. In row_KeisanSettei_HasuSyori, the rounding values raise PropertyChanged, and
' Add設定値 remembers which settings row each value was read from. 計算設定明細Update later writes the
' current values back into those same rows. In AliasFunction, Set表示設定 turns a parameter string
' into a read-only visibility flag and display order. The remaining classes only hold values; each
' one has a single constructor or plain properties.
Imports System.ComponentModel

Namespace Kihon_Model
Public Class row_KeisanSettei_HasuSyori
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The event carries the name passed in, so each setter must pass its own property name
    ''' exactly, or bound views will not refresh. Only setters that call this notify; the
    ''' auto-properties change silently.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    ''' <summary>
    ''' The level range starts out as the full span 0 to Integer.MaxValue, and callers narrow it
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        Me.MinLevel = 0
        Me.MaxLevel = Integer.MaxValue
    End Sub

    Public Property 条件式 As String
    Public Property 設計書No As Integer
    Public Property 積算No As Integer
    Public Property 階層ID As Integer
    Public Property 項目名 As String
    Public Property プロパティNo As Integer()
    Public 区分 As String
    Public 集計区分 As String
    Public 名称 As String
    Public 名称_表示用 As String
    Public Comment As String

    Protected _端数処理方法 As String
    Public Overloads Property 端数処理方法 As String
        Get
            Return _端数処理方法
        End Get
        Set(value As String)
            _端数処理方法 = value
            OnPropertyChanged("端数処理方法")
        End Set
    End Property

    Protected _端数処理桁数 As Integer
    Public Overloads Property 端数処理桁数 As Integer
        Get
            Return _端数処理桁数
        End Get
        Set(value As Integer)
            _端数処理桁数 = value
            OnPropertyChanged("端数処理桁数")
        End Set
    End Property

    Protected _端数処理有効桁 As Integer
    Public Overloads Property 端数処理有効桁 As Integer
        Get
            Return _端数処理有効桁
        End Get
        Set(value As Integer)
            _端数処理有効桁 = value
            OnPropertyChanged("端数処理有効桁")
        End Set
    End Property

    Public Property Is強制チェックEnable As Boolean
    Public Property 強制チェック As Boolean

    Public Property 端数処理桁自動位下げ As Boolean

    Public Property MaxLevel As Integer
    Public Property MinLevel As Integer

    ' Members the 計算設定 view model uses (Kihon_ViewModel_KeisanSettei.HasuSyoriData.vb builds the rows,
    ' Kihon_ViewModel_KeisanSettei.HasuSyoriOldData.vb writes them back before saving).
    Public Property 分類１ As String
    Public Property 分類２ As String
    Public Property 分類３ As String

    Protected _端数処理 As String
    Public Property 端数処理 As String
        Get
            Return _端数処理
        End Get
        Set(value As String)
            _端数処理 = value
            OnPropertyChanged("端数処理")
        End Set
    End Property

    ''' <summary>The settings rows the values of this row came from, by the name of the value.</summary>
    Protected _設定値Rows As New Dictionary(Of String, H2Classes.Model.Row_KeisanSettei_Meisai)

    ''' <summary>Remembers the settings row a value was read from ("強制チェック", "端数処理",
    ''' "端数処理丸め桁", "端数処理有効桁"); a row of Nothing (no such setting) is not kept.</summary>
    Public Sub Add設定値(ByVal 値名 As String, ByVal row As H2Classes.Model.Row_KeisanSettei_Meisai)
        If row Is Nothing Then Return
        ' Assigning through the indexer replaces any row already kept under the same name, so the
        ' last row added for a value is the one written back.
        _設定値Rows(値名) = row
    End Sub

    ''' <summary>Writes the current values back into the settings rows they were read from.</summary>
    Public Sub 計算設定明細Update()
        ' Only the four known names are written back, and any other key is skipped. The "端数処理丸め桁"
        ' row takes 端数処理桁数; for example, a digit count of 2 is stored as "2", and 強制チェック is stored
        ' as "True" or "False".
        For Each kv In _設定値Rows
            Select Case kv.Key
                Case "強制チェック"
                    kv.Value.設定値 = Me.強制チェック.ToString
                Case "端数処理"
                    kv.Value.設定値 = Me.端数処理
                Case "端数処理丸め桁"
                    kv.Value.設定値 = Me.端数処理桁数.ToString
                Case "端数処理有効桁"
                    kv.Value.設定値 = Me.端数処理有効桁.ToString
            End Select
        Next
    End Sub
End Class

Public Class row_PDFYomikomiTeigi
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    Public Sub New()

    End Sub

    Public Property KaisouHyoujyunUser As String
    Public Property KaisouID As Integer
    Public Property HyoujyunUser As String
    Public Property ID As Integer
    Public Property Name As String
    Public Property Rule As String
    Public Property Comments As String

End Class

Public Class row_Sonota_SanshoData
    Public Sub New()

    End Sub
    Public Property L003 As Integer
    Public Property A010 As String
End Class

Public Class row_Sonota
    Public Sub New()

    End Sub

    Public Property JigyoName As String
    Public Property JigyoNameTitle As String
    Public Property RosenName As String
    Public Property Year As Date
    Public Property KikouDate As Date
    Public Property Jigyosha As String
    Public Property Dairinin As String
    Public Property SekkeishoNo As String
    Public Property DeliveryTime As String
    Public Property ShiharaiJoken As String
    Public Property Ukewatashi As String
    Public Property MYukoKigen As String
    Public Property Tanto As String
    Public Property HyoshiBikou As String
    Public Property Sekkeibi As Date
    Public Property SekkeishaName As String
    Public Property Bikou As String
End Class

''' <summary>
''' 部課係年月コンボボックスの中身を表すオブジェクト
''' </summary>
Public Class row_BugakariNengetu_ComboBox
    Public Sub New(ByVal strBugakariNengetu As String, ByVal intBugakariNengetu As Integer)
        Me._strBugakariNengetu = strBugakariNengetu
        Me._intBugakariNengetu = intBugakariNengetu
    End Sub
    Public Property _strBugakariNengetu As String
    Public Property _intBugakariNengetu As Integer
End Class

Public Class row_設定内容
    Public Sub New(ByVal strName1 As String, ByVal strValue1 As String, _
                   ByVal strName2 As String, ByVal strValue2 As String)
        Me._strName1 = strName1
        Me._strValue1 = strValue1
        Me._strName2 = strName2
        Me._strValue2 = strValue2
    End Sub
    Public Property _strName1 As String
    Public Property _strValue1 As String
    Public Property _strName2 As String
    Public Property _strValue2 As String
End Class

Public Class AliasFunction
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    Public Property L003_Index As Integer

    Public Property 関数変数名 As String
    Public Property 計算式 As String
    Public Property ユーザー計算式 As String
    Private _設計書計算式 As String
    ''' <summary>
    ''' Apart from Locked, this is the only AliasFunction property that notifies, so a binding to
    ''' any of the other auto-properties will not see changes made in code.
    ''' </summary>
    Public Property 設計書計算式 As String
        Set(ByVal value As String)
            _設計書計算式 = value
            OnPropertyChanged("設計書計算式")
        End Set
        Get
            Return _設計書計算式
        End Get
    End Property
    Public Property 説明 As String

    Private skData As SkClasses.Common.SkStringMath.SkStringData
    ''' <summary>
    ''' A blank or whitespace string resets the row to shown with order 0. Otherwise, the flag is
    ''' False only when the text contains "表示区分=-;". The order changes only when "表示順=" is present,
    ''' so a string without it keeps the earlier order, which is -1 on a fresh object. For example,
    ''' "表示区分=-;" on a new row gives 表示 False and 表示順 -1.
    ''' </summary>
    Public Sub Set表示設定(M900 As String)
        If String.IsNullOrWhiteSpace(M900) Then
            _表示順 = 0
            _表示 = True
            Return
        End If

        If M900.Contains("表示区分=-;") Then
            _表示 = False
        Else
            _表示 = True
        End If

        If M900.Contains("表示順=") Then
            ' The parser is created on first need and reused by later calls on the same row.
            If skData Is Nothing Then skData = New SkClasses.Common.SkStringMath.SkStringData()
            ' When the value that PrmGet returns for 表示順 is not an integer, the order falls back
            ' to 0 rather than keeping its previous value.
            If Not Integer.TryParse(skData.PrmGet(M900, "表示順"), _表示順) Then
                _表示順 = 0
            End If
        End If

    End Sub
    Private _表示 As Boolean = True
    Public ReadOnly Property 表示 As Boolean
        Get
            Return _表示
        End Get
    End Property
    ''' <summary>
    ''' The order stays -1 until Set表示設定 receives either a blank string or a 表示順 entry.
    ''' </summary>
    Private _表示順 As Integer = -1
    Public ReadOnly Property 表示順 As Integer
        Get
            Return _表示順
        End Get
    End Property

    Protected _Locked As Boolean
    Public Property Locked As Boolean
        Get
            Return _Locked
        End Get
        Set(value As Boolean)
            _Locked = value
            OnPropertyChanged("Locked")
        End Set
    End Property
End Class
End Namespace
