' Holds shared state for H2_HiroshimaUtiwake: a settings dictionary with string accessors,
' design-document detail rows reached from a spreadsheet row index, a consumption tax rate, and
' private fields for the 広島県 output options. Detail lookups go from row index to detail ID through
' 設計書明細SS行Data, then from ID to row through 設計書明細Data; both maps stay Nothing until a caller
' assigns them. Missing settings fall back to an empty string, or to 3 for the subcontractor
' column count. 明細データ工事費数変更対応 moves amount, unit and quantity entries under the 設計番号_11_ prefix to
' the slot after MAX_KOJIHI_COUNT, at most once per instance.
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Threading
Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports GrapeCity.Documents.Excel

Imports SkClasses.Common.SkLog
Imports SkClasses.GenericExtensionMethods
Imports SkClasses.Model.Master
Imports SkClasses.ViewModel
Imports SkClasses.WPF
Imports SkClasses.WPF.Design

Imports H2Classes.Common
Imports H2Classes.ViewModel
Imports H2Classes.Win
Imports H2Classes.WPF.Design

Imports H2.Kihon
Imports SkClasses.Model.Slips
Imports H2.Innsatu.PageViewModel
Imports SkClasses.Win.SkGcSpread

Partial Public Class H2_HiroshimaUtiwake

    Dim dicSekisanMeisai As Generic.Dictionary(Of Integer, Collection_Sekisan_meisai)

    ''' <summary>
    ''' TryCast yields Nothing when the application has no "filelog" property or it holds another
    ''' type, so uses of this logger must allow for Nothing.
    ''' </summary>
    Private _myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
    Private _FukuyamaVersion As Integer = 20200706
    Public ReadOnly Property FukuyamaVersion As Integer
        Get
            Return _FukuyamaVersion
        End Get
    End Property

    ''' <summary>
    ''' Creates only dicSekisanMeisai and dic設定; the 設計書 maps and dic基本項目 stay Nothing, which is why
    ''' the lookups below check for Nothing first.
    ''' </summary>
    Public Sub New()
        dicSekisanMeisai = New Dictionary(Of Integer, Collection_Sekisan_meisai)
        dic設定 = New Dictionary(Of String, Object)
        Is広島市経費区分出力 = False
        _帳票種類 = 広島県内訳書種類.土木
        Is合算設計書 = False
        _明細データ工事費数変更対応完了 = False
    End Sub

