Imports H2Classes.Model

''' <summary>
''' Tree helpers of H2_Insatu_ViewModel that the print window (H2_Insatu) and the comparison window (H2_insatu_Hikaku) call
''' and no file held. A node's path is the TreeNode text of TreeViewItem_Dic_Sub: child indices joined by "_"
''' ("0", "0_1", ...).
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>Collapses every node of the tree except the nodes on the path strNextTreeNode (that node and its ancestors).</summary>
    Public Sub Treeview_Expand_FalseAll(ByVal lstTreeView_Model As List(Of TreeView_Model), ByVal strNextTreeNode As String)
        If lstTreeView_Model Is Nothing Then Exit Sub
        For i As Integer = 0 To lstTreeView_Model.Count - 1
            Treeview_Expand_FalseAll_Sub(lstTreeView_Model(i), i.ToString, If(strNextTreeNode, ""))
        Next
    End Sub

    Private Sub Treeview_Expand_FalseAll_Sub(ByVal rec As TreeView_Model, ByVal strPath As String, ByVal strNextTreeNode As String)
        Dim blnOnPath As Boolean = strNextTreeNode <> "" AndAlso (strNextTreeNode = strPath OrElse strNextTreeNode.StartsWith(strPath & "_"))
        If rec.Expand <> blnOnPath Then rec.Expand = blnOnPath
        If rec.Children Is Nothing Then Exit Sub
        For i As Integer = 0 To rec.Children.Count - 1
            Treeview_Expand_FalseAll_Sub(rec.Children(i), strPath & "_" & i.ToString, strNextTreeNode)
        Next
    End Sub

    ''' <summary>
    ''' Expands the ancestors of recSelected so it can be seen, and gives its path in strNextTreeNode ("" when the node
    ''' is not in the tree).
    ''' </summary>
    Public Sub Treeview_Expand_UP(ByVal lstTreeView_Model As List(Of TreeView_Model), ByVal recSelected As TreeView_Model, ByRef strNextTreeNode As String)
        strNextTreeNode = ""
        If lstTreeView_Model Is Nothing OrElse recSelected Is Nothing Then Exit Sub
        Dim path As New List(Of TreeView_Model)
        For i As Integer = 0 To lstTreeView_Model.Count - 1
            Dim strPath As String = i.ToString
            If Treeview_FindPath(lstTreeView_Model(i), recSelected, path, strPath) Then
                strNextTreeNode = strPath
                For Each rec In path
                    If rec IsNot recSelected AndAlso Not rec.Expand Then rec.Expand = True
                Next
                Exit Sub
            End If
        Next
    End Sub

    Private Function Treeview_FindPath(ByVal rec As TreeView_Model, ByVal recTarget As TreeView_Model,
                                       ByVal path As List(Of TreeView_Model), ByRef strPath As String) As Boolean
        path.Add(rec)
        If rec Is recTarget Then Return True
        If rec.Children IsNot Nothing Then
            For i As Integer = 0 To rec.Children.Count - 1
                Dim strChild As String = strPath & "_" & i.ToString
                If Treeview_FindPath(rec.Children(i), recTarget, path, strChild) Then
                    strPath = strChild
                    Return True
                End If
            Next
        End If
        path.RemoveAt(path.Count - 1)
        Return False
    End Function

    ''' <summary>The first node (depth first) with this parent ID, level and line; Nothing when there is none.</summary>
    Public Function Treeview_Serch(ByVal lstTreeView_Model As List(Of TreeView_Model), ByVal intParentID As Integer,
                                   ByVal intLevel As Integer, ByVal intLine As Integer) As TreeView_Model
        If lstTreeView_Model Is Nothing Then Return Nothing
        For Each rec In lstTreeView_Model
            Dim found = Treeview_Serch_Sub(rec, intParentID, intLevel, intLine)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Function Treeview_Serch_Sub(ByVal rec As TreeView_Model, ByVal intParentID As Integer,
                                        ByVal intLevel As Integer, ByVal intLine As Integer) As TreeView_Model
        If rec.ParentID = intParentID AndAlso rec.Level = intLevel AndAlso rec.Line = intLine Then Return rec
        If rec.Children Is Nothing Then Return Nothing
        For Each child In rec.Children
            Dim found = Treeview_Serch_Sub(child, intParentID, intLevel, intLine)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the check state of a node to all nodes under it and to their rows of the table list
    ''' (lstZenhyoList_Check by record number).
    ''' </summary>
    Public Sub TreeViewItem_Down(ByVal recTreeView_Model As TreeView_Model, ByVal blnCheck As Boolean?, ByRef lstZenhyoList As List(Of ZenhyoList))
        If recTreeView_Model Is Nothing OrElse recTreeView_Model.Children Is Nothing Then Exit Sub
        Dim bln As Boolean = blnCheck.GetValueOrDefault(False)
        For Each child In recTreeView_Model.Children
            child.Check = bln
            lstZenhyoList_Check(child.RecNo, bln, lstZenhyoList)
            TreeViewItem_Down(child, bln, lstZenhyoList)
        Next
    End Sub

    ''' <summary>
    ''' Row of the first table list (lstZenhyoList_対象) that shows the same design-document line as the tree node rec:
    ''' the rows and nodes carry the line's 設計書階層カウントNo as ID (H2_Insatu_ViewModelCodeTukekae builds them so),
    ''' which both compared documents share, and dicID_RecNo_対象 holds the IDs the first document has. intRecNo is -1
    ''' when that document has no such line.
    ''' </summary>
    Public Sub Treeview_Jamp_設計書比較(ByVal rec As TreeView_Model,
                                   ByVal lstU000_U040_Kijyun_対象 As List(Of Row_U000_U040),
                                   ByVal lstU000_U040_Kijyun_カレント As List(Of Row_U000_U040),
                                   ByVal lstZenhyoList_対象 As List(Of ZenhyoList),
                                   ByVal lstZenhyoList_カレント As List(Of ZenhyoList),
                                   ByVal dicID_RecNo_対象 As Dictionary(Of Integer, Integer),
                                   ByVal dicID_RecNo_カレント As Dictionary(Of Integer, Integer),
                                   ByRef intRecNo As Integer)
        intRecNo = -1
        If rec Is Nothing OrElse lstZenhyoList_対象 Is Nothing Then Exit Sub
        If dicID_RecNo_対象 IsNot Nothing AndAlso Not dicID_RecNo_対象.ContainsKey(rec.ID) Then Exit Sub
        Dim intID As Integer = rec.ID
        intRecNo = lstZenhyoList_対象.FindIndex(Function(z) z.ID = intID)
    End Sub

    ''' <summary>
    ''' Where a tree node of the print window (H2_Insatu) leads: intSScGcSS is the row of the table list GcSS_00 whose レコードID
    ''' (first entry) is the node's record number, intScGcSS that row's page (累積ページ番号, the page the preview scrolls
    ''' to). Both stay -1 when no row shows the record; the page stays -1 when the row has no page number.
    ''' </summary>
    Public Sub Treeview_Jamp(ByVal rec As TreeView_Model, ByRef intScGcSS As Integer,
                             ByVal GcSS_00 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef intSScGcSS As Integer)
        intScGcSS = -1
        intSScGcSS = -1
        If rec Is Nothing OrElse GcSS_00 Is Nothing Then Exit Sub
        For i As Integer = 0 To GcSS_00.RowCount - 1
            Dim objID As Object = GcSS_00(i, "レコードID").Value
            If objID Is Nothing Then Continue For
            Dim strFirst As String = Split(CStr(objID), ",")(0)
            If IsNumeric(strFirst) AndAlso CInt(strFirst) = rec.RecNo Then
                intSScGcSS = i
                Dim objPage As Object = GcSS_00(i, "累積ページ番号").Value
                If objPage IsNot Nothing AndAlso IsNumeric(objPage) Then intScGcSS = CInt(objPage)
                Exit Sub
            End If
        Next
    End Sub

End Class
