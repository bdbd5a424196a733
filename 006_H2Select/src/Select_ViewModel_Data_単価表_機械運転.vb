' Builds a tree of hierarchy nodes and a list of detail models for design document 1, using the
' shared standard dataset _ds_Hyoujyun. getItemsSource reads T156, keeps the level-0 rows that are
' valid on 歩掛年月日, and narrows them by the user's priority hierarchy and the standard hierarchy. It
' then stores the children of node 7 in lstKaisou, ordered by _dic表示県単価階層. 明細_Fillとテキスト保存 turns
' each T154 row of the same document into a search-detail model, collects it and writes it as a
' text line. Failures are logged and returned as False rather than thrown.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Model.Collections
Public Class Select_ViewModel_Data_単価表_機械運転
    Inherits Select_ViewModel_Base

#Region "Model"
    Public Property selected発注者マスター As row_HaccyuusyaMaster   '選択された発注者マスターRow
#End Region

#Region "変数"
    Public Property _dicprm As Dictionary(Of String, Object)
#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' Points the base-class search target at the T154 detail model, the same table that
        ' 明細_Fillとテキスト保存 reads.
        _検索対象_明細_ModelName = "T154_単価表_機械運転_明細"
    End Sub
#End Region

#Region "メソッド"
    ''' <summary>
    ''' Key of an application-wide property. When its value compares equal to False, T156 is filled
    ''' from the database before filtering.
    ''' </summary>
    Private Const T156Fill_Meisai_機械運転 As String = "T156Fill_Meisai_機械運転"
    Public Overrides Function addlstMeisai(parentID As String) As Boolean

    End Function

    Protected Overrides Function createMeisai() As Row_Select_Base

    End Function

    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing

    End Function

    Public Overrides Function getItemsSource() As Boolean
        Try
            ' Acts as a cache: once lstKaisou is set, later calls return True without rereading,
            ' so a changed 歩掛年月日 has no effect until lstKaisou is cleared.
            If lstKaisou IsNot Nothing Then Return True

            Dim dataMgr_hyoujyun As New DataManager_Hyoujyun(CS_Hyoujyun)
            Dim lstTvModel_Kaisou As New List(Of TreeView_Model)
            Dim rows = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 1)
            If 歩掛年月日 = Nothing Then
                '指定無し
                If Application.Current.Properties(T156Fill_Meisai_機械運転) = False Then
                    If Not dataMgr_hyoujyun.T156_FillBy_L000_L004(_ds_Hyoujyun, 1, 0, False) Then Return False
                    rows = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 1)
                End If
            Else
                ' Keeps rows whose validity period contains 歩掛年月日, inclusive at both ends; the
                ' same filter is reapplied after a fill.
                rows = rows.Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                If Application.Current.Properties(T156Fill_Meisai_機械運転) = False Then
                    If Not dataMgr_hyoujyun.T156_FillBy_L000_L004(_ds_Hyoujyun, 1, 0, False) Then Return False
                    rows = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 1).Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                End If
            End If
            ' Only hierarchy rows (L004 = 0) go into the tree; detail rows are left out.
            rows = rows.Where(Function(a) a.L004_0階層1明細 = 0)

            ' With no user priority parameter, every level-0 row passes through unfiltered.
            If Not String.IsNullOrEmpty(_ユーザー階層優先順_パラメータセンター) Then
                '各ユーザー優先階層Listをセット
                set_dicユーザー階層優先度("B", Nothing, rows)

                Dim lstユーザー優先階層 As List(Of String)
                If _dic表示県単価階層.Count < 1 Then
                    lstユーザー優先階層 = New List(Of String)
                Else
                    lstユーザー優先階層 = _dic表示県単価階層.Keys.ToList   '表示県単価階層に明細があるかないかだけではなく、必ず表示したい項目もある。
                End If

                Dim lst標準階層 = get標準階層()
                If lst標準階層 IsNot Nothing Then
                    Dim 標準階層_2 As IEnumerable(Of String)
                    lstユーザー優先階層.AddRange(lst標準階層.Where(Function(a) a.レベル = 1).Select(Function(a) a.階層名))
                    標準階層_2 = lst標準階層.Where(Function(a) a.レベル = 2).Select(Function(a) a.階層名)

                    ' Children of node 7 survive only if their name is in the user list (the
                    ' prefecture-table keys plus the standard level-1 names). When the standard
                    ' has no level-2 names, all other rows survive; otherwise they survive only if
                    ' their name is a level-2 name.
                    If 標準階層_2.Count < 1 Then
                        rows = rows.Where(Function(a) (Not a.IsM010_階層名Null AndAlso (a.L002_親No = 7 AndAlso lstユーザー優先階層.Contains(a.M010_階層名))) Or Not (a.L002_親No = 7))   'データ本体にもあったという指定を追加
                    Else
                        rows = rows.Where(Function(a) (Not a.IsM010_階層名Null AndAlso (a.L002_親No = 7 AndAlso lstユーザー優先階層.Contains(a.M010_階層名))) Or (a.L002_親No <> 7 AndAlso Not a.IsM010_階層名Null AndAlso 標準階層_2.Contains(a.M010_階層名)))   'データ本体にもあったという指定を追加
                    End If
                End If
            End If

            ' Rows without a hierarchy name are dropped; each remaining row becomes a node keyed
            ' by L001, with parent L002 and line L003.
            Dim TreeViewModel_排他_シンプル =
                From a In rows
                Where Not a.IsM010_階層名Null
                Select New TreeView_Model("0", a.L001_カウントNo, a.L002_親No, a.L003_行, 0, False, a.M010_階層名, a)

            ' Top-level nodes are the children of node 7, sorted by line, and each is rebuilt with
            ' the whole node list passed in.
            Dim lstTvModel_Kaisou_排他_仮 = (
                From a In TreeViewModel_排他_シンプル
                Where a._ParentID = 7
                Order By a._Line).Select(Function(a) New TreeView_Model("0", a._ID, a._ParentID, a._Line, a._Level, a._Expand, a._Text, a._Item, TreeViewModel_排他_シンプル.ToList)).ToList
            ' Names found in _dic表示県単価階層 take their mapped order and all others get 99999. For
            ' example, with {"X":2}, X sorts ahead of every unlisted node, and the unlisted nodes
            ' keep their line order because Order By is stable.
            If lstTvModel_Kaisou_排他_仮.Count > 0 Then
                For Each item1 In lstTvModel_Kaisou_排他_仮
                    If _dic表示県単価階層.ContainsKey(item1._Text) Then
                        item1.order = _dic表示県単価階層(item1._Text)
                    Else
                        item1.order = 99999
                    End If
                Next

                lstTvModel_Kaisou =
                    (From a In lstTvModel_Kaisou_排他_仮
                     Order By a.order).ToList
            End If
            ' If no child of node 7 survives, lstKaisou becomes an empty list rather than Nothing,
            ' so the cache check above still prevents reloads.
            lstKaisou = lstTvModel_Kaisou

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Friend Overrides Function getItemsSource_Meisai() As Boolean
        Try
            ' Any exception from the base text routine is swallowed and reported only as False.
            getItemsSource_Meisai_テキスト対応版()
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String

    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean

    End Function

    Protected Overrides Function 明細_Fillとテキスト保存(ByRef sw As StreamWriter, ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model), ByRef dic階層All As Dictionary(Of String, Integer)) As Boolean
        Try
            Dim IO_dataMgr_hyoujyun As New DataManager_Hyoujyun(CS_Hyoujyun)
            ' T154 is filled only when it is empty, so rows that are already loaded are reused.
            If _ds_Hyoujyun.T154.Count < 1 Then
                IO_dataMgr_hyoujyun.T154_FillBy_L000(_ds_Hyoujyun, 1, False)
            End If

            Dim m_ViewModel As New ViewModel_マスター検索_単価表_機械運転
            Dim m_vmKensaku As New ViewModel_Kensaku
            Dim SkStringData = New SkStringMath.SkStringData          'カスタムカラー文字列

            Dim Line As Integer = 0
            For Each dr As DataSet_Hyoujyun.T154Row In _ds_Hyoujyun.T154.Where(Function(c) c.L000_設計書No = 1)
                Dim DataRow_To_KensakuTaisyoMeisai_Model_return = m_ViewModel.DataSetRow_To_KensakuTaisyoMeisai_Model(dr)
                ' pdfコード is taken from the "コード" parameter stored in the row's M900 string.
                DataRow_To_KensakuTaisyoMeisai_Model_return.pdfコード = SkStringData.PrmGet(DataRow_To_KensakuTaisyoMeisai_Model_return.M900, "コード")

                lst_検索対象明細_Model.Add(DataRow_To_KensakuTaisyoMeisai_Model_return)
                ' Each row is written with the "J" marker and the shared hierarchy dictionary. If
                ' an exception occurs, the rows added so far remain in lst_検索対象明細_Model.
                m_vmKensaku.テキストファイル_行書出し(sw, DataRow_To_KensakuTaisyoMeisai_Model_return, "J", dic階層All, Line) 'テキストファイル_行書出し
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region
End Class
