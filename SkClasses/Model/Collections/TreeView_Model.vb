Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace SkClasses.Model.Collections

    ''' <summary>
    ''' A node of the hierarchy trees (階層) shown in tree and column views: its ID and its parent's ID, the
    ''' standard/user flag (HyoujyunUser "0" standard, "Z" user), order (Line), depth (Level), text, the row
    ''' it stands for (Item) and its children. The underscore fields are the values themselves; the
    ''' properties notify bound views.
    ''' </summary>
    Public Class TreeView_Model
        Implements INotifyPropertyChanged

        Public _HyoujyunUser As String = ""
        Public _ID As String = ""
        Public _ParentID As String = ""
        Public _Line As Integer
        Public _Level As Integer
        Public _Expand As Boolean
        Public _Text As String = ""
        Public _Item As Object
        Public _Visible As Boolean = True
        Public _Background_ColorCode As String = ""
        Public _IsCheckBoxSelected As Boolean
        Public _IsSelected As Boolean
        Protected _Children As ObservableCollection(Of TreeView_Model)

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub OnPropertyChanged(ByVal strPropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
        End Sub

        Public Sub New()
        End Sub

        Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, ByVal Level As Integer,
                       ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object)
            _HyoujyunUser = HyoujyunUser
            _ID = ID
            _ParentID = ParentID
            _Line = Line
            _Level = Level
            _Expand = Expand
            _Text = Text
            _Item = Item
        End Sub

        Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, ByVal Level As Integer,
                       ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal Children As IEnumerable(Of TreeView_Model))
            Me.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item)
            If Children IsNot Nothing Then _Children = New ObservableCollection(Of TreeView_Model)(Children)
        End Sub

        Public Sub New(ByVal HyoujyunUser As String, ByVal ID As String, ByVal ParentID As String, ByVal Line As Integer, ByVal Level As Integer,
                       ByVal Expand As Boolean, ByVal Text As String, ByVal Item As Object, ByVal Children As IEnumerable(Of TreeView_Model),
                       ByVal Visible As Boolean, ByVal Background_ColorCode As String)
            Me.New(HyoujyunUser, ID, ParentID, Line, Level, Expand, Text, Item, Children)
            _Visible = Visible
            _Background_ColorCode = Background_ColorCode
        End Sub

        Public Property HyoujyunUser As String
            Get
                Return _HyoujyunUser
            End Get
            Set(value As String)
                _HyoujyunUser = value
                OnPropertyChanged("HyoujyunUser")
            End Set
        End Property

        ''' <summary>The node's key across standard and user trees: HyoujyunUser and ID.</summary>
        Public ReadOnly Property HyoujyunUserId As String
            Get
                Return _HyoujyunUser & "_" & _ID
            End Get
        End Property

        Public Property ID As String
            Get
                Return _ID
            End Get
            Set(value As String)
                _ID = value
                OnPropertyChanged("ID")
            End Set
        End Property

        Public Property ParentID As String
            Get
                Return _ParentID
            End Get
            Set(value As String)
                _ParentID = value
                OnPropertyChanged("ParentID")
            End Set
        End Property

        Public Property Line As Integer
            Get
                Return _Line
            End Get
            Set(value As Integer)
                _Line = value
                OnPropertyChanged("Line")
            End Set
        End Property

        Public Property Level As Integer
            Get
                Return _Level
            End Get
            Set(value As Integer)
                _Level = value
                OnPropertyChanged("Level")
            End Set
        End Property

        Public Property Expand As Boolean
            Get
                Return _Expand
            End Get
            Set(value As Boolean)
                _Expand = value
                OnPropertyChanged("Expand")
            End Set
        End Property

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value
                OnPropertyChanged("Text")
            End Set
        End Property

        Public Property Item As Object
            Get
                Return _Item
            End Get
            Set(value As Object)
                _Item = value
                OnPropertyChanged("Item")
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                OnPropertyChanged("Visible")
            End Set
        End Property

        Public Property Background_ColorCode As String
            Get
                Return _Background_ColorCode
            End Get
            Set(value As String)
                _Background_ColorCode = value
                OnPropertyChanged("Background_ColorCode")
            End Set
        End Property

        Public Property IsCheckBoxSelected As Boolean
            Get
                Return _IsCheckBoxSelected
            End Get
            Set(value As Boolean)
                _IsCheckBoxSelected = value
                OnPropertyChanged("IsCheckBoxSelected")
            End Set
        End Property

        Public Property IsSelected As Boolean
            Get
                Return _IsSelected
            End Get
            Set(value As Boolean)
                _IsSelected = value
                OnPropertyChanged("IsSelected")
            End Set
        End Property

        ''' <summary>The child nodes, ordered as given; made empty on first use.</summary>
        Public Overridable Property Children As ObservableCollection(Of TreeView_Model)
            Get
                If _Children Is Nothing Then _Children = New ObservableCollection(Of TreeView_Model)
                Return _Children
            End Get
            Set(value As ObservableCollection(Of TreeView_Model))
                _Children = value
                OnPropertyChanged("Children")
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _Text
        End Function

    End Class

    ''' <summary>A node of the last level: it opens no column of children; HasMultipleMeisai marks a group of several details.</summary>
    Public Class TreeView_ModelForLastLevel
        Inherits TreeView_Model

        Public Property HasMultipleMeisai As Boolean
    End Class

    ''' <summary>A flat row of a two-level table turned into a tree (Level1 / Level2 groups).</summary>
    Public Class TreeTable_Model
        Public Property ID As String = ""
        Public Property Level1 As String = ""
        Public Property Level2 As String = ""
        Public Property Name As String = ""
        Public Property KeyWord As String = ""
        Public Property KaisouID As String = ""
        Public Property Kaisou_ParentID As String = ""
    End Class

    ''' <summary>
    ''' A tree node over a flat list of rows (_lstSource): its children are the rows a subclass names for the
    ''' node's own row (_RowData_Source), each made into a node once and kept by its key.
    ''' </summary>
    Public MustInherit Class GenericTreeViewModel(Of T)
        Inherits TreeView_Model

        Protected _lstSource As IEnumerable(Of T)
        Protected _RowData_Source As T
        Protected _dicSourceTreeViewModel As Dictionary(Of String, TreeView_Model)

        ''' <summary>The rows under this row, in display order.</summary>
        Protected MustOverride Function GetChildrenRowDatasFromListRowData(ByVal row As T) As IEnumerable(Of T)
        ''' <summary>The key a row's node is kept under.</summary>
        Protected MustOverride Function GetKeyRowData(ByVal row As T) As String
        ''' <summary>A new node for a row.</summary>
        Protected MustOverride Function GetNewTreeViewModel(ByVal rowdata As T) As GenericTreeViewModel(Of T)
        ''' <summary>The row above a row.</summary>
        Protected MustOverride Function GetParentRowDataFromListRowData(ByVal row As T) As T

        Public ReadOnly Property RowData_Source As T
            Get
                Return _RowData_Source
            End Get
        End Property

        ''' <summary>The row above this node's row (Nothing at the top).</summary>
        Public ReadOnly Property ParentRowData As T
            Get
                If _RowData_Source Is Nothing Then Return Nothing
                Return GetParentRowDataFromListRowData(_RowData_Source)
            End Get
        End Property

        Public Overrides Property Children As ObservableCollection(Of TreeView_Model)
            Get
                If _Children Is Nothing Then
                    _Children = New ObservableCollection(Of TreeView_Model)
                    If _RowData_Source IsNot Nothing Then
                        Dim rows = GetChildrenRowDatasFromListRowData(_RowData_Source)
                        If rows IsNot Nothing Then
                            If _dicSourceTreeViewModel Is Nothing Then _dicSourceTreeViewModel = New Dictionary(Of String, TreeView_Model)
                            For Each r As T In rows
                                Dim key As String = GetKeyRowData(r)
                                Dim node As TreeView_Model = Nothing
                                If key Is Nothing OrElse Not _dicSourceTreeViewModel.TryGetValue(key, node) Then
                                    node = GetNewTreeViewModel(r)
                                    If node Is Nothing Then Continue For
                                    node._ID = If(key, node._ID)
                                    node._Level = Me._Level + 1
                                    If key IsNot Nothing Then _dicSourceTreeViewModel(key) = node
                                End If
                                _Children.Add(node)
                            Next
                        End If
                    End If
                End If
                Return _Children
            End Get
            Set(value As ObservableCollection(Of TreeView_Model))
                MyBase.Children = value
            End Set
        End Property

    End Class

    ''' <summary>Helpers over lists of TreeView_Model: find or add nodes, node paths, and the check marks.</summary>
    Public Class TreeView_Model_List

        ''' <summary>A log file the helpers may report to (kept for the callers that set it).</summary>
        Public Property logFilePath As String = ""

        ''' <summary>The node with this ID and HyoujyunUser in the list, added (with the text, row and level given) when missing.</summary>
        Public Function Search_Add(ByVal lst As ObservableCollection(Of TreeView_Model), ByVal ID As String, ByVal Text As String,
                                   ByVal Item As Object, ByVal Level As Integer, ByVal HyoujyunUser As String) As TreeView_Model
            Dim node = lst.FirstOrDefault(Function(n) n._ID = ID AndAlso n._HyoujyunUser = HyoujyunUser)
            If node Is Nothing Then
                node = New TreeView_Model(HyoujyunUser, ID, "", lst.Count, Level, False, Text, Item)
                node._IsCheckBoxSelected = True
                lst.Add(node)
            End If
            Return node
        End Function

        ''' <summary>The path of nodes from the top down to the node with this HyoujyunUser and ID; Nothing when none.</summary>
        Public Function FindList(ByVal items As IEnumerable, ByVal HyoujyunUser As String, ByVal ID As String) As List(Of TreeView_Model)
            If items Is Nothing Then Return Nothing
            For Each o In items
                Dim node = TryCast(o, TreeView_Model)
                If node Is Nothing Then Continue For
                If node._HyoujyunUser = HyoujyunUser AndAlso node._ID = ID Then
                    Return New List(Of TreeView_Model) From {node}
                End If
                Dim path = FindList(node.Children, HyoujyunUser, ID)
                If path IsNot Nothing Then
                    path.Insert(0, node)
                    Return path
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Checks every node of the list and all nodes below them.</summary>
        Public Sub set_IsCheckBoxSelected_ALL(ByVal lst As IEnumerable(Of TreeView_Model), Optional ByVal value As Boolean = True)
            If lst Is Nothing Then Return
            For Each node In lst
                node.IsCheckBoxSelected = value
                set_IsCheckBoxSelected_ALL(node.Children, value)
            Next
        End Sub

        ''' <summary>Sets the check mark of the nodes (at any depth) whose text is one of the names.</summary>
        Public Sub set_IsCheckBoxSelected階層名_階層指定(ByVal lst As IEnumerable(Of TreeView_Model), ByVal lst階層名 As IEnumerable(Of String), ByVal value As Boolean)
            If lst Is Nothing OrElse lst階層名 Is Nothing Then Return
            For Each node In lst
                If lst階層名.Contains(node._Text) Then node.IsCheckBoxSelected = value
                set_IsCheckBoxSelected階層名_階層指定(node.Children, lst階層名, value)
            Next
        End Sub

        ''' <summary>The texts of the checked nodes, top nodes first, each checked node's checked children after it.</summary>
        Public Function get_IsCheckBoxSelected階層名(ByVal lst As IEnumerable(Of TreeView_Model)) As List(Of String)
            Dim names As New List(Of String)
            If lst Is Nothing Then Return names
            For Each node In lst
                If node.IsCheckBoxSelected Then
                    names.Add(node._Text)
                    names.AddRange(get_IsCheckBoxSelected階層名(node.Children))
                End If
            Next
            Return names
        End Function

    End Class

End Namespace
