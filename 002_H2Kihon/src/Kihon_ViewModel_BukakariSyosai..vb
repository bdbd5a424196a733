' Holds the state behind a detail view of 歩掛 dates: an observable collection of Row_工種別歩掛年月日 rows
' for binding, plus lists of Row_歩掛年月日 rows supplied by callers. SetListBukakariNendAll stores the
' full list, and SetItemSource stores the current list while recording whether any of its 歩掛年度
' values contains "10月版". GetBukakariVersionListForBukakariNendo filters the full list by year and
' by 表示Kubun, then keeps the result for GetListCurrentBukakariNengetu. 表示Kubun is derived when
' 歩掛年度表示ルール is set, so that setter should run before filtering. Change notification is raised only
' by SetBukakariNengetuSyosai and RefreshProperty.
Option Explicit On
Option Strict On
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel

Public Class Kihon_ViewModel_BukakariSyosai
    Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' This is read once, when the instance is created, from the application's property bag. If the
    ''' entry is missing or is not a Global_Variable, the field stays Nothing and 歩掛年月ColumnVisible
    ''' returns False.
    ''' </summary>
    Private _Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
    Private _collectionBukakariNengetuSyosai As ObservableCollection(Of Row_工種別歩掛年月日)
    Private _歩掛年度表示ルール As String = String.Empty
    Private _単価適用日 As Integer
    Private _歩掛年度ルール As String
    Private _歩掛年月ルール As String
    Private _基準歩掛年度 As String
    Private _基準歩掛年月 As DateTime
    Private _SelectedBukakariKosyu As Row_工種別歩掛年月日 = Nothing
    Private _lstBukakariNendo As List(Of Row_歩掛年月日)
    Private _blnBukaContains10 As Boolean
    Private _lstBukakarinengetu As List(Of Row_歩掛年月日)
    Private _lstBukakariNendoAll As List(Of Row_歩掛年月日)
    Private _表示Kubun As String
#Region "Properties"

    Public ReadOnly Property BukakariNengetuSyosai As ObservableCollection(Of Row_工種別歩掛年月日)
        Get
            Return _collectionBukakariNengetuSyosai
        End Get
    End Property

    Public Property 歩掛年度表示ルール() As String
        Get
            Return Me._歩掛年度表示ルール
        End Get
        Set(value As String)
            Me._歩掛年度表示ルール = value
            ' The prefix of the rule text chooses 表示Kubun. For example, a value starting with
            ' "広島県" gives "広島県", while null, whitespace or any other prefix gives an empty string,
            ' which the filter later treats as "(未設定)".
            If String.IsNullOrWhiteSpace(value) Then
                表示Kubun = String.Empty
                Exit Property
            End If

            If value.StartsWith("広島市") Then
                表示Kubun = "広島市"
                Exit Property
            End If

            If value.StartsWith("広島県") Then
                表示Kubun = "広島県"
                Exit Property
            End If

            If value.StartsWith("国交省") Then
                表示Kubun = "国交省"
                Exit Property
            End If
            表示Kubun = String.Empty

        End Set
    End Property
    Public Property 単価適用日() As Integer
        Get
            Return Me._単価適用日
        End Get
        Set(value As Integer)
            Me._単価適用日 = value
        End Set
    End Property
    Public Property 歩掛年度ルール() As String
        Get
            Return Me._歩掛年度ルール
        End Get
        Set(value As String)
            Me._歩掛年度ルール = value
        End Set
    End Property
    Public Property 歩掛年月ルール() As String
        Get
            Return Me._歩掛年月ルール
        End Get
        Set(value As String)
            Me._歩掛年月ルール = value
        End Set
    End Property
    Public Property 基準歩掛年度() As String
        Get
            Return Me._基準歩掛年度
        End Get
        Set(value As String)
            Me._基準歩掛年度 = value
        End Set
    End Property
    Public Property 基準歩掛年月() As DateTime
        Get
            Return Me._基準歩掛年月
        End Get
        Set(value As DateTime)
            Me._基準歩掛年月 = value
        End Set
    End Property

    ''' <summary>
    ''' The first call creates the collection, empty when newList is Nothing. Later calls only
    ''' append and never clear existing rows, so a caller that wants a replacement must clear the
    ''' collection itself. The notification is raised even when nothing was added.
    ''' </summary>
    Public Sub SetBukakariNengetuSyosai(newList As List(Of Row_工種別歩掛年月日))
        If _collectionBukakariNengetuSyosai Is Nothing Then
            If newList Is Nothing Then
                _collectionBukakariNengetuSyosai = New ObservableCollection(Of Row_工種別歩掛年月日)
            Else
                _collectionBukakariNengetuSyosai = New ObservableCollection(Of Row_工種別歩掛年月日)(newList)
            End If
        ElseIf newList IsNot Nothing Then
            For Each Syosai As Row_工種別歩掛年月日 In newList
                _collectionBukakariNengetuSyosai.Add(Syosai)
            Next
        End If
        Me.OnPropertyChanged("BukakariNengetuSyosai")
    End Sub

    ''' <summary>
    ''' When no list has been set, a new empty list is returned each time, so additions made to it
    ''' are not kept.
    ''' </summary>
    Public ReadOnly Property CurrentBukakariList As List(Of Row_歩掛年月日)
        Get
            If _lstBukakariNendo IsNot Nothing Then
                Return _lstBukakariNendo
            Else
                Return New List(Of Row_歩掛年月日)
            End If
        End Get
    End Property

    Public Function GetBukakariVersionListForBukakariNendo(ByVal 歩掛年度 As String) As List(Of Row_歩掛年月日)
        Dim lstBukakari As List(Of Row_歩掛年月日) = Nothing
        Dim vb参照 As Boolean = False
        ' When the current list has no "10月版" entry, an entry whose year contains both "10月版" and
        ' the requested year text also matches. Otherwise the 平成31年/令和元年 alias is matched instead.
        vb参照 = Not _blnBukaContains10
        If _lstBukakariNendoAll IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(歩掛年度) Then

            Dim 対象年度 As String = 歩掛年度
            Dim 対象年度2 As String
            ' Both era names of the same year are tried. "平成31年…" is rewritten to "令和元年…" with the
            ' original kept in 対象年度2, and the reverse rewrite fills 対象年度2 for "令和元年…".
            If 対象年度.Contains("平成31年") Then
                対象年度2 = 対象年度
                対象年度 = 対象年度.Replace("平成31年", "令和元年")
            ElseIf 対象年度.Contains("令和元年") Then
                対象年度2 = 対象年度.Replace("令和元年", "平成31年")
            Else
                対象年度2 = ""
            End If

            Dim 表示区分 As String
            If String.IsNullOrWhiteSpace(表示Kubun) Then
                表示区分 = "(未設定)"
            Else
                表示区分 = 表示Kubun
            End If

            If vb参照 Then
                ' An entry's 表示区分 matches when it contains "全て", ends with "," plus the category,
                ' or contains the category between commas. With "広島県", "x,広島県" and "x,広島県,y"
                ' match, but "広島県,y" does not. Both lambdas read 歩掛年度 and 表示区分 without null
                ' checks. Results are sorted newest 歩掛年月日 first.
                lstBukakari = _lstBukakariNendoAll.Where(Function(a) (a.歩掛年度 = 対象年度 OrElse (a.歩掛年度.Contains("10月版") AndAlso a.歩掛年度.Contains(対象年度))) AndAlso (a.表示区分.Contains("全て") OrElse a.表示区分.EndsWith("," + 表示区分) OrElse a.表示区分.Contains("," + 表示区分 + ","))).OrderByDescending(Function(a) a.歩掛年月日).ToList
            Else
                lstBukakari = _lstBukakariNendoAll.Where(Function(a) (a.歩掛年度 = 対象年度 OrElse (a.歩掛年度.Contains("平成31年") AndAlso a.歩掛年度 = 対象年度2)) AndAlso (a.表示区分.Contains("全て") OrElse a.表示区分.EndsWith("," + 表示区分) OrElse a.表示区分.Contains("," + 表示区分 + ","))).OrderByDescending(Function(a) a.歩掛年月日).ToList
            End If
        End If
        If lstBukakari Is Nothing Then
            lstBukakari = New List(Of Row_歩掛年月日)
        End If
        ' The result, never Nothing, is cached here. GetListCurrentBukakariNengetu returns Nothing
        ' until this method has run once.
        _lstBukakarinengetu = lstBukakari
        Return lstBukakari
    End Function

    Public Function GetListCurrentBukakariNengetu() As List(Of Row_歩掛年月日)
        Return _lstBukakarinengetu
    End Function

    Public Sub SetItemSource(newBukakariList As List(Of Row_歩掛年月日))
        Try
            ' Supplying a different list, or Nothing, clears the previous list in place, so any
            ' other holder of that list sees it emptied.
            If _lstBukakariNendo Is Nothing OrElse Not _lstBukakariNendo Is newBukakariList Then
                Dim oldBukakariList As List(Of Row_歩掛年月日) = Me._lstBukakariNendo
                _lstBukakariNendo = newBukakariList
                If (Not oldBukakariList Is Nothing) Then
                    oldBukakariList.Clear()
                    oldBukakariList = Nothing
                End If
            End If
            ' The flag is recomputed on every call, even when the same list is passed again, and
            ' rows with a null 歩掛年度 are skipped. It decides which matching rule
            ' GetBukakariVersionListForBukakariNendo uses.
            _blnBukaContains10 = False
            If Not newBukakariList Is Nothing Then
                For Each bkDate As Row_歩掛年月日 In newBukakariList
                    If Not bkDate.歩掛年度 Is Nothing AndAlso bkDate.歩掛年度.Contains("10月版") Then
                        _blnBukaContains10 = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub SetListBukakariNendAll(newBukakariList As List(Of Row_歩掛年月日))
        _lstBukakariNendoAll = newBukakariList
    End Sub

    Public Property 表示Kubun() As String
        Get
            Return _表示Kubun
        End Get
        Set(value As String)
            _表示Kubun = value
        End Set
    End Property

    Public Property CurrentBukakariKosyu As Row_工種別歩掛年月日
        Get
            Return Me._SelectedBukakariKosyu
        End Get
        Set(values As Row_工種別歩掛年月日)
            ' The field is assigned for Nothing or a different instance. No notification is
            ' raised, so bound views need RefreshProperty.
            If values Is Nothing OrElse Not values Is Me._SelectedBukakariKosyu Then
                Me._SelectedBukakariKosyu = values
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets outside code raise change notifications for properties whose setters do not raise them.
    ''' </summary>
    Public Sub RefreshProperty(ChangedPropertyName As String)
        OnPropertyChanged(ChangedPropertyName)
    End Sub

    Public ReadOnly Property 歩掛年月ColumnVisible As Boolean
        Get
            If _Global_Variable Is Nothing Then
                Return False
            End If
            ' The column is shown only when Program_Mode is 1.
            If _Global_Variable.Program_Mode = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region
#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub
#End Region
#Region "IDisposable"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Nothing is released here; the flag only records that Dispose has been called.
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
    End Sub
#End Region
End Class
