' Node view model for a WPF TreeView that shows two parallel comparison trees, held in the shared
' lists ending in 00 and 01. Setting Item writes a "比較" mark of "×" or "○" onto the node whose ID
' equals this node's ParentID, searching the preferred shared list and its descendants. Setting
' Expand copies the expansion state onto the matching node in the other tree, which it finds
' through H2_Insatu_ViewModel. gTreeView_Name carries a "_対象" suffix during that copy so the
' change does not bounce back. The constructor that takes TreeData builds a whole subtree from a
' flat record list.
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath
Imports H2.Innsatu.H2_insatu_Hikaku
Imports H2.Innsatu.H2_Insatu


'**************************************************************************
Public Class TreeView_Model
    Implements ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Reads and writes the named values packed inside the Item strings through PrmGet and PrmSet.
    ''' </summary>
    Dim skData As SkStringData = New SkStringData

    Private _Check As String
    Private _Text As String
    Private _Expand As Boolean
    Private _Item As String
    Private _IsSelected As Boolean

    ''' <summary>
    ''' ParentID points at the parent's ID, Line orders siblings, and Level is the depth, which the
    ''' tree-building constructor sets to the parent's Level + 1.
    ''' </summary>
    Private _ID As Integer
    Private _ParentID As Integer
    Private _Line As Integer
    Private _Level As Integer
    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Public Property ParentID As Integer
        Get
            Return _ParentID
        End Get
        Set(value As Integer)
            _ParentID = value
        End Set
    End Property

    Public Property Line As Integer
        Get
            Return _Line
        End Get
        Set(value As Integer)
            _Line = value
        End Set
    End Property
    Public Property Level As Integer
        Get
            Return _Level
        End Get
        Set(value As Integer)
            _Level = value
        End Set
    End Property

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Besides raising PropertyChanged, the setter updates the parent's 比較 mark. It writes the
    ''' parent's _Item field directly, so the parent's own setter never runs: no event is raised for
    ''' it and nothing chains further up from there.
    ''' </summary>
    Public Property Item As String
        Get
            Return _Item
        End Get
        Set(value As String)
            _Item = value
            OnPropertyChanged("Item")

            Dim lstTmp As List(Of TreeView_Model)
            ' A "優先データ" value of "01" searches the 01 tree; any other value searches the 00 tree.
            If gdicPrm("優先データ") = "01" Then
                lstTmp = glstTreeView_Model_01
            Else
                lstTmp = glstTreeView_Model_00
            End If

            If glstTreeView_Model_00 IsNot Nothing Then
                Dim Str As String = ""
                ' If a top-level entry is itself the parent, it is updated and the loop moves on.
                ' Otherwise its subtree is searched, and once the helper reports the parent was
                ' found the whole setter ends.
                For Each r In lstTmp
                    If r._ID = Me._ParentID Then
                        ' If this node's own 比較 is already "×", the parent is marked "×" without
                        ' checking the individual items.
                        If skData.PrmGet(Me._Item, "比較") = "×" Then
                            r._Item = skData.PrmSet(r._Item, "比較=×")
                        Else
                            If skData.PrmGet(Me._Item, "比較") = "×" Then
                                r._Item = skData.PrmSet(r._Item, "比較=×")
                                Continue For
                            End If
                            ' Each comma-separated key in "チェック_比較項目" is read from this node's
                            ' Item, and only the text before the first ":" is compared. For
                            ' example, with keys "A, B" and a B value of "×:..." the parent gets
                            ' 比較=×.
                            Dim strTmp() = Split(gdicPrm("チェック_比較項目"), ",")
                            For Each k In strTmp
                                If Split(skData.PrmGet(Me._Item, k.Trim()), ":")(0) = "×" Then
                                    r._Item = skData.PrmSet(r._Item, "比較=×")
                                End If
                            Next

                            ' A parent that is already "×" stays "×". Otherwise it becomes "○", so
                            ' in this path a mark is never reset from "×" to "○".
                            If (skData.PrmGet(r._Item, "比較")) = "×" Then
                                Str = "×"
                            Else
                                Str = "○"
                            End If
                            r._Item = skData.PrmSet(r._Item, "比較=" & Str)
                            Continue For
                        End If
                    End If

                    If (r.Children.Count > 0) Then
                        If lstTreeView_Model_Item_Chiled(r, Str) Then
                            Exit Property
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Depth-first search of rec's subtree for this node's parent. It returns True as soon as the
    ''' parent is found and reports the mark it wrote through strF.
    ''' </summary>
    Private Function lstTreeView_Model_Item_Chiled(ByRef rec As TreeView_Model, ByRef strF As String) As Boolean
        For Each r As TreeView_Model In rec.Children
            If r._ID = Me._ParentID Then
                If skData.PrmGet(Me._Item, "比較") = "×" Then
                    strF = "×"
                    r._Item = skData.PrmSet(r._Item, "比較=×")
                Else
                    Dim strTmp() = Split(gdicPrm("チェック_比較項目"), ",")
                    For Each k In strTmp
                        If Split(skData.PrmGet(Me._Item, k.Trim()), ":")(0) = "×" Then
                            strF = "×"
                            r._Item = skData.PrmSet(r._Item, "比較=×")
                            ' The first failing item ends the search at once, and strF = "×" still
                            ' lets the callers mark the ancestors.
                            Return True
                        End If
                    Next

                    If (skData.PrmGet(r._Item, "比較")) = "×" Then
                        strF = "×"
                    Else
                        strF = "○"
                    End If
                    r._Item = skData.PrmSet(r._Item, "比較=" & strF)
                End If
                ' The parent was found, so every enclosing call stops searching too.
                Return True
            Else
                If (r.Children.Count > 0) Then
                    If lstTreeView_Model_Item_Chiled(r, strF) Then
                        If strF = "×" Then
                            ' On the way back up, each ancestor between the top-level entry and
                            ' the parent gets "×" when the result was "×". The top-level entry
                            ' itself is not marked by the Item setter.
                            r._Item = skData.PrmSet(r._Item, "比較=×")
                        End If
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Searches rec's subtree, children before the node itself, for a node with the same ParentID,
    ''' Level and Line as this one. It assigns that node's Expand through the property, so its
    ''' setter runs, and only when the value differs. It returns True on the first match.
    ''' </summary>
    Private Function lstTreeView_Model_Expand_Chiled(ByRef rec As TreeView_Model) As Boolean
        For Each r As TreeView_Model In rec.Children
            If (r.Children.Count > 0) Then
                If lstTreeView_Model_Expand_Chiled(r) Then
                    Return True
                End If
            End If

            If r._ParentID = Me._ParentID And r._Level = Me._Level And r._Line = Me._Line Then
                If r.Expand = Me.Expand Then
                    Return True
                Else
                    r.Expand = Me.Expand
                    Return True
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Setting Expand on one tree copies the state to the node that corresponds to it in the other
    ''' tree.
    ''' </summary>
    Public Property Expand As Boolean
        Get
            Return _Expand
        End Get
        Set(ByVal value As Boolean)
            _Expand = value
            OnPropertyChanged("Expand")
            If gTreeView_Name.Contains("_対象") Then
                gTreeView_Name = Replace(gTreeView_Name, "_対象", "")
            Else
                ' An empty or whitespace name means there is no source tree, so nothing is copied.
                If Not String.IsNullOrWhiteSpace(gTreeView_Name) Then
                    Dim lstTreeView_Model_対象 As New List(Of TreeView_Model)
                    Dim lstU000_U040_Kijyun_対象 As New List(Of Row_U000_U040)
                    Dim lstZenhyoList_対象 As New List(Of ZenhyoList)
                    Dim dicID_RecNo_対象 As New Dictionary(Of Integer, Integer)
                    Dim TreeView_原本 As New Windows.Controls.TreeView
                    Dim lstTreeView_Model_対象反映 As New List(Of TreeView_Model)
                    Dim lstU000_U040_Kijyun_対象反映 As New List(Of Row_U000_U040)
                    Dim lstZenhyoList_対象反映 As New List(Of ZenhyoList)
                    Dim dicID_RecNo_対象反映 As New Dictionary(Of Integer, Integer)
                    Dim TreeView_反映 As New Windows.Controls.TreeView
                    ' The name is matched without regard to case. "Treeview00" targets the 01
                    ' lists and "Treeview01" targets the 00 lists. Any other name leaves every
                    ' list empty.
                    Select Case LCase(gTreeView_Name)
                        Case LCase("Treeview00")
                            lstTreeView_Model_対象 = glstTreeView_Model_01
                            lstU000_U040_Kijyun_対象 = glstU000_U040_Kijyun_01
                            lstZenhyoList_対象 = glstZenhyoList_01
                            dicID_RecNo_対象 = gdicID_RecNo_01

                            lstTreeView_Model_対象反映 = glstTreeView_Model_00
                            lstU000_U040_Kijyun_対象反映 = glstU000_U040_Kijyun_00
                            lstZenhyoList_対象反映 = glstZenhyoList_00
                            dicID_RecNo_対象反映 = gdicID_RecNo_00
                        Case LCase("Treeview01")
                            lstTreeView_Model_対象 = glstTreeView_Model_00
                            lstU000_U040_Kijyun_対象 = glstU000_U040_Kijyun_00
                            lstZenhyoList_対象 = glstZenhyoList_00
                            dicID_RecNo_対象 = gdicID_RecNo_00

                            lstTreeView_Model_対象反映 = glstTreeView_Model_01
                            lstU000_U040_Kijyun_対象反映 = glstU000_U040_Kijyun_01
                            lstZenhyoList_対象反映 = glstZenhyoList_01
                            dicID_RecNo_対象反映 = gdicID_RecNo_01
                        Case Else
                    End Select
                    Dim mikata As TreeView_Model = Treeview同期チェック(lstTreeView_Model_対象,
                                                                         lstU000_U040_Kijyun_対象,
                                                                         lstU000_U040_Kijyun_対象反映,
                                                                         lstZenhyoList_対象,
                                                                         lstZenhyoList_対象反映,
                                                                         dicID_RecNo_対象,
                                                                         dicID_RecNo_対象反映,
                                                                         gbln突合ID使用)
                    If mikata Is Nothing = False Then
                        ' The suffix is added only when a set will really follow, and it is added
                        ' before that set so the counterpart's setter sees it and removes it. If
                        ' the suffix were added without a set, it would linger and swallow the
                        ' next real toggle.
                        If mikata.Expand <> Me.Expand Then
                            gTreeView_Name += "_対象"
                            mikata.Expand = Me.Expand
                        End If
                    End If
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Finds this node's counterpart in the target tree. The parameters named カレント receive the
    ''' lists of the tree this node belongs to.
    ''' </summary>
    Private Function Treeview同期チェック(ByRef lstTreeView_Model_対象 As List(Of TreeView_Model),
                                          lstU000_U040_Kijyun_対象 As List(Of Row_U000_U040),
                                          lstU000_U040_Kijyun_カレント As List(Of Row_U000_U040),
                                          lstZenhyoList_対象 As List(Of ZenhyoList),
                                          lstZenhyoList_カレント As List(Of ZenhyoList),
                                          dicID_RecNo_対象 As Dictionary(Of Integer, Integer),
                                          dicID_RecNo_カレント As Dictionary(Of Integer, Integer),
                                          bln突合ID使用 As Boolean) As TreeView_Model
        Dim vm As New H2_Insatu_ViewModel
        ' IntRecNo starts at -1, and a value still below zero after the comparison call means no
        ' counterpart, so Nothing is returned.
        Dim IntRecNo As Integer = -1

        ' The parameterless constructor keeps this copy cheap: it carries only the identity fields
        ' and builds no children.
        Dim rec As New TreeView_Model With {
            .ID = Me.ID,
            .ParentID = Me.ParentID,
            .RecNo = Me.RecNo,
            .Level = Me.Level,
            .Line = Me.Line
        }
        vm.Treeview_Jamp_設計書比較(rec, lstU000_U040_Kijyun_対象, lstU000_U040_Kijyun_カレント, lstZenhyoList_対象, lstZenhyoList_カレント, dicID_RecNo_対象, dicID_RecNo_カレント, IntRecNo)
        If IntRecNo < 0 Then
            Return Nothing
        End If
        ' IntRecNo is used as an index into lstZenhyoList_対象, so it must lie within that list. The
        ' level, Line and ParentID read there locate the node through Treeview_Serch.
        Dim intLevel As Integer = lstZenhyoList_対象(IntRecNo).レベル
        Dim intLine As Integer = lstZenhyoList_対象(IntRecNo).Line
        Dim ParentID As Integer = lstZenhyoList_対象(IntRecNo).ParentID
        Return vm.Treeview_Serch(lstTreeView_Model_対象, ParentID, intLevel, intLine)


    End Function

    Private _RecNo As Integer
    Public Property RecNo As Integer
        Get
            Return _RecNo
        End Get
        Set(value As Integer)
            _RecNo = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only raises PropertyChanged. Unlike Item and Expand, it propagates nothing to
    ''' other nodes.
    ''' </summary>
    Public Property Check As Boolean
        Get
            Return _Check
        End Get
        Set(ByVal value As Boolean)
            _Check = value
            OnPropertyChanged("Check")
        End Set
    End Property

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            OnPropertyChanged("Text")
        End Set
    End Property
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            _IsSelected = value
            OnPropertyChanged("IsSelected")
        End Set
    End Property

    ''' <summary>
    ''' Assigns the fields directly, so it raises no events and builds no children.
    ''' </summary>
    Public Sub New(ID As Integer,
                   ParentID As Integer,
                   Line As Integer,
                   Level As Integer,
                   Expand As Boolean,
                   Text As String,
                   RecNo As Integer,
                   Check As Boolean,
                   Item As String,
                   IsSelected As Boolean)
        _ID = ID
        _ParentID = ParentID
        _Line = Line
        _Level = Level
        _Expand = Expand
        _Text = Text
        _RecNo = RecNo
        _Check = Check
        _Item = Item
        _IsSelected = IsSelected
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds this node and, recursively, all descendants found in TreeData. The ParentID links in
    ''' TreeData must not form a cycle, or construction never ends.
    ''' </summary>
    Public Sub New(ID As Integer,
                   ParentID As Integer,
                   Line As Integer,
                   Level As Integer,
                   Expand As Boolean,
                   Text As String,
                   RecNo As Integer,
                   Check As Boolean,
                   Item As String,
                   IsSelected As Boolean,
                   TreeData As IEnumerable(Of TreeView_Model))
        _ID = ID
        _ParentID = ParentID
        _Line = Line
        _Level = Level
        ' A state saved in _dicTreeExpand for this ID wins. Without one, only Levels 0 and 1 start
        ' expanded; for example, a Level 2 node with no entry starts collapsed.
        _Expand = If(_dicTreeExpand.ContainsKey(ID), _dicTreeExpand(ID), Level < 2)
        _Text = Text
        _RecNo = RecNo
        ' Without a saved _dicTreeCheck entry, a node starts checked.
        _Check = If(_dicTreeCheck.ContainsKey(ID), _dicTreeCheck(ID), True)
        _Item = Item
        _IsSelected = IsSelected
        ' Children are the records whose ParentID equals this ID, ordered by Line. Level and
        ' IsSelected come from this node rather than from the record, and the record's Expand and
        ' Check are overridden by the saved-state rules above. Every node scans the whole of
        ' TreeData.
        For Each _rec In TreeData.Where(Function(a As TreeView_Model) a._ParentID = ID).OrderBy(Function(a As TreeView_Model) a._Line)
            Children.Add(New TreeView_Model(_rec.ID, _rec.ParentID, _rec.Line, Level + 1, _rec.Expand, _rec.Text, _rec.RecNo, _rec.Check, _rec.Item, IsSelected, TreeData))
        Next
    End Sub

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub


    ''' <summary>
    ''' Starts as an empty collection, so the Children.Count checks in the search helpers work on
    ''' leaf nodes.
    ''' </summary>
    Private _Children As Collections.ObjectModel.ObservableCollection(Of TreeView_Model) =
        New Collections.ObjectModel.ObservableCollection(Of TreeView_Model)

    Public Property Children As Collections.ObjectModel.ObservableCollection(Of TreeView_Model)
        Get
            Return _Children
        End Get
        Set(value As Collections.ObjectModel.ObservableCollection(Of TreeView_Model))
            _Children = value
        End Set
    End Property
    ''' <summary>
    ''' The public ForeColor goes through this private wrapper, and only the public setter raises
    ''' PropertyChanged.
    ''' </summary>
    Private __ForeColor As String = ""
    Private Property _ForeColor As String
        Get
            Return __ForeColor
        End Get
        Set(value As String)
            __ForeColor = value
        End Set
    End Property
    Public Property ForeColor() As String
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As String)
            _ForeColor = value
            OnPropertyChanged("ForeColor")
        End Set
    End Property

End Class
