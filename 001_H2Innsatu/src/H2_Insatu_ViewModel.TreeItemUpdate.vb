' Partial view-model code that keeps a tree of TreeView_Model nodes in step with a GcSpreadGrid
' and the Row_U000_U040 record lists. Nodes are found by RecNo through TreeViewItem_Serch and the
' recursive TreeViewItem_Serch_Sub overloads, or by an underscore-separated path of child
' positions through TreeViewItem_Serch_Hikaku. TreeViewItem_Dic_Sub produces the same path form
' when it flattens a tree into a numbered dictionary. A code edit flows from CodeUpdate to
' CodeUpdate_sub, which rewrites the records and then calls Treeview_Code_Update; that method
' rebuilds the node label with treeViewItem_Make_Heder and copies it to the matching ZenhyoList
' entries. The leading part of a row's レコードID cell links rows, records and nodes, since it serves
' both as a record-list index and as a node RecNo. Most methods catch their exceptions, write the
' message to myEventlog and myFilelog as a warning, and report failure as False or Nothing.
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Linq

Imports System.Windows
Imports System.Drawing
Imports System.Windows.Media
Imports System.ComponentModel

Imports H2.Innsatu.H2_Insatu_ViewModelKyoutuu

Imports GrapeCity.Windows.SpreadGrid

Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Imports FarPoint.Win.Spread

Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports SkClasses.SkExcel
Imports H2Classes.WPF.Design

Imports FarPoint.Win.Spread.CellType

Imports FarPoint.Win.Spread.Model

Imports GrapeCity.Windows.SpreadGrid.Excel

Imports System.Windows.Forms
Imports H2Classes.ViewModel
Imports GrapeCity.ActiveReports.PageReportModel
Imports H2.Innsatu.H2_Insatu_ViewModelKyoutuu.H2_Insatu_ViewModelPageSet
Imports FarPoint.Win
Imports System.Windows.Controls
Imports GrapeCity.Windows.Editors
Imports H2Classes.Win.SKPDFViewer

Partial Public Class H2_Insatu_ViewModel
    Implements INotifyPropertyChanged, IDisposable

#Region "イベントログ"
#End Region

#Region "ファイルログ"
#End Region