#Region "複数設計書対応"
    ''' <summary>
    ''' Integer keys map to lists of detail IDs; this map is Nothing until assigned.
    ''' </summary>
    Private _設計書子明細IDs As Dictionary(Of Integer, List(Of Integer))
    Public Property 設計書子明細IDs() As Dictionary(Of Integer, List(Of Integer))
        Get
            Return _設計書子明細IDs
        End Get
        Set(value As Dictionary(Of Integer, List(Of Integer)))
            _設計書子明細IDs = value
        End Set
    End Property
    ''' <summary>
    ''' First stage of Get明細Data: the row index maps to a detail ID, which then keys 設計書明細Data.
    ''' </summary>
    Private _設計書明細SS行Data As Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' ss行インデックスと明細ID
    ''' </summary>
    ''' <returns></returns>
    Public Property 設計書明細SS行Data() As Dictionary(Of Integer, Integer)
        Get
            Return _設計書明細SS行Data
        End Get
        Set(value As Dictionary(Of Integer, Integer))
            _設計書明細SS行Data = value
        End Set
    End Property
    Private _設計書経費Data As Dictionary(Of String, Integer)
    Public Property 設計書経費Data() As Dictionary(Of String, Integer)
        Get
            Return _設計書経費Data
        End Get
        Set(value As Dictionary(Of String, Integer))
            _設計書経費Data = value
        End Set
    End Property


    ''' <summary>
    ''' Second stage of Get明細Data, keyed by the detail ID taken from 設計書明細SS行Data.
    ''' </summary>
    Private _設計書明細Data As Dictionary(Of Integer, Row_Sekisan_meisai)
    Public Property 設計書明細Data() As Dictionary(Of Integer, Row_Sekisan_meisai)
        Get
            Return _設計書明細Data
        End Get
        Set(value As Dictionary(Of Integer, Row_Sekisan_meisai))
            _設計書明細Data = value
        End Set
    End Property
    ''' <summary>
    ''' 消費税率
    ''' </summary>
    Private _消費税率 As Decimal = 0.08
    ''' <summary>
    ''' Returns 0.08 until a caller sets another rate.
    ''' </summary>
    Public Property 消費税率 As Decimal
        Get
            Return _消費税率
        End Get
        Set(value As Decimal)
            _消費税率 = value
        End Set
    End Property
    Private _dic基本項目 As Dictionary(Of String, String)
    Public Property dic基本項目() As Dictionary(Of String, String)
        Get
            Return _dic基本項目
        End Get
        Set(value As Dictionary(Of String, String))
            _dic基本項目 = value
        End Set
    End Property

    ''' <summary>
    ''' Two-step lookup: row index to detail ID, then ID to row. Returns Nothing if either map is
    ''' Nothing or lacks the key, so an unmapped row and a mapped ID with no row look the same to
    ''' the caller.
    ''' </summary>
    Public Function Get明細Data(intSSRowIndex As Integer) As Row_Sekisan_meisai
        Dim intMeisaiID = -1
        If 設計書明細SS行Data Is Nothing OrElse Not 設計書明細SS行Data.ContainsKey(intSSRowIndex) Then
            Return Nothing
        Else
            intMeisaiID = 設計書明細SS行Data(intSSRowIndex)
        End If
        If 設計書明細Data IsNot Nothing AndAlso 設計書明細Data.ContainsKey(intMeisaiID) Then
            Return 設計書明細Data(intMeisaiID)
        End If
        Return Nothing
    End Function

    Private _dic設定 As Dictionary(Of String, Object)
    Public Property dic設定() As Dictionary(Of String, Object)
        Get
            Return _dic設定
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _dic設定 = value
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for a missing map or key, so callers cannot tell an absent setting from one
    ''' stored as an empty string.
    ''' </summary>
    Public Function Get設定値(str設定項目 As String) As String
        If dic設定 Is Nothing OrElse Not dic設定.ContainsKey(str設定項目) Then
            Return ""
        End If
        ' The stored value is an Object and is converted to String on return.
        Return dic設定(str設定項目)
    End Function
    Public Sub Set設定値(str設定項目 As String, str設定値 As String)
        ' Creates the map on first use, so Set設定値 works even after dic設定 was set to Nothing.
        If Me.dic設定 Is Nothing Then
            Me.dic設定 = New Dictionary(Of String, Object)
            Me.dic設定.Add(str設定項目, str設定値)
            Exit Sub
        End If
        ' Adds a new key or overwrites an existing one; a repeated key never throws.
        If Not Me.dic設定.ContainsKey(str設定項目) Then
            Me.dic設定.Add(str設定項目, str設定値)
            Exit Sub
        Else
            Me.dic設定(str設定項目) = str設定値
        End If
    End Sub

    ''' <summary>
    ''' Parses the "下請負人の列数" setting and falls back to 3 when the key is absent or the value is not
    ''' an integer; any parsed integer, including 0 or a negative number, is returned as is.
    ''' </summary>
    Public ReadOnly Property 下請負表示列数() As Integer
        Get
            If Me.dic設定 Is Nothing OrElse Not Me.dic設定.ContainsKey("下請負人の列数") Then
                Return 3
            End If
            Dim intv As Integer = 0
            If Not Integer.TryParse(Me.dic設定("下請負人の列数"), intv) Then
                Return 3
            End If
            Return intv
        End Get
    End Property
    Public ReadOnly Property HyoshiVisibility As System.Windows.Visibility
        Get
            ' Only the 地域維持業務 report type hides the cover; every other type shows it.
            If 帳票種類 = 広島県内訳書種類.地域維持業務 Then
                Return Windows.Visibility.Hidden
            End If
            Return Windows.Visibility.Visible
        End Get
    End Property

    Private _Is合算設計書 As Boolean
    Public Property Is合算設計書() As Boolean
        Get
            Return _Is合算設計書
        End Get
        Set(value As Boolean)
            _Is合算設計書 = value
        End Set
    End Property


    ''' <summary>
    ''' 明細データ工事費数変更対応 compares this count with 11 to decide whether keys under 設計番号_11_ are moved.
    ''' </summary>
    Private _複数工事費数 As Integer
    Public Property 複数工事費数() As Integer
        Get
            Return _複数工事費数
        End Get
        Set(value As Integer)
            _複数工事費数 = value
        End Set
    End Property
    ''' <summary>
    ''' 明細データの工事費数変更対応
    ''' </summary>
    Public Sub 明細データ工事費数変更対応()
        Dim listDel1 As List(Of String) = Nothing
        Try
            ' Runs only when amount data exists and fewer than 11 cost columns are in use;
            ' otherwise nothing is moved and the done flag stays False, so a later call can still
            ' act.
            If Me.dic明細金額データ IsNot Nothing AndAlso Me.複数工事費数 < 11 Then
                ' The flag makes the move run at most once per instance, because a second run
                ' would find no 設計番号_11_ keys left to move anyway.
                If _明細データ工事費数変更対応完了 Then
                    Exit Sub
                End If
                listDel1 = New List(Of String)
                listDel1.Clear()
                Dim strKeyと As String
                Dim strKey As String
                ' Matching keys are gathered first, because the dictionary cannot be changed while
                ' it is being enumerated.
                For Each kvp As KeyValuePair(Of String, Object) In Me.dic明細金額データ
                    strKeyと = kvp.Key
                    If strKeyと.StartsWith("設計番号_11_") Then
                        strKey = String.Copy(strKeyと)
                        listDel1.Add(strKey)
                    End If
                Next
                If listDel1.Count > 0 Then
                    ' With MAX_KOJIHI_COUNT = 30 the target prefix is "設計番号_31_", so a key
                    ' "設計番号_11_X" becomes "設計番号_31_X".
                    Dim _strkey As String = String.Format("設計番号_{0}_", MAX_KOJIHI_COUNT + 1)
                    Dim objdata As Object
                    For Each strKeyと In listDel1
                        strKey = strKeyと.Replace("設計番号_11_", _strkey)
                        If Me.dic明細金額データ.ContainsKey(strKeyと) Then
                            objdata = Me.dic明細金額データ(strKeyと)
                            Me.dic明細金額データ.Remove(strKeyと)
                            ' When the target key already exists, the existing entry is kept and
                            ' the moved value is not added; the source key is removed either way.
                            If Not Me.dic明細金額データ.ContainsKey(strKey) Then
                                Me.dic明細金額データ.Add(strKey, objdata)
                            End If
                        End If
                        ' Unit and quantity edits use the same keys as the amount data, so each
                        ' key is moved in all three maps to keep them aligned.
                        If Me.dic単位編集データ IsNot Nothing AndAlso Me.dic単位編集データ.ContainsKey(strKeyと) Then
                            objdata = Me.dic単位編集データ(strKeyと)
                            Me.dic単位編集データ.Remove(strKeyと)
                            If Not Me.dic単位編集データ.ContainsKey(strKey) Then
                                Me.dic単位編集データ.Add(strKey, objdata)
                            End If
                        End If
                        If Me.dic数量編集データ IsNot Nothing AndAlso Me.dic数量編集データ.ContainsKey(strKeyと) Then
                            objdata = Me.dic数量編集データ(strKeyと)
                            Me.dic数量編集データ.Remove(strKeyと)
                            If Not Me.dic数量編集データ.ContainsKey(strKey) Then
                                Me.dic数量編集データ.Add(strKey, objdata)
                            End If
                        End If
                    Next
                End If
                ' Set only after every key has moved; if an exception is rethrown, the flag stays
                ' False.
                _明細データ工事費数変更対応完了 = True
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Clears the key list on success or failure.
            If listDel1 IsNot Nothing Then
                listDel1.Clear()
                listDel1 = Nothing
            End If
        End Try
    End Sub

