' Lets the calculation-settings editor change three settings groups: alias functions, and rounding
' (端数処理) for member (部材) and user (ユーザー) aggregation categories. For each group, a lazily built
' observable collection is filled by parsing a serialized string, either _エイリアス関数Data or the 設定値
' of the matching row in _KeisanSettei_MeisaiCollection. Item edits raise ItemPropertyChanged, and
' the handlers serialize the whole group and write it back to that row's 設定値. Every collection
' getter returns Nothing while _KeisanSettei_MeisaiCollection is Nothing, so the detail rows must
' be loaded before binding.
Option Strict Off
Imports System.Collections.Specialized
Imports H2.Kihon.Kihon_Model
Imports H2Classes.Model
Imports SkClasses.WPF.Collections

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' Cleared at the start of every formula check and set True only when CheckKeisansiki reports a
    ''' failure, so it reflects the most recently edited formula.
    ''' </summary>
    Private _HasErrorエイリアス関数 As Boolean

    'エイリアス関数　プロパティ
    Private _Row_KeisanSettei_Meisai_Alias関数 As Row_KeisanSettei_Meisai
    ''' <summary>
    ''' Serialized alias-function text. It is parsed once to build _lstエイリアス関数 and is overwritten
    ''' from the list whenever an item's formula or lock changes.
    ''' </summary>
    Private _エイリアス関数Data As String
    Private _エイリアス関数Collection As ItemPropertyChangedObservableCollection(Of AliasFunction)
    ''' <summary>
    ''' Full sorted list, hidden items included. The bound collection holds a subset of it, while
    ''' serialization always reads this list.
    ''' </summary>
    Private _lstエイリアス関数 As List(Of AliasFunction)
    ''' <summary>
    ''' When False, the bound collection shows only items whose 表示 is True; when True, it shows the
    ''' whole list.
    ''' </summary>
    Private _エイリアス関数全表示 As Boolean
    Public ReadOnly Property エイリアス関数Collection As ItemPropertyChangedObservableCollection(Of AliasFunction)
        Get
            ' Until the detail rows are loaded there is nothing to bind, so no collection is built
            ' and none is cached.
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            If _エイリアス関数Collection Is Nothing Then
                If _lstエイリアス関数 Is Nothing Then
                    ' Parsed only on the first request. Later edits update _エイリアス関数Data from this
                    ' list, so the string is never parsed again while the list exists.
                    _lstエイリアス関数 = Get_エイリアス関数(_エイリアス関数Data).OrderBy(Function(a) a.表示順).ThenBy(Function(a) a.L003_Index).ToList
                End If
                エイリアス関数Collection更新()
            End If
            Return _エイリアス関数Collection
        End Get
    End Property

    Private Sub エイリアス関数Collection更新()
        ' Detaching from the old collection stops its items from still driving serialization once
        ' a new collection replaces it.
        If _エイリアス関数Collection IsNot Nothing Then
            RemoveHandler _エイリアス関数Collection.ItemPropertyChanged, AddressOf エイリアス関数Collection_ItemPropertyChanged
            _エイリアス関数Collection.Clear()
        End If
        ' Relies on _lstエイリアス関数 having been loaded by the エイリアス関数Collection getter.
        If _エイリアス関数全表示 = False Then
            Dim col = _lstエイリアス関数.Where(Function(a) a.表示)
            _エイリアス関数Collection = New ItemPropertyChangedObservableCollection(Of AliasFunction)(col)
        Else
            _エイリアス関数Collection = New ItemPropertyChangedObservableCollection(Of AliasFunction)(_lstエイリアス関数)
        End If
        ' Removing before adding ensures that exactly one subscription exists on the new
        ' collection.
        RemoveHandler _エイリアス関数Collection.ItemPropertyChanged, AddressOf エイリアス関数Collection_ItemPropertyChanged
        AddHandler _エイリアス関数Collection.ItemPropertyChanged, AddressOf エイリアス関数Collection_ItemPropertyChanged
    End Sub

    Public Property エイリアス関数全表示 As Boolean
        Get
            Return _エイリアス関数全表示
        End Get
        Set(value As Boolean)
            ' The rebuild creates a new collection instance, so the change is raised for
            ' エイリアス関数Collection rather than for this property alone.
            _エイリアス関数全表示 = value
            エイリアス関数Collection更新()
            OnPropertyChanged("エイリアス関数Collection")
        End Set
    End Property

    Private Sub エイリアス関数Collection_ItemPropertyChanged(sender As Object, args As SkClasses.WPF.Collections.ItemPropertyChangedEventArgs)
        ' Formula edits are validated before serializing. Lock edits skip validation.
        If args.PropertyName = "設計書計算式" Then
            Dim item As AliasFunction
            Dim calc As String
            Dim _需要先行数 As Integer = 0
            Dim keisanError As String = String.Empty

            item = TryCast(args.Item, AliasFunction)
            calc = item.設計書計算式
            Me._HasErrorエイリアス関数 = False
            ' calc can come back from the check with different text. The count written into _需要先行数
            ' decides failure, and keisanError holds the message.
            CheckKeisansiki(100, 128, calc, -1, _需要先行数, keisanError)
            ' On failure, the error text and the item's 関数変数名 are stored for display, and
            ' serialization is skipped for this edit.
            If _需要先行数 <> 0 Then
                Me._ErrorMessageエイリアス関数 = keisanError
                Me._ErrorTitleエイリアス関数 = item.関数変数名
                Me._HasErrorエイリアス関数 = True
                Exit Sub
            End If
            ' Writes back only if the check changed the text, so an unchanged formula raises no
            ' second property change.
            If calc <> item.設計書計算式 Then item.設計書計算式 = calc
            エイリアス関数CollectionChanged()
        ElseIf args.PropertyName = "Locked" Then
            エイリアス関数CollectionChanged()
            ' The bound collection is announced as changed after a lock toggle, so the view picks
            ' up the new locked state.
            OnPropertyChanged("エイリアス関数Collection")
        End If
    End Sub

    Private Sub エイリアス関数CollectionChanged()
        ' The whole list is reserialized on each change. If the alias row has been found, the text
        ' is also pushed into its 設定値.
        _エイリアス関数Data = Getエイリアス関数設定値()
        If _Row_KeisanSettei_Meisai_Alias関数 IsNot Nothing Then _Row_KeisanSettei_Meisai_Alias関数.設定値 = _エイリアス関数Data
    End Sub

    ''' <summary>
    ''' Serializes the alias functions as "ｴﾘｱｽ関数{L003_Index}={formula};", plus
    ''' "ｴﾘｱｽ関数Lock{L003_Index}=1;" for each locked item. For example, index 3 with formula A*2
    ''' and locked gives "ｴﾘｱｽ関数3=A*2;ｴﾘｱｽ関数Lock3=1;". The full list is read, so items hidden
    ''' by the 表示 filter are kept in the result.
    ''' </summary>
    Public Function Getエイリアス関数設定値() As String
        Dim Str引出EX_Set As New System.Text.StringBuilder("")

        Str引出EX_Set.Clear()
        Try
            If _lstエイリアス関数 IsNot Nothing Then
                For Each item In _lstエイリアス関数
                    If String.IsNullOrWhiteSpace(item.設計書計算式) = False Then
                        Str引出EX_Set.Append("ｴﾘｱｽ関数")
                        Str引出EX_Set.Append(item.L003_Index)
                        Str引出EX_Set.Append("=")
                        Str引出EX_Set.Append(item.設計書計算式)
                        Str引出EX_Set.Append(";")
                    End If
                    ' Lock entries are written independently of the formula, so an item with a
                    ' blank formula can still contribute a lock entry.
                    If item.Locked = True Then
                        Str引出EX_Set.Append("ｴﾘｱｽ関数Lock")
                        Str引出EX_Set.Append(item.L003_Index)
                        Str引出EX_Set.Append("=")
                        Str引出EX_Set.Append("1")
                        Str引出EX_Set.Append(";")
                    End If
                Next
            End If
        Catch ex As System.Exception
            Throw
        End Try
        Return Str引出EX_Set.ToString
    End Function

    'エイリアス関数リストの中に説明が入っているので、それを利用する
    Public ReadOnly Property エイリアス関数_説明 As String
        Get
            Return Get計算設定説明("ｴｲﾘｱｽ関数")
        End Get
    End Property

    '部材集計区分端数処理設定用プロパティ
    Protected _ViewModel_部材集計端数処理 As Kihon_ViewModel_部材集計端数処理
    Private _部材集計端数処理設定Index As Integer
    Private WithEvents _部材集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)

    Public ReadOnly Property ViewModel_部材集計端数処理 As Kihon_ViewModel_部材集計端数処理
        Get
            ' Created on first access with this view model as its owner, then reused.
            If _ViewModel_部材集計端数処理 Is Nothing Then
                _ViewModel_部材集計端数処理 = New Kihon_ViewModel_部材集計端数処理(Me)
            End If
            Return _ViewModel_部材集計端数処理
        End Get
    End Property

    Public ReadOnly Property 部材集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            If _部材集計端数処理設定Collection Is Nothing Then
                ' Only the first detail row with this 名称_ID is used. If there is none, an empty
                ' collection is created.
                Dim row = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "部材集計端数処理").FirstOrDefault
                If row Is Nothing Then
                    _部材集計端数処理設定Collection = New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
                Else
                    Dim lst = GetList集計端数処理(row.設定値, "30")
                    ' Seeds the counter with the loaded count, so with 3 parsed rows the next
                    ' added row gets 設定Index 4.
                    _部材集計端数処理設定Index = lst.Count
                    _部材集計端数処理設定Collection = New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)(lst)
                End If
                RemoveHandler _部材集計端数処理設定Collection.CollectionChanged, AddressOf _部材集計端数処理設定Collection_CollectionChanged
                AddHandler _部材集計端数処理設定Collection.CollectionChanged, AddressOf _部材集計端数処理設定Collection_CollectionChanged
            End If
            Return _部材集計端数処理設定Collection
        End Get
    End Property

    ''' <summary>
    ''' Added rows get increasing numbers. Removal, replace and move leave numbers unchanged, and
    ''' gaps are closed only when Get部材集計区分端数処理設定値 renumbers the rows.
    ''' </summary>
    Private Sub _部材集計端数処理設定Collection_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each item In e.NewItems.Cast(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)()
                    _部材集計端数処理設定Index += 1
                    item.設定Index = _部材集計端数処理設定Index
                Next
            Case NotifyCollectionChangedAction.Remove
                Dim removedItems = e.OldItems.Cast(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)()
            Case NotifyCollectionChangedAction.Replace
            Case NotifyCollectionChangedAction.Move
        End Select
    End Sub

    ''' <summary>
    ''' Bound through WithEvents, so the handler follows each new instance assigned to the field.
    ''' </summary>
    Private Sub _部材集計端数処理設定Collection_ItemPropertyChanged(sender As Object, args As SkClasses.WPF.Collections.ItemPropertyChangedEventArgs) Handles _部材集計端数処理設定Collection.ItemPropertyChanged
        部材集計端数処理設定Changed(sender, args)
    End Sub

    Private Sub 部材集計端数処理設定Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Try
            If _KeisanSettei_MeisaiCollection Is Nothing Then Exit Sub
            Dim row = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "部材集計端数処理").FirstOrDefault
            If row IsNot Nothing Then
                Dim strValue = Get部材集計区分端数処理設定値()
                ' An empty stored value is replaced only by a non-empty result. This leaves an
                ' empty row untouched when there is nothing to save.
                If String.IsNullOrEmpty(row.設定値) Then
                    If Not String.IsNullOrEmpty(strValue) Then row.設定値 = strValue
                ElseIf row.設定値.TrimEnd(";"c) <> strValue.TrimEnd(";"c) Then
                    row.設定値 = strValue
                End If
            End If
        Catch ex As System.Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers 設定Index while serializing. A row with a blank 集計区分 gets the current number without
    ''' advancing it, so rows A, blank, B get 1, 2, 2, and only A and B are serialized.
    ''' </summary>
    Public Function Get部材集計区分端数処理設定値() As String
        Dim strValue As String = ""
        Dim index As Integer = 0
        Try
            If _部材集計端数処理設定Collection Is Nothing Then Return ""
            If _部材集計端数処理設定Collection.Count = 0 Then Return ""
            strValue = ""
            index = 1
            For Each item In _部材集計端数処理設定Collection
                item.設定Index = index
                If Not String.IsNullOrWhiteSpace(item.集計区分) Then
                    strValue &= item.Get設定値Value("30")
                    index += 1
                End If
            Next
            Return strValue
        Catch ex As System.Exception
            ' Any failure yields an empty string, which the change handler then compares with the
            ' stored value.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps the ";"-separated segments that begin with "30-" and joins them without a trailing
    ''' ";". For example, "30-a;40-b;30-c;" gives "30-a;30-c".
    ''' </summary>
    Private Function Get部材集計端数処理設定Data(str集計Data As String) As String
        Dim arrData = str集計Data.Split(";"c)
        Dim arrTarget = arrData.Where(Function(a) a.StartsWith("30-")).ToArray
        If arrTarget.Length = 0 Then
            Return ""
        Else
            Return String.Join(";", arrTarget)
        End If
    End Function

    Public ReadOnly Property 部材集計端数処理_説明 As String
        Get
            Return Get計算設定説明("部材集計端数処理")
        End Get
    End Property

    'ユーザー集計区分端数処理設定用プロパティ
    Protected _ViewModel_ユーザー集計端数処理 As Kihon_ViewModel_ユーザー集計端数処理
    Private _ユーザー集計端数処理設定Index As Integer
    ''' <summary>
    ''' WithEvents binds the Handles clauses below to whichever instance is assigned here.
    ''' </summary>
    Private WithEvents _ユーザー集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)

    Public ReadOnly Property ViewModel_ユーザー集計端数処理 As Kihon_ViewModel_ユーザー集計端数処理
        Get
            If _ViewModel_ユーザー集計端数処理 Is Nothing Then
                _ViewModel_ユーザー集計端数処理 = New Kihon_ViewModel_ユーザー集計端数処理(Me)
            End If
            Return _ViewModel_ユーザー集計端数処理
        End Get
    End Property
    Public ReadOnly Property ユーザー集計端数処理_説明 As String
        Get
            Return Get計算設定説明("ユーザー集計端数処理")
        End Get
    End Property

    Public ReadOnly Property ユーザー集計端数処理設定Collection As ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
        Get
            If _KeisanSettei_MeisaiCollection Is Nothing Then Return Nothing
            If _ユーザー集計端数処理設定Collection Is Nothing Then
                Dim row = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "ユーザー集計端数処理").FirstOrDefault
                If row Is Nothing Then
                    _ユーザー集計端数処理設定Collection = New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)
                Else
                    Dim lst = GetList集計端数処理(row.設定値, "40")
                    ' Seeds the counter with the loaded count, as for 部材 rows. With 2 parsed rows,
                    ' the next added row gets 設定Index 3.
                    _ユーザー集計端数処理設定Index = lst.Count
                    _ユーザー集計端数処理設定Collection = New ItemPropertyChangedObservableCollection(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)(lst)
                End If
                RemoveHandler _ユーザー集計端数処理設定Collection.CollectionChanged, AddressOf _ユーザー集計端数処理設定Collection_CollectionChanged
                AddHandler _ユーザー集計端数処理設定Collection.CollectionChanged, AddressOf _ユーザー集計端数処理設定Collection_CollectionChanged
            End If
            Return _ユーザー集計端数処理設定Collection
        End Get
    End Property

    Private Sub _ユーザー集計端数処理設定Collection_ItemPropertyChanged(sender As Object, args As SkClasses.WPF.Collections.ItemPropertyChangedEventArgs) Handles _ユーザー集計端数処理設定Collection.ItemPropertyChanged
        ユーザー集計端数処理設定Changed(sender, args)
    End Sub

    ''' <summary>
    ''' Same save rules as 部材集計端数処理設定Changed, applied to the "ユーザー集計端数処理" row.
    ''' </summary>
    Private Sub ユーザー集計端数処理設定Changed(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Try
            If _KeisanSettei_MeisaiCollection Is Nothing Then Exit Sub
            Dim row = _KeisanSettei_MeisaiCollection.Where(Function(a) a.名称_ID = "ユーザー集計端数処理").FirstOrDefault
            If row IsNot Nothing Then
                Dim strValue = Getユーザー集計区分端数処理設定値()
                If String.IsNullOrEmpty(row.設定値) Then
                    If Not String.IsNullOrEmpty(strValue) Then row.設定値 = strValue
                ElseIf row.設定値.TrimEnd(";"c) <> strValue.TrimEnd(";"c) Then
                    row.設定値 = strValue
                End If
            End If
        Catch ex As System.Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Numbers added rows after the counter. Removal, replace and move leave numbers unchanged
    ''' until serialization renumbers them.
    ''' </summary>
    Private Sub _ユーザー集計端数処理設定Collection_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _ユーザー集計端数処理設定Collection.CollectionChanged
        Select Case e.Action
            Case NotifyCollectionChangedAction.Add
                For Each item In e.NewItems.Cast(Of Kihon_Model.row_KeisanSettei_SyukeiHasuSyori)()
                    _ユーザー集計端数処理設定Index += 1
                    item.設定Index = _ユーザー集計端数処理設定Index
                Next
            Case NotifyCollectionChangedAction.Remove, NotifyCollectionChangedAction.Replace, NotifyCollectionChangedAction.Move
        End Select
    End Sub

    ''' <summary>
    ''' Same renumbering and skipping of blank 集計区分 rows as the 部材 version, serialized with code
    ''' "40".
    ''' </summary>
    Public Function Getユーザー集計区分端数処理設定値() As String
        Dim strValue As String = ""
        Dim index As Integer = 0
        Try
            If _ユーザー集計端数処理設定Collection Is Nothing Then Return ""
            If _ユーザー集計端数処理設定Collection.Count = 0 Then Return ""
            strValue = ""
            index = 1
            For Each item In _ユーザー集計端数処理設定Collection
                item.設定Index = index
                If Not String.IsNullOrWhiteSpace(item.集計区分) Then
                    strValue &= item.Get設定値Value("40")
                    index += 1
                End If
            Next
            Return strValue
        Catch ex As System.Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the segments that begin with "40-". For example, "30-a;40-b;" gives "40-b".
    ''' </summary>
    Private Function Getユーザー集計端数処理設定Data(str集計Data As String) As String
        Dim arrData = str集計Data.Split(";"c)
        Dim arrTarget = arrData.Where(Function(a) a.StartsWith("40-")).ToArray
        If arrTarget.Length = 0 Then
            Return ""
        Else
            Return String.Join(";", arrTarget)
        End If
    End Function

    '経費外集計区分端数処理設定用プロパティ
    Public ReadOnly Property 経費外集計端数処理_説明 As String
        Get
            ' The description is looked up under the key "経費対象外集計".
            Return Get計算設定説明("経費対象外集計")
        End Get
    End Property

End Class