#Region "ツリーアイテムの展開・選択リセット"

    ''' <summary>
    ''' ツリーアイテムの展開・選択リセットサブ
    ''' </summary>
    ''' <param name="dicTreeExpand"></param>
    ''' <param name="dicTreeCheck"></param>
    ''' <param name="TreeViewItem1"></param>
    ''' <returns></returns>
    Private Function TreeViewEpandCheck_Sub(ByRef dicTreeExpand As Dictionary(Of Integer, Boolean), ByRef dicTreeCheck As Dictionary(Of Integer, Boolean), ByRef TreeViewItem1 As Object) As Boolean
        ' Walks the node and, by recursion, all its descendants, recording each node's Expand and
        ' Check values under its ID. Assigning through the indexer overwrites an earlier entry for
        ' a repeated ID instead of throwing. TreeViewItem1 is typed Object, so ID, Expand, Check
        ' and children are resolved by late binding at run time.
        Try
            dicTreeExpand(TreeViewItem1.ID) = TreeViewItem1.Expand
            dicTreeCheck(TreeViewItem1.ID) = TreeViewItem1.Check
            ' The recursive calls' results are ignored. If a node throws, the inner call logs and
            ' returns False and the walk continues with the next sibling, so a failing node and
            ' its subtree are skipped while the rest is still recorded.
            If TreeViewItem1.children.count > 0 Then
                For Each TreeViewItem2 In TreeViewItem1.children
                    Call TreeViewEpandCheck_Sub(dicTreeExpand, dicTreeCheck, TreeViewItem2)
                Next
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try


    End Function
#End Region

#Region "ツリーのヘッダー作成"
    ''' <summary>
    ''' Builds the tree label for one detail row in the header layout named by strHederKubun. The
    ''' requested layout and each case label are converted to full width and lower case before
    ''' comparison, so half-width or ASCII spellings such as ':' and '：' select the same case. An
    ''' unrecognised layout falls back to the code:name/spec form.
    ''' </summary>
    Public Function treeViewItem_Make_Heder(recTemplateProperty As TemplateProperty,
                                            strHederKubun As String,
                                            strCode As String,
                                            strMeisyo As String,
                                            strKikaku As String,
                                            strTani As String,
                                            decTanka As Decimal,
                                            intPageNo As Integer) As String
        Dim SSM As New SkStringMath
        Dim strPage As String = ""
        ' A page prefix is added only for templates whose 帳票種類 is 1 or 2 and only with a positive
        ' page number. For example, page 3 with layout コード:名称, code A01 and name 鉄筋 gives
        ' P3_A01:鉄筋, while a Nothing template or page 0 gives A01:鉄筋.
        If recTemplateProperty IsNot Nothing AndAlso (recTemplateProperty.帳票種類 = 2 Or recTemplateProperty.帳票種類 = 1) AndAlso intPageNo > 0 Then
            strPage = "P" & Trim(CStr(intPageNo)) & "_"
        End If
        Select Case LCase(StrConv(strHederKubun, VbStrConv.Wide))
            Case LCase(StrConv("コード:名称", VbStrConv.Wide))
                Return strPage & strCode & ":" & strMeisyo
            Case LCase(StrConv("名称[改行]規格", VbStrConv.Wide))
                Return strPage & strMeisyo & vbCrLf & strKikaku
            Case LCase(StrConv("名称/規格", VbStrConv.Wide))
                Return strPage & strMeisyo & "/" & strKikaku
            Case LCase(StrConv("コード:名称/規格", VbStrConv.Wide))
                Return strPage & strCode & ":" & strMeisyo & "/" & strKikaku
            Case LCase(StrConv("名称：[単位]単価", VbStrConv.Wide))
                ' The unit price text comes from SkStringMath.StrSuti with the 円 unit, so the
                ' label reads name:[unit] followed by that text.
                Return strPage & strMeisyo & ":[" & strTani & "] " & SSM.StrSuti("円", decTanka)
            Case LCase(StrConv("名称：[単位]単価[改行]規格", VbStrConv.Wide))
                Return strPage & strMeisyo & ":[" & strTani & "] " & SSM.StrSuti("円", decTanka) & vbCrLf & strKikaku
            Case Else
                Return strPage & strCode & ":" & strMeisyo & "/" & strKikaku
        End Select
    End Function
#End Region

#Region "ツリーのチェック更新"
    ''' <summary>
    ''' Sets Check on the node whose RecNo equals intID, searching the whole tree. When no node
    ''' matches, the search returns Nothing and the assignment throws, which is logged and reported
    ''' as False.
    ''' </summary>
    Public Function Treeview_Check_Update(ByRef lstTreeView_Model As List(Of TreeView_Model), intID As Integer, bln As Boolean) As Boolean
        Dim recTreeView_Model As New TreeView_Model
        Try
            TreeViewItem_Serch(lstTreeView_Model, intID).Check = bln
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "コード更新"
    ''' <summary>
    ''' Applies a code entered on one grid row to every row in the same group. The row's record
    ''' index selects a Kijyun record, and its U000_L005_設計書階引用ID keys dicL005 to a comma-separated
    ''' list of record IDs. Each listed record's grid row gets the new コード value and is passed to
    ''' CodeUpdate_sub. A group key missing from dicL005 throws before any row is touched, and the
    ''' method returns False.
    ''' </summary>
    Public Function CodeUpdate(strTenyuryoku As String,
                               gcSS As GcSpreadGrid,
                               intRowIndex As Integer,
                               strCode As String,
                               ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                               ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040),
                               ByRef lstZenhyoList As List(Of ZenhyoList),
                               ByRef lstTreeView_Model As List(Of TreeView_Model),
                               RibbonComboBox_TreeHeder_Text As String,
                               TabControl1 As System.Windows.Controls.TabControl,
                               lstTemplateProperty As List(Of TemplateProperty),
                               dicL005 As Dictionary(Of Integer, String)) As Boolean
        Try
            ' Only the first comma-separated part of the レコードID cell is used, and it is used
            ' directly as an index into lstU000_U040_Kijyun; a cell value of 12,15 gives index 12.
            Dim intRecID As Integer = CInt(Split(CStr(gcSS(intRowIndex, "レコードID").Value), ",")(0))
            Dim intL005 As Integer = lstU000_U040_Kijyun(intRecID).U000_L005_設計書階引用ID.Value
            For Each strID As String In Split(dicL005(intL005), ",")
                Dim intGyo As Integer = -1
                ' Linear scan for the first row whose leading record ID equals the listed ID. The
                ' split string is compared with an integer, so the string part is converted for a
                ' numeric comparison.
                For intLP As Integer = 0 To gcSS.RowCount - 1
                    If Split(CStr(gcSS(intLP, "レコードID").Value), ",")(0) = CInt(strID) Then
                        intGyo = intLP
                        Exit For
                    End If
                Next
                ' A listed ID with no grid row shows a message, and the loop moves on to the
                ' remaining IDs, so the other rows of the group are still updated.
                If intGyo = -1 Then
                    System.Windows.MessageBox.Show("Groupe対象のKeyが不正")
                Else
                    gcSS(intGyo, "コード").Value = strCode
                    ' The row found here, intGyo, is passed instead of intRowIndex, so each group
                    ' member's record and tree label are rebuilt from its own row. The result of
                    ' CodeUpdate_sub is not checked.
                    Call CodeUpdate_sub(strTenyuryoku, gcSS, intGyo, strCode, lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstZenhyoList, lstTreeView_Model, RibbonComboBox_TreeHeder_Text, TabControl1, lstTemplateProperty)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the code on one record and then its tree label.
    ''' H2_Insatu_ViewModelCodeTukekae.CodeHesyuuUpdate receives the entry text, the record index,
    ''' both record lists and the new code. Treeview_Code_Update then rebuilds the label of the node
    ''' whose RecNo equals that record index.
    ''' </summary>
    Public Function CodeUpdate_sub(strTenyuryoku As String,
                                   gcSS As GcSpreadGrid,
                                   intRowIndex As Integer,
                                   strCode As String,
                                   ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                   ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                   ByRef lstZenhyoList As List(Of ZenhyoList),
                                   ByRef lstTreeView_Model As List(Of TreeView_Model),
                                   RibbonComboBox_TreeHeder_Text As String,
                                   TabControl1 As System.Windows.Controls.TabControl,
                                   lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Try
            Dim CodeTukekae As New H2_Insatu_ViewModelCodeTukekae
            Dim intRecID As Integer = CInt(Split(CStr(gcSS(intRowIndex, "レコードID").Value), ",")(0))
            CodeTukekae.CodeHesyuuUpdate(strTenyuryoku, intRecID, lstU000_U040_Kijyun, lstU000_U040_Taisyo, strCode)
            ' Tab 0 has no entry in lstTemplateProperty, and tab n uses template n-1, so with tab
            ' 2 selected the second template is used. With tab 0 a Nothing template is passed, and
            ' treeViewItem_Make_Heder then adds no page prefix.
            If TabControl1.SelectedIndex > 0 Then
                Call Treeview_Code_Update(lstTemplateProperty(TabControl1.SelectedIndex - 1), lstZenhyoList, lstTreeView_Model, intRecID, RibbonComboBox_TreeHeder_Text, gcSS, intRowIndex)
            Else
                Call Treeview_Code_Update(Nothing, lstZenhyoList, lstTreeView_Model, intRecID, RibbonComboBox_TreeHeder_Text, gcSS, intRowIndex)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "明細備考更新"
    ''' <summary>
    ''' Copies the 明細備考 text of a grid row into the Kijyun record indexed by the row's leading
    ''' record ID. The text and the U000_B000_制御 value of 1 are written only when the text differs,
    ''' so committing an unchanged cell leaves U000_B000_制御 as it was.
    ''' </summary>
    Public Function MeisaiBikoUpdate(gcSS As GcSpreadGrid,
                                     intRowIndex As Integer,
                                     ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                     ByRef lstZenhyoList As List(Of ZenhyoList)) As Boolean
        Try
            Dim SSD As New SkStringData
            Dim strBiko As String = CStr(gcSS(intRowIndex, "明細備考").Value)
            Dim CodeTukekae As New H2_Insatu_ViewModelCodeTukekae
            Dim intRecID As Integer = CInt(Split(CStr(gcSS(intRowIndex, "レコードID").Value), ",")(0))
            Dim rec040 As New Row_U000_U040
            If lstU000_U040_Kijyun(intRecID).U040_A016_明細備考 <> strBiko Then
                lstU000_U040_Kijyun(intRecID).U040_A016_明細備考 = strBiko
                lstU000_U040_Kijyun(intRecID).U000_B000_制御 = 1
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "ツリーのコード更新"
    ''' <summary>
    ''' Rebuilds the label of the node whose RecNo equals intID from grid row intGyo, then pushes
    ''' the new text to the ZenhyoList entries that share that node's ID. If no node matches,
    ''' reading its Text throws before anything is changed, and the method logs the error and
    ''' returns False.
    ''' </summary>
    Public Function Treeview_Code_Update(recTemplateProperty As TemplateProperty,
                                         ByRef lstZenhyoList As List(Of ZenhyoList),
                                         ByRef lstTreeView_model As List(Of TreeView_Model),
                                         intID As Integer,
                                         strHederKubun As String,
                                         gcss As GcSpreadGrid,
                                         ByRef intGyo As Integer) As Boolean
        Dim recTreeView_Model As New TreeView_Model
        Dim strPage As String
        Dim strHeder As String
        Try
            Dim SSD As New SkStringData
            recTreeView_Model = TreeViewItem_Serch(lstTreeView_model, intID)
            strPage = ""
            ' An existing label starting with a page prefix such as "P3_" keeps that prefix, unless
            ' treeViewItem_Make_Heder adds a page prefix itself.
            If (recTemplateProperty Is Nothing OrElse Not (recTemplateProperty.帳票種類 = 2 Or recTemplateProperty.帳票種類 = 1) OrElse CInt(gcss(intGyo, "累積ページ番号").Value) <= 0) AndAlso
                    System.Text.RegularExpressions.Regex.IsMatch(recTreeView_Model.Text, "^[Pp][0-9]+_") Then
                strPage = Split(recTreeView_Model.Text, "_")(0) & "_"
            End If
            ' A non-numeric 単価 or 累積ページ番号 value makes CDec or CInt throw here, before the label is
            ' changed.
            strHeder = treeViewItem_Make_Heder(recTemplateProperty,
                                               strHederKubun,
                                               CStr(gcss(intGyo, "コード").Value),
                                               CStr(gcss(intGyo, "名称").Value),
                                               CStr(gcss(intGyo, "規格").Value),
                                               CStr(gcss(intGyo, "単位").Value),
                                               CDec(gcss(intGyo, "単価").Value),
                                               CInt(gcss(intGyo, "累積ページ番号").Value))
            ' Example: an old label P3_A01:Old with tab 0 selected keeps P3_, so a new header
            ' A02:鉄筋 gives P3_A02:鉄筋.
            recTreeView_Model.Text = strPage & strHeder
            ' Matching here uses the node's ID, although the node itself was found by RecNo. Every
            ' ZenhyoList entry with that ID is updated, not just the first.
            For Each recZenhyoList In lstZenhyoList
                If recZenhyoList.ID = recTreeView_Model.ID Then
                    recZenhyoList.Text = recTreeView_Model.Text
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "ツリーの選択アイテム更新"
    Public Function Treeview_SelecteItem_Update(ByRef lstTreeView_model As List(Of TreeView_Model), intID As Integer) As Boolean
        Dim recTreeView_Model As New TreeView_Model
        recTreeView_Model = TreeViewItem_Serch(lstTreeView_model, intID)
        Return True
    End Function