#End Region

#Region "広島県 対応"
    ''' <summary>
    ''' Highest cost column count; the slot one past it receives the entries moved off 設計番号_11_.
    ''' </summary>
    Public Const MAX_KOJIHI_COUNT As Integer = 30
    Private _明細データ工事費数変更対応完了 As Boolean = False

    Private _広島県新様式内訳書説明 As String
    Private _dic設計書明細To労務費リスト As Dictionary(Of Integer, String)
    Private _dic労務費一覧 As Dictionary(Of String, List(Of Integer))

    Private _dic会社情報 As Dictionary(Of String, Object)

    Private _dic明細金額データ As Dictionary(Of String, Object)

    Private _Dic機器単体費直工明細 As Dictionary(Of String, Integer)
    Private _労務単価Max As Dictionary(Of String, Decimal)
    Private _労務単価Min As Dictionary(Of String, Decimal)
    Private _設計単価 As Dictionary(Of String, Decimal)
    Private _入力単価 As Dictionary(Of String, Decimal)

    Private _AutoSet最低賃金 As Boolean

    ''' <summary>
    ''' 内訳書金額表示項目が変更された設計書明細行 Key=設計書行番号/Value=明細工事費計
    ''' </summary>
    Private _内訳書金額変更有明細行番号 As Dictionary(Of Integer, Decimal)

    Private _Loaded下請負人情報Collection As Boolean
    Private _下請負人情報 As String
    Private _下請負人情報更新State As Boolean
    Private _元請負人建設業許可番号 As String
    Private _表紙TemplateProperty As TemplateProperty
    Private _出力会社名代表者名 As String

    Private _技術提案列Visible As Boolean = False

    Private _書式年版 As Integer = 0
    Private _内訳鑑出力項目簡略 As Boolean = False
    Private _Is広島市経費区分出力 As Boolean

#Region "欄外備考　入力取込"
    ''' <summary>
    ''' Keyed with the same strings as 明細金額データ, so 明細データ工事費数変更対応 renames entries here together with
    ''' the amounts.
    ''' </summary>
    Private _dic単位編集データ As Dictionary(Of String, Object)
    Private _dic数量編集データ As Dictionary(Of String, Object)
    Private _dic数量Originalデータ As Dictionary(Of String, Object)
    Private _dic単位Originalデータ As Dictionary(Of String, Object)
#End Region
    Private _bln帳票種類Changed As Boolean = False
    Private _bln帳票TemplateSet As Boolean = False
    Private _帳票種類Before As 広島県内訳書種類
    Private _帳票種類 As 広島県内訳書種類
    Protected _Default帳票出力レベルBefore As Integer = 0
    Protected _Default帳票出力レベル As Integer = 0
    Private _工事費計出力項目Mode As Integer = -1
    Private _dic工事費別出力設定 As Dictionary(Of String, Object)
    Private _dic明細ユーザー集計区分工場製作費 As Dictionary(Of Integer, Boolean)
    Private _dic明細ユーザー集計区分工場製作費明細 As Dictionary(Of Integer, Object)
#End Region

End Class
