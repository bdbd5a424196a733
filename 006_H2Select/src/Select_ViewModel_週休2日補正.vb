' Turns a caller-supplied list of 週休補正 entries into the two-level tree of the 週休2日補正選択 window.
' getItemsSource makes a top-level node for each entry with a negative 階層GroupNo and one shared
' node for each distinct non-negative 階層GroupNo. It places a Row_Select_Base detail row under the
' right node for every entry. getKaisou_ParentID later finds a detail row by its Kaisou_ID and
' returns its parent node.
Imports H2Classes.Model
Imports H2Classes.Model.Global_Const_発注者マスター
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_週休2日補正
    Inherits Select_ViewModel_Base
    ''' <summary>
    ''' Must be assigned before getItemsSource runs; a null or empty list yields an empty tree and
    ''' True.
    ''' </summary>
    Private _週休補正リスト As List(Of 週休補正) = Nothing
    Public Property 週休補正リスト As List(Of 週休補正)
        Get
            Return _週休補正リスト
        End Get
        Set(value As List(Of 週休補正))
            _週休補正リスト = value
        End Set
    End Property
    Sub New()

        WindowTitle = "週休2日補正選択"

        GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_週休2日補正View.sgxml"
        Kaisou_ColmnsCount = 1
    End Sub
    Public Overrides Function getItemsSource() As Boolean
        Try
            lstKaisou = Nothing
            lstMeisai.Clear()
            If IsNothing(週休補正リスト) OrElse 週休補正リスト.Count = 0 Then
                Return True
            End If

            ' cnt numbers the detail rows from 0, while cnt_kaisou feeds both node IDs and detail
            ' Kaisou_IDs so they never collide. Example: entries with groups -1, 5, 5 give node 1
            ' with detail Kaisou_ID 2, then node 3 with details 4 and 5, and detail IDs 0, 1, 2.
            Dim cnt As Integer = 0
            Dim cnt_kaisou As Integer = 0
            Dim dic群テーブルきりかわ = New SortedDictionary(Of Integer, TreeView_Model)
            Dim lst_Kaisou As New List(Of TreeView_Model)
            For Each row In 週休補正リスト
                Dim tvModel As TreeView_Model = Nothing
                If row.階層GroupNo < 0 Then
                    cnt_kaisou += 1
                    tvModel = New TreeView_ModelForLastLevel() With {._Text = row.DisplayLabel, ._ParentID = 0, ._ID = cnt_kaisou, ._HyoujyunUser = "0"}
                    lst_Kaisou.Add(tvModel)
                Else
                    If dic群テーブルきりかわ.ContainsKey(row.階層GroupNo) = False Then
                        cnt_kaisou += 1
                        tvModel = New TreeView_ModelForLastLevel() With {._Text = row.階層GroupName, ._ParentID = 0, ._ID = cnt_kaisou, ._HyoujyunUser = "0", .HasMultipleMeisai = True}
                        dic群テーブルきりかわ.Add(row.階層GroupNo, tvModel)
                    Else
                        tvModel = dic群テーブルきりかわ(row.階層GroupNo)
                    End If
                End If

                Dim newMeisai = New Row_Select_Base With {.ID = cnt, .Name = row.DisplayLabel, .HyoujyunUser = "0", .Kaisou_HyoujyunUser = "0"}
                newMeisai.Kaisou_ParentID = tvModel._ID
                cnt_kaisou += 1
                newMeisai.Kaisou_ID = cnt_kaisou
                lstMeisai.Add(newMeisai)
                cnt += 1

            Next
            ' Group nodes are appended after all standalone nodes. They follow ascending 階層GroupNo
            ' from the SortedDictionary, not the order of first appearance.
            For Each q In dic群テーブルきりかわ.Values
                lst_Kaisou.Add(q)
            Next
            lstKaisou = lst_Kaisou
        Catch ex As Exception
            ' On failure lstKaisou stays Nothing, because it is assigned only at the end, while
            ' lstMeisai may already hold some rows.
            myFilelog.Append("週休2日補正のリスト作成でエラーが発生しました。", EventLogEntryType.Error, 0)
            myFilelog.AppendWithException(ex)
            Return False
        End Try
        Return True
    End Function
    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String
        ' First throws when no detail row has this Kaisou_ID, so only IDs built by getItemsSource
        ' may be passed.
        Dim q = (From r In lstMeisai Where r.Kaisou_ID = KaisouID).First
        Return q.Kaisou_ParentID
    End Function
    Protected Overrides Function createMeisai() As Row_Select_Base
        Return New Row_Select_Base
    End Function
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function
    Public Overrides Function addlstMeisai(parentID As String) As Boolean

        Return True
    End Function
    ''' <summary>
    ''' Display state is not stored for this selection; the call always reports success.
    ''' </summary>
    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean
        '新規追加の場合は無視

        Return True
    End Function
End Class