#End Region

#Region "ツリーアイテムの色更新"
    ''' <summary>
    ''' Sets the item's foreground and background to solid brushes of the two colours, which are
    ''' cast to System.Windows.Media.Color. A failed cast is logged and gives False.
    ''' </summary>
    Private Function Treeview_ItemColor_Update_Sub(ByRef treeviewItem1 As System.Windows.Controls.TreeViewItem, ColorFore As Object, ColorBack As Object) As Boolean
        Try
            If ColorBack Is Nothing Then
                treeviewItem1.Foreground = New SolidColorBrush(CType(ColorFore, System.Windows.Media.Color))
                treeviewItem1.Background = New SolidColorBrush(CType(ColorBack, System.Windows.Media.Color))
            Else
                treeviewItem1.Foreground = New SolidColorBrush(CType(ColorFore, System.Windows.Media.Color))
                treeviewItem1.Background = New SolidColorBrush(CType(ColorBack, System.Windows.Media.Color))
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "ツリービュー検索サブ"
    ''' <summary>
    ''' Searches below one node depth first, either by RecNo or along an index path. strTreeNode
    ''' holds child positions joined by underscores, and intLevel is the path position being
    ''' matched. With a blank path every child is searched, and a node is compared with intID only
    ''' after all its descendants, so a matching descendant is returned before the node itself.
    ''' </summary>
    Public Function TreeViewItem_Serch_Sub(recTreeView_Model As TreeView_Model,
                                           intID As Integer,
                                           Optional intLevel As Integer = 0,
                                           Optional strTreeNode As String = "") As TreeView_Model
        Try
            Dim intCont As Integer = 0
            ' Once the path has as many parts as the current level, the whole path has been used
            ' up, and the node reached is returned whatever its RecNo. For path 0_2_1, the node
            ' reached at level 3 is returned.
            If Not String.IsNullOrWhiteSpace(strTreeNode) Then
                If Strings.Split(strTreeNode, "_").Count = intLevel Then
                    Return recTreeView_Model
                End If
            End If
            For Each TreeViewItem_sub In recTreeView_Model.Children
                ' A child is entered only when its position among its siblings equals this level's
                ' path part, or when there is no path or the path is shorter than this level.
                If String.IsNullOrWhiteSpace(strTreeNode) OrElse Strings.Split(strTreeNode, "_").Count <= intLevel OrElse
                        Strings.Split(strTreeNode, "_")(intLevel) = intCont.ToString Then
                    Dim rectemp As TreeView_Model = TreeViewItem_Serch_Sub(TreeViewItem_sub, intID, intLevel + 1, strTreeNode)
                    If IsNothing(rectemp) = False Then
                        Return rectemp
                    End If
                End If

                ' intCont counts every child, including skipped ones, so it always equals the
                ' child's position.
                intCont += 1
            Next
            If intID = recTreeView_Model.RecNo Then
                Return (recTreeView_Model)
            End If
            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return Nothing
        End Try
    End Function

