' Tree node for calculation-setting items, built from a Row_KeisanSettei_Koumoku whose 項目名,
' タブIndex, 区分 and キーワード are copied once at construction. The node keeps its own IsSelected and
' IsExpanded and subscribes to the row's PropertyChanged. When the row's IsSelected changes, the
' node expands its parent if the row is selected and re-raises the change as this node's
' IsSelected notification. The constructor fills neither Parent nor Children: the caller sets
' Parent and must call InitilizeChildren before adding to Children. Expanding a node pushes
' expansion up through its ancestors.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports H2Classes.Model
''' <summary>
''' 計算設定の項目提供
''' </summary>
Public Class TreeViewModel_KeisanSettei_Komoku
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub OnPropertyChanged(ChangedPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(ChangedPropertyName))
    End Sub

    ''' <summary>
    ''' 既定のコンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' 計算設定用の項目データベースを参照して初期化する
    ''' </summary>
    Public Sub New(ByVal KeisaiSetteiKomoku As Row_KeisanSettei_Koumoku)
        _BaseSource = KeisaiSetteiKomoku
        項目名 = KeisaiSetteiKomoku.項目名
        タブIndex = KeisaiSetteiKomoku.タブIndex
        明細区分 = KeisaiSetteiKomoku.区分
        キーワード = KeisaiSetteiKomoku.キーワード

        ' Removing before adding leaves the row with exactly one subscription to this handler;
        ' removing a handler not yet added does nothing.
        RemoveHandler _BaseSource.PropertyChanged, AddressOf BaseSourcePropertyChanged
        AddHandler _BaseSource.PropertyChanged, AddressOf BaseSourcePropertyChanged
    End Sub

    Private _BaseSource As Row_KeisanSettei_Koumoku

    ''' <summary>
    ''' 選択されているかどうか
    ''' </summary>
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            _IsSelected = value
            OnPropertyChanged("IsSelected")
        End Set
    End Property
    Private _IsSelected As Boolean

    ''' <summary>
    ''' 子ノードがあればそれを展開するかどうか
    ''' </summary>
    Public Property IsExpanded As Boolean
        Get
            Return _IsExpanded
        End Get
        Set(value As Boolean)
            _IsExpanded = value
            OnPropertyChanged("IsExpanded")

            ' Setting the parent's IsExpanded runs this same setter on the parent, so expansion
            ' climbs the tree. It stops at the first ancestor that is already expanded, and
            ' collapsing never propagates.
            If value = True Then
                If Parent IsNot Nothing AndAlso Parent.IsExpanded = False Then
                    Parent.IsExpanded = True
                End If
            End If

        End Set
    End Property
    Private _IsExpanded As Boolean

    ''' <summary>
    ''' 子ノード
    ''' </summary>
    Public ReadOnly Property Children As ObservableCollection(Of TreeViewModel_KeisanSettei_Komoku)
        Get
            Return _Children
        End Get
    End Property
    Private _Children As ObservableCollection(Of TreeViewModel_KeisanSettei_Komoku)

    ''' <summary>
    ''' 子オブジェクトを初期化する
    ''' </summary>
    Public Sub InitilizeChildren()
        ' Children stays Nothing until this runs; calling it again replaces the collection with an
        ' empty one.
        _Children = New ObservableCollection(Of TreeViewModel_KeisanSettei_Komoku)
    End Sub

    ''' <summary>
    ''' 子Node（項目原価等）を持つかどうか
    ''' </summary>
    Public ReadOnly Property HasChildren As Boolean
        Get
            ' Nothing and an empty collection both count as having no children.
            If Children Is Nothing Then
                Return False
            Else
                If Children.Count = 0 Then
                    Return False
                End If
            End If

            Return True
        End Get
    End Property

    ''' <summary>
    ''' 親項目を持つなら、親ノード
    ''' </summary>
    Public Property Parent As TreeViewModel_KeisanSettei_Komoku

    Public Property 項目名 As String

    Public Property 明細区分 As String

    Public Property キーワード As String

    ''' <summary>
    ''' 計算設定のRibbon の タブインデックス
    ''' </summary>
    Public Property タブIndex As Integer

    ''' <summary>
    ''' 親を遡って展開する
    ''' </summary>
    Public Sub ParentNodeAllExpand()
        Dim p As TreeViewModel_KeisanSettei_Komoku = Me.Parent
        ' Unlike the IsExpanded setter, this loop visits every ancestor up to the root, so a
        ' collapsed grandparent is expanded even when the parent was already open.
        Do Until p Is Nothing
            If p.IsExpanded = False Then
                p.IsExpanded = True
            End If

            p = p.Parent
        Loop
    End Sub

    Private Sub BaseSourcePropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)

        Select Case e.PropertyName
            Case "IsSelected"
                If TypeOf sender Is Kihon_Model.Row_KeisanSettei_Koumoku Then
                    Dim r As Kihon_Model.Row_KeisanSettei_Koumoku = sender
                    If r.IsSelected = True Then
                        If Me.Parent IsNot Nothing AndAlso Parent.IsExpanded = False Then
                            Me.Parent.IsExpanded = True
                        End If
                    End If

                End If
                ' Re-raised for any IsSelected change on the row, selected or not, so bindings
                ' re-read this node's own IsSelected.
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(e.PropertyName))
        End Select
    End Sub

End Class
