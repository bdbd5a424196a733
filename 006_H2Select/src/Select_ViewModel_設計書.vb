' Loads the design-document (設計書) selection list together with its folder hierarchy from a dataset
' shared through Application.Current.Properties. getItemsSource first fills T090 and turns rows of
' 区分 0 into hierarchy nodes. Nodes whose parent number is 2 become the roots, and each root
' receives its children through ChildNodeAdd. It then fills T030 and, for each 区分 1 T090 row, adds
' a Row_T030_設計書 that carries that row's hierarchy position. lstKaisou is replaced only when the
' whole load succeeds. UpdateDB_階層 writes T090 back through the same data manager and dataset.
Imports H2Classes.Model
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_設計書
    Inherits Select_ViewModel_Base

    Private _ds設計書 As DataSet_Sekkeisyo

    Private _dm設計書 As New DataManager_Sekkeisyo(CS_Sekkeisyo)
    Public Sub New()
        MyBase.New
        ' TryCast leaves _ds設計書 as Nothing when the property is missing or holds another type.
        _ds設計書 = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
        WindowTitle = "設計書選択"
        GcSpreadGrid_DocumentUri = "/H2.Select;component/Views/Select_設計書View.sgxml"
        Me.Autofit0Colmn = False

    End Sub

    Protected Overrides Function createMeisai() As Row_Select_Base

    End Function
    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function

    Public Overrides Function getItemsSource() As Boolean
        Dim lstKaisou As New List(Of Row_T090_設計書階層名)
        Try
            If _dm設計書.T090_Fill(_ds設計書) Then
                ' Each 区分 0 row becomes a node that keeps a reference to its source row along with
                ' its count number, parent number and line.
                Dim lst0 = _ds設計書.T090.
                    Where(Function(a) a.L004_区分 = 0).
                    Select(Function(a) New Row_T090_設計書階層名("0", a.L001_カウントNo, a.L002_親No, a.L003_行, 0, False, a.M010_棚名, a, a.B000_制御, "")).ToList()

                ' The parent ID is a string, so it is compared numerically through CDbl. The roots
                ' are ordered by line, and each one is given the full node list so its children
                ' can be attached.
                Dim lst1 = lst0.Where(Function(c) CDbl(c._ParentID) = 2).OrderBy(Function(d) d._Line)
                For Each l In lst1
                    l.ChildNodeAdd(lst0, 1)
                    lstKaisou.Add(l)
                Next
            End If
            ' This runs even if the T090 fill failed, in which case it works with whatever T090
            ' already holds.
            If _dm設計書.T030_FillBy(_ds設計書) Then
                ' The ordering by parent number and then by line makes lstMeisai follow the order
                ' of the hierarchy.
                Dim lst = _ds設計書.T090.Where(Function(c) c.L004_区分 = 1 AndAlso Not c.IsL010_設計書NoNull).OrderBy(Function(a) a.L002_親No).ThenBy(Function(b) b.L003_行)
                For Each l In lst.ToList()
                    Dim l0 = l
                    ' T090 entries whose document number has no T030 row are silently skipped.
                    Dim drs As DataSet_Sekkeisyo.T030Row = _ds設計書.T030.Where(Function(c) c.L000_設計書No = l0.L010_設計書No).FirstOrDefault
                    If Not drs Is Nothing Then
                        Dim mei As New Row_T030_設計書
                        mei.ID = drs.L000_設計書No
                        mei.HyoujyunUser = "0"
                        ' The nullable columns are checked first, because reading a null
                        ' typed-DataSet column throws.
                        If Not drs.IsA021_工事名1Null Then
                            mei.Name = drs.A021_工事名1
                        End If
                        If Not drs.IsD016_更新日Null Then
                            mei.更新日 = drs.D016_更新日
                        End If
                        mei.T030_L013_ﾘﾝｸ設計書ID = drs.L013_リンク設計書ID
                        If Not drs.IsM014_リンク設計書pathNull Then
                            mei.T030_M014_リンク設計書path = drs.M014_リンク設計書path
                        End If

                        mei.Kaisou_HyoujyunUser = "0"
                        ' The item is attached under the T090 node given by its count, parent and
                        ' line numbers.
                        mei.Kaisou_ID = l0.L001_カウントNo
                        mei.Kaisou_ParentID = l0.L002_親No
                        mei.Kaisou_Order = l0.L003_行
                        lstMeisai.Add(mei)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The message is written to both the event log and the file log. The early return
            ' means the previous lstKaisou stays in place.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        '階層を適用
        Me.lstKaisou = lstKaisou
        Return True
    End Function


    Public Overrides Function addlstMeisai(parentID As String) As Boolean
        Return True
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String

    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean

    End Function

    Friend Overrides Function UpdateDB_階層() As Boolean
        Return _dm設計書.T090_Update(_ds設計書)
    End Function
End Class