#End Region

#Region "ツリーのアイテム検索"

    ''' <summary>
    ''' Searches the top-level list the way TreeViewItem_Serch_Sub searches children, with the first
    ''' path part choosing the top-level position. A top-level node whose RecNo equals intRecNo is
    ''' returned at once, even when it is off the path. For path 1_0, only top-level item 1 is
    ''' entered, and its child 0 is returned by TreeViewItem_Serch_Sub at level 2.
    ''' </summary>
    Public Function TreeViewItem_Serch_Hikaku(lstTreeView_Model As List(Of TreeView_Model), intRecNo As Integer, strTreeNode As String) As TreeView_Model
        Try
            Dim recTreeView_Model_Hikaku_temp As New TreeView_Model
            Dim intLevel As Integer = 0
            Dim intNo As Integer = 0

            For Each TreeViewItem In lstTreeView_Model
                If intRecNo = TreeViewItem.RecNo Then
                    Return (TreeViewItem)
                End If
                If String.IsNullOrWhiteSpace(strTreeNode) OrElse Strings.Split(strTreeNode, "_").Count <= intLevel OrElse
                        Strings.Split(strTreeNode, "_")(intLevel) = intNo.ToString Then
                    ' Items without children are matched only by RecNo. A one-part path such as 1
                    ' therefore reaches item 1 only when that item has children.
                    If TreeViewItem.Children.Count > 0 Then
                        Dim recTreeView_Model_Serch_temp As New TreeView_Model
                        recTreeView_Model_Serch_temp = TreeViewItem_Serch_Sub(TreeViewItem, intRecNo, intLevel + 1, strTreeNode)
                        If IsNothing(recTreeView_Model_Serch_temp) = False Then
                            Return (recTreeView_Model_Serch_temp)
                        End If
                    End If
                End If
                intNo += 1
            Next
            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' ツリービューのアイテムを検索
    ''' </summary>
    ''' <param name="lstTreeView_Model">ツリービューリスト</param>
    ''' <param name="intRecNo">検索ID</param>
    ''' <returns>TreeView_Model　Nothingの場合は存在しない</returns>
    Public Function TreeViewItem_Serch(lstTreeView_Model As List(Of TreeView_Model), intRecNo As Integer) As TreeView_Model
        ' Searches the whole tree by RecNo without a path. Each top-level item is compared before
        ' its subtree, and the subtree is then searched by TreeViewItem_Serch_Sub. The first match
        ' in list order is returned, so with repeated RecNo values the later ones are never
        ' returned.
        Try
            For Each TreeViewItem In lstTreeView_Model
                If intRecNo = TreeViewItem.RecNo Then
                    Return (TreeViewItem)
                End If
                If TreeViewItem.Children.Count > 0 Then
                    Dim recTreeView_Model_Serch As New TreeView_Model
                    recTreeView_Model_Serch = Me.TreeViewItem_Serch_Sub(TreeViewItem, intRecNo)
                    If IsNothing(recTreeView_Model_Serch) = False Then
                        Return (recTreeView_Model_Serch)
                    End If
                End If
            Next

            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the node whose RecNo is intRecNo among the descendants of recTreeView_Model, visiting
    ''' each child's subtree before later siblings. It reports neighbours through the ByRef
    ''' arguments: recTreeView_Model_Serch must be Nothing on entry and receives the match. Before
    ''' receives the last non-matching node visited before the match, and Next receives the first
    ''' node visited after it, which is the match's first child if it has one. The starting node
    ''' itself is never compared.
    ''' </summary>
    Public Function TreeViewItem_Serch_Sub(ByRef recTreeView_Model As TreeView_Model,
                                           ByRef recTreeView_Model_Before As TreeView_Model,
                                           ByRef recTreeView_Model_Serch As TreeView_Model,
                                           ByRef recTreeView_Model_Next As TreeView_Model,
                                           intRecNo As Integer) As TreeView_Model

        Try
            For Each TreeViewItem_sub In recTreeView_Model.Children
                ' The first child visited after a match becomes Next and ends the search. Outer
                ' calls return the match as soon as a nested call does.
                If recTreeView_Model_Serch IsNot Nothing Then
                    recTreeView_Model_Next = TreeViewItem_sub
                    Return recTreeView_Model_Serch
                End If
                ' Example: children A (with child A1) and B, searching for A1's RecNo. A becomes
                ' Before, A1 becomes the match, and on the way back B becomes Next. When the match
                ' is the last node visited, the method returns Nothing even though Serch has been
                ' set.
                If intRecNo = TreeViewItem_sub.RecNo Then
                    recTreeView_Model_Serch = TreeViewItem_sub
                Else
                    recTreeView_Model_Before = TreeViewItem_sub
                End If

                Dim rectemp As TreeView_Model = TreeViewItem_Serch_Sub(TreeViewItem_sub, recTreeView_Model_Before, recTreeView_Model_Serch, recTreeView_Model_Next, intRecNo)
                If IsNothing(rectemp) = False Then
                    Return rectemp
                End If
            Next

            Return Nothing
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return Nothing
        End Try
    End Function

