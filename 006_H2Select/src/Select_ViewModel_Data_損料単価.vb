' Builds the hierarchy tree and the detail list for the 損料単価 selection screen, both from the
' shared _ds_Hyoujyun dataset. getItemsSource reads level-0 rows of T126, trims them by reference
' date and by the user's hierarchy settings, and stores the ordered root nodes in lstKaisou.
' 明細_Fillとテキスト保存 turns every T124 row into a detail model and writes each one to the caller's text
' stream. An Application.Current.Properties flag decides whether T126 must be filled from the
' database first. Every failure is logged to the event log and file log and reported as False.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Model
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_Data_損料単価
    Inherits Select_ViewModel_Base
    ''' <summary>
    ''' Key in Application.Current.Properties whose Boolean value says whether T126 has already been
    ''' filled; while it is False, getItemsSource fills T126 before querying.
    ''' </summary>
    Private Const T126Fill_Meisai = "T126Fill_Meisai"
    Public Property selected発注者マスター As row_HaccyuusyaMaster

    Public Sub New()
        MyBase.New()
        ' Names the T124 detail model for the base class.
        _検索対象_明細_ModelName = "T124_損料単価_明細"
    End Sub

    Public Overrides Function addlstMeisai(parentID As String) As Boolean
    End Function

    Protected Overrides Function createMeisai() As Row_Select_Base
    End Function

    Public Overrides Function getItemRow(ID As String) As Row_Select_Base
        Return Nothing
    End Function

    Public Overrides Function getItemsSource() As Boolean
        Try
            Dim m_lstKaisou As List(Of TreeView_Model)
            ' Once lstKaisou is set, later calls return at once and keep the cached tree.
            If Not Me.lstKaisou Is Nothing Then Return True

            '2022/11/26 ; T126の全データがテーブルに読み込まれているかどうか(新規時の0階層データがあるかどうか)をAppPropertiesに記録する
            If Application.Current.Properties.Contains(T126Fill_Meisai) = False Then
                ' The key is added only when it is absent, so a value already stored for it is
                ' kept.
                Application.Current.Properties.Add(T126Fill_Meisai, False)
            End If
            Dim mdmH = New DataManager_Hyoujyun(CS_Hyoujyun)
            '表示画面の階層情報をMasterから取得する
            m_lstKaisou = New List(Of TreeView_Model)
            ' Tree rows come only from 設計書No 0.
            Dim query_tree = From a In _ds_Hyoujyun.T126
                             Where (a.L000_設計書No = 0)
            ' With no reference date there is no date-range filter; after a fill, the query is
            ' replaced by every row now in T126.
            If 歩掛年月日 = Nothing Then
                'もし引数の明細選択処理がFALSEのままなら、新規なのでT126を読み込む(設計書管理マスターのT126_設計仕様書テーブル)
                If Application.Current.Properties(T126Fill_Meisai) = False Then 'T004_設計書管理当初(Appプロパティ)
                    '2022/10/26 : 過剰なFillを止める
                    If mdmH.T126_FillBy_L000_L004(_ds_Hyoujyun, 0, 0, False) = False Then Return False
                    query_tree = _ds_Hyoujyun.T126
                End If
            Else
                ' A row matches when its start month is on or before the reference date and its
                ' end is on or after it, both ends included.
                query_tree = From a As DataSet_Hyoujyun.T126Row In query_tree
                             Where (a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                If Application.Current.Properties(T126Fill_Meisai) = False Then
                    '2022/10/26 : 過剰なFillを止める
                    If mdmH.T126_FillBy_L000_L004(_ds_Hyoujyun, 0, 0, False) = False Then Return False
                    query_tree = From a As DataSet_Hyoujyun.T126Row In _ds_Hyoujyun.T126
                                 Where (a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                End If
            End If
            ' Only rows with L004 = 0 are tree rows.
            query_tree = From a In query_tree
                         Where a.L004_0階層1明細 = 0

            ' The parent-7 and standard-level filtering runs only when the priority parameter is
            ' non-empty.
            If Not String.IsNullOrEmpty(Me._ユーザー階層優先順_パラメータセンター) Then
                '選択された階層情報に則して表示 : 県単価の階層区分で選択されたもの
                '    そのほか表示された表示階層 : 標準設定されている階層区分のもの
                '    表示されている県単価階層の分 + 標準設定されている階層区分のもの
                Dim dicKenHyoujikaisou As List(Of String)
                ' Starts from the displayed 県単価 hierarchy names and then adds the standard level-1
                ' names.
                If _dic表示県単価階層.Count < 1 Then
                    dicKenHyoujikaisou = New List(Of String)
                Else
                    dicKenHyoujikaisou = _dic表示県単価階層.Keys.ToList
                End If

                Dim dic標準 = get標準階層()
                If Not dic標準 Is Nothing Then
                    dicKenHyoujikaisou.AddRange(From a In dic標準
                                                Where a.レベル = 1
                                                Select a.階層名)
                    Dim lst標準2 = From a In dic標準
                                   Where a.レベル = 2
                                   Select a.階層名
                    ' Rows under parent 7 must have a name in the combined list. Rows under other
                    ' parents are all kept when there are no standard level-2 names; otherwise
                    ' they are kept only when their name is one of those level-2 names.
                    If lst標準2.Count < 1 Then
                        query_tree = From a In query_tree
                                     Where (Not a.IsM010_階層名Null AndAlso (a.L002_親No = 7 AndAlso dicKenHyoujikaisou.Contains(a.M010_階層名))) Or (Not a.L002_親No = 7)
                    Else
                        query_tree = From a In query_tree
                                     Where (Not a.IsM010_階層名Null AndAlso (a.L002_親No = 7 AndAlso dicKenHyoujikaisou.Contains(a.M010_階層名))) Or (a.L002_親No <> 7 AndAlso Not a.IsM010_階層名Null AndAlso lst標準2.Contains(a.M010_階層名))
                    End If
                End If
            End If

            ' Rows without a hierarchy name are dropped before any node is built.
            Dim work = From a In query_tree
                       Where Not a.IsM010_階層名Null
                       Select New TreeView_Model("0",
                                           a.L001_カウントNo,
                                           a.L002_親No,
                                           a.L003_行,
                                           0,
                                           False,
                                           a.M010_階層名,
                                           a)
            ' Only nodes whose parent is 7 become roots.
            Dim workModel = From a In work
                            Where CDbl(a._ParentID) = 7

            Dim wlst = workModel.OrderBy(Function(a) a._Line)
            ' Each root is rebuilt with the complete named-row list, the same list for every root.
            Dim allworkModel = From a In wlst
                               Select New TreeView_Model("0", a._ID, a._ParentID, a._Line, a._Level, a._Expand, a._Text, a._Item, work.ToList)

            Dim lstWork = allworkModel.ToList

            ' Example: if _dic表示県単価階層 is {"A":2, "B":1} and the roots are A, C, B, their orders
            ' are 2, 99999, 1, so the result is B, A, C. Ties at 99999 keep their _Line order
            ' because LINQ ordering is stable.
            If lstWork.Count > 0 Then
                '選択された階層情報に則して表示 : 県単価の階層区分で選択されたもの
                '    そのほか表示された表示階層 : 標準設定されている階層区分のもの
                For Each z In lstWork
                    If _dic表示県単価階層.ContainsKey(z._Text) Then
                        z.order = _dic表示県単価階層(z._Text)
                    Else
                        z.order = 99999
                    End If
                Next
                m_lstKaisou = (From a In lstWork
                               Order By a.order).ToList
            End If
            ' When no roots match, lstKaisou is set to an empty list, not Nothing, so the early
            ' return also skips later calls.
            lstKaisou = m_lstKaisou

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Friend Overrides Function getItemsSource_Meisai() As Boolean
        Try
            ' Any exception from the text-based build is logged here and becomes False.
            getItemsSource_Meisai_テキスト対応版()
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String,
        Kaisou_HyoujyunUser As String) As String
    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of TreeView_Model)) As Boolean
    End Function

    Protected Overrides Function 明細_Fillとテキスト保存(ByRef sw As IO.StreamWriter,
        ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model),
        ByRef dic階層All As Dictionary(Of String, Integer)) As Boolean
        Try
            Dim mdmH = New DataManager_Hyoujyun(CS_Hyoujyun)
            ' T124 is filled only when it is empty, so rows that are already loaded are reused.
            If _ds_Hyoujyun.T124.Count < 1 Then
                mdmH.T124_Fill(_ds_Hyoujyun)
            End If

            Dim vmk = New ViewModel_マスター検索_損料単価
            Dim vmKensaku = New ViewModel_Kensaku
            Dim cSkStringData = New SkClasses.Common.SkStringMath.SkStringData

            ' Row counter that starts at 0 and is passed to every line write.
            Dim intQ行No = 0

            For Each row As DataSet_Hyoujyun.T124Row _
                In _ds_Hyoujyun.T124
                Dim workModel = vmk.DataSetRow_To_KensakuTaisyoMeisai_Model(row)
                ' pdfコード is taken from the "コード" parameter in M900.
                workModel.pdfコード = cSkStringData.PrmGet(workModel.M900, "コード")
                ' Each model goes both into the caller's list and into the text file, in T124 row
                ' order.
                lst_検索対象明細_Model.Add(workModel)
                vmKensaku.テキストファイル_行書出し(sw, workModel,
                          "H", dic階層All, intQ行No)

            Next

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