#End Region

#Region "ツリーの辞書"
    ''' <summary>
    ''' Flattens one node and its descendants into dicTreeview in pre-order, each parent before its
    ''' children. The node's own Item keeps the RecNo entry. The dictionary gets a copy that adds
    ''' the comparison mark, list number intCont_0, the 基準 value str00_01, the node's index path,
    ''' and the record's 明細ID and ユーザーID. Keys are the dictionary's count at the moment of adding,
    ''' so entries added to an empty dictionary are numbered 0, 1, 2 and so on.
    ''' </summary>
    Public Function TreeViewItem_Dic_Sub(ByRef recTreeView_Model As TreeView_Model,
                                         intCont_0 As Integer,
                                         ByRef dicTreeview As Dictionary(Of Integer, String),
                                         str00_01 As String,
                                         strTreeNode As String,
                                         lstRow_U000_U040 As List(Of Row_U000_U040)) As Boolean
        Try
            Dim SSD As New SkStringData
            Dim strTree As String = ""
            ' RecNo is used directly as an index into lstRow_U000_U040. An out-of-range RecNo
            ' throws here, so this call logs and returns False: the entries already added stay,
            ' this subtree is skipped, and the parent's walk goes on.
            Dim rec040 As Row_U000_U040 = lstRow_U000_U040(recTreeView_Model.RecNo)

            Dim intTyuui As Integer = TreeViewItem_Dic_Sub_相違明細検索_相違チェック(recTreeView_Model)
            ' A non-zero result from TreeViewItem_Dic_Sub_相違明細検索_相違チェック marks the entry 比較=× and
            ' stores that result as Jump. A zero result, or any level-0 node, gives 比較=〇 and
            ' Jump=0.
            If intTyuui = 0 OrElse recTreeView_Model.Level = 0 Then
                recTreeView_Model.Item = SSD.PrmSet(recTreeView_Model.Item, "RecNo=" & recTreeView_Model.RecNo)
                strTree = recTreeView_Model.Item
                strTree = SSD.PrmSet(strTree, "比較=〇")
                strTree = SSD.PrmSet(strTree, "ListNo=" & intCont_0.ToString)
                strTree = SSD.PrmSet(strTree, "基準=" & str00_01)
                strTree = SSD.PrmSet(strTree, "TreeNode=" & strTreeNode)
                strTree = SSD.PrmSet(strTree, "A001=" & rec040.U040_A001_明細ID)
                strTree = SSD.PrmSet(strTree, "A004=" & rec040.U040_A004_ユーザーID)
                strTree = SSD.PrmSet(strTree, "Jump=" & "0")
                dicTreeview.Add(dicTreeview.Count, strTree)
            Else
                recTreeView_Model.Item = SSD.PrmSet(recTreeView_Model.Item, "RecNo=" & recTreeView_Model.RecNo)
                strTree = recTreeView_Model.Item
                strTree = SSD.PrmSet(strTree, "比較=×")
                strTree = SSD.PrmSet(strTree, "ListNo=" & intCont_0.ToString)
                strTree = SSD.PrmSet(strTree, "基準=" & str00_01)
                strTree = SSD.PrmSet(strTree, "TreeNode=" & strTreeNode)
                strTree = SSD.PrmSet(strTree, "A001=" & rec040.U040_A001_明細ID)
                strTree = SSD.PrmSet(strTree, "A004=" & rec040.U040_A004_ユーザーID)
                strTree = SSD.PrmSet(strTree, "Jump=" & intTyuui.ToString)
                dicTreeview.Add(dicTreeview.Count, strTree)
            End If
            Dim intLP As Integer = 0
            For Each TreeViewItem_sub In recTreeView_Model.Children
                Dim str As String = ""
                ' Child paths append the child's position, with an underscore only after a
                ' non-blank parent path. From a blank path the children get 0 and 1, and the
                ' children of 1 get 1_0 and 1_1; TreeViewItem_Serch_Sub reads paths in this same
                ' form.
                If Not String.IsNullOrWhiteSpace(strTreeNode) Then
                    str = "_"
                End If
                ' The recursive results are ignored, so a failing child subtree is logged by the
                ' inner call and its later siblings are still added.
                Call Me.TreeViewItem_Dic_Sub(TreeViewItem_sub, intCont_0, dicTreeview, str00_01, strTreeNode & str & intLP.ToString, lstRow_U000_U040)
                intLP += 1
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

End Class
