' Backs the basic unit price (基礎単価) selection window. It builds the hierarchy tree from T116
' hierarchy rows of the standard dataset, optionally narrowed by the 歩掛年月日 validity window and by
' parameter-center hierarchy names, and adds detail rows under a chosen node from the cached
' search-target list in application properties. Detail rows are also written to a search text file
' from T116 and, in one program mode, from the user T216 table. They can also be loaded as
' structures or exported as an AI price information file. A separate routine rebuilds each T216
' row's M900 parameter string from T214, T114 and T210 lookups, dumps the rows to CSV and then
' updates the database row by row.
Imports System.IO
Imports System.Text
Imports System.Windows
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model.Collections

''' <summary>
''' Overrides the tree, detail and text-save hooks of Select_ViewModel_Base; the hooks this screen
''' does not use return Nothing.
''' </summary>
Public Class Select_ViewModel_Data_基礎単価
    Inherits Select_ViewModel_Base

    Protected _dsSekkeisyo As DataSet_Sekkeisyo
    ''' <summary>
    ''' Read from application properties with TryCast, so it is Nothing if the key is absent or
    ''' holds another type; get標準階層 then fails on its T330 access and falls into its catch, which
    ''' returns an empty list.
    ''' </summary>
    Dim _dsGakusyu As DataSet_Gakusyu = TryCast(Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Dim _dmGakusyu As New DataManager_Gakusyu(Global_Variable.CS_Gakusyu)

    Friend _dsKisotanka As New DataSet_Hyoujyun_KisoTanka
    Friend _ds_User_KisoTanka As New DataSet_User_KisoTanka
    Public _TankaName As Row_TankaName
    Dim _Global_Variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)

    Protected _intDataSet_Sekkeisyo_No As Integer

    ''' <summary>
    ''' Key of the application-properties flag that getItemsSource registers as False when absent
    ''' and checks before filling all T116 rows under parent number 7.
    ''' </summary>
    Const T116Fill_Meisai As String = "T116Fill_Meisai"

    Public Property T031_単価詳細設定_基礎01_20 As New Dictionary(Of Integer, String)
    Public Property T031_単価詳細設定_損料01_10 As New Dictionary(Of Integer, String)
    Public Property selected発注者マスター As row_HaccyuusyaMaster
    ''' <summary>
    ''' 単価選択処理で選択された単価の適用年月日
    ''' </summary>
    ''' <returns></returns>
    Public Property selected単価適用日 As Integer
    '選択された発注者マスターから取得した単価選択地区_ID
    Public Property selected単価地区_ID As String

    ''' <summary>
    ''' Besides the title, sets the model name that addlstMeisai uses as the application-properties
    ''' key for the cached search-target list, and in AI test mode also sets the AI price file name.
    ''' </summary>
    Public Sub New()

        WindowTitle = "基礎単価選択"
        _検索対象_明細_ModelName = "T116_基礎単価_明細"
        Autofit0Colmn = False

        If Global_Variable.IsAiTest Then
            _AI用単価情報ファイル名 = "基礎単価_AI用"
        End If
    End Sub

    ''' <summary>
    ''' Stores the design document number and sets the title, but assigns neither _検索対象_明細_ModelName
    ''' nor the AI file name, unlike the default constructor.
    ''' </summary>
    Public Sub New(ByVal intDataSet_Sekkeisyo_No As Integer)
        _intDataSet_Sekkeisyo_No = intDataSet_Sekkeisyo_No
        WindowTitle = "基礎単価選択"
        Autofit0Colmn = False
    End Sub

    ''' <summary>
    ''' Single-row lookup by ID is not provided for this screen; every call yields Nothing.
    ''' </summary>
    Public Overloads Overrides Function getItemRow(ByVal ID As String) As Row_Select_Base
        Return Nothing
    End Function

    ''' <summary>
    ''' 回想TreeViewの各ノードを構築する
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function getItemsSource() As Boolean
        Try
            ' The tree is built once: while lstKaisou holds nodes, later calls return True without
            ' querying again.
            If lstKaisou IsNot Nothing Then
                Return True
            End If

            '未登録の場合はFalseで登録する
            If Not Application.Current.Properties.Contains(T116Fill_Meisai) Then
                ' Registering the flag first guarantees the key exists when it is read in the If
                ' checks below.
                Application.Current.Properties.Add(T116Fill_Meisai, False)
            End If

            Dim _dm_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)


            ' Starting set is the design document 0 rows already in _ds_Hyoujyun; the query is
            ' deferred, so it is evaluated only when the tree model enumerates it.
            Dim lstT116 As IEnumerable(Of DataSet_Hyoujyun.T116Row) = From c In _ds_Hyoujyun.T116 Where c.L000_設計書No = 0


            If 歩掛年月日 = Nothing Then       '歩掛年月日はViewModel_Baseで宣言されており、通常Nothing値、除雪単価選択画面では雪冬期タブのUserControl表示時に初期化 
                If Application.Current.Properties(T116Fill_Meisai) = False Then        '未読込の場合
                    ' With no date filter and the flag still False, every row under parent 7 is
                    ' filled, and the start set becomes the whole T116 table without the design
                    ' number 0 condition; a failed fill ends the call with False.
                    If _dm_Hyoujyun.T116_FillBy_L000_L002_L004(_ds_Hyoujyun, 0, 7, 0, False) = False Then   '親No=7の下位（標準）データを全取得
                        Return False
                    End If
                    lstT116 = _ds_Hyoujyun.T116
                End If
            Else
                '歩掛年月日によるフィルター機能から呼ばれた場合
                '運用開始年月が[D000_運用開始年月]と[D001_有効終了年月]の間にあるデータだけを処理する。
                lstT116 = lstT116.Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)

                If Application.Current.Properties(T116Fill_Meisai) = False Then 'フィルター機能での初回読込時 
                    If _dm_Hyoujyun.T116_FillBy_L000_L002_L004(_ds_Hyoujyun, 0, 7, 0, False) = False Then   '親No=7の下位（標準）データを全取得
                        Return False
                    End If
                    ' After the first fill the same date window is applied to the whole T116
                    ' table, again without the design number 0 condition.
                    lstT116 = _ds_Hyoujyun.T116.Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                End If
            End If
            '階層行のみに絞り込む

            lstT116 = lstT116.Where(Function(a) a.L004_0階層1明細 = 0)
            Dim RootTreeViewModel As Select_TreeViewModel_基礎単価

            ' An empty parameter string skips all name filtering, so the tree shows every
            ' hierarchy row that survived the date stage.
            If Me._ユーザー階層優先順_パラメータセンター <> "" Then          'ユーザー階層優先順が設定してある場合（パラメータデータチェックはIndexを生成した時に済んでいる）

                set_dicユーザー階層優先度("D", lstT116, Nothing)       'lstT116の中のM010_階層名_機械運転明細50Byte以内 :_dicユーザー階層優先度(Key)との突き合わせ用Dictonaryに登録

                '基礎単価の場合のみ「親マスタ」も同様に絞り込む。
                '「親マスタ」には「優先順位」が未設定なので、名称を直接設定する。

                Dim 名称定義 As List(Of String)
                ' Allowed parent-master names start from the keys of _dic表示県単価階層 when it has any,
                ' otherwise from an empty list; the level-1 names from get標準階層 are appended in
                ' both cases.
                If _dic表示県単価階層.Count < 1 Then
                    名称定義 = New List(Of String)
                Else
                    名称定義 = _dic表示県単価階層.Keys.ToList          'ユーザー優先順位を見る。
                End If
                ' The get標準階層 in this class creates only level-1 entries and returns an empty list
                ' rather than Nothing on error, so the level-2 set below is empty and the first
                ' filter applies.
                Dim lst標準階層 As List(Of 階層区分) = get標準階層()
                If lst標準階層 IsNot Nothing Then
                    '親マスタ区分に属している名称を登録
                    名称定義.AddRange((From a In lst標準階層
                                       Where a.レベル = 1
                                       Select a.階層名))


                    '標準マスタ区分
                    Dim 標準対象区分 As IEnumerable(Of String) = (From a In lst標準階層
                                                               Where a.レベル = 2
                                                               Select a.階層名)
                    ' Rows under parent 7 stay only if their name is non-null and in 名称定義; rows
                    ' under other parents pass unchanged. For example, with 名称定義 = {A}, a parent-7
                    ' row named A stays, one named B or with a null name is dropped, and a row
                    ' under parent 12 stays. If 名称定義 is empty, every parent-7 row is dropped.
                    If 標準対象区分.Count < 1 Then          '標準マスタ区分がない場合
                        '親マスタ区分の絞り込み
                        lstT116 = lstT116.Where(Function(a) (Not a.IsM010_階層名_機械運転明細50Byte以内Null AndAlso (a.L002_親No = 7 AndAlso 名称定義.Contains(a.M010_階層名_機械運転明細50Byte以内))) Or Not (a.L002_親No = 7))
                    Else
                        '標準マスタとの同一階層名を絞り込む。選択対象（親マスタ）は全て
                        lstT116 = lstT116.Where(Function(a) (Not a.IsM010_階層名_機械運転明細50Byte以内Null AndAlso (a.L002_親No = 7 AndAlso 名称定義.Contains(a.M010_階層名_機械運転明細50Byte以内))) Or (a.L002_親No <> 7 AndAlso Not a.IsM010_階層名_機械運転明細50Byte以内Null AndAlso 標準対象区分.Contains(a.M010_階層名_機械運転明細50Byte以内)))
                    End If
                End If
            End If
            ' The root model is kept in _RootTreeViewModel for set階層選択初期値, and its children become
            ' lstKaisou, which is also the built-once marker tested at the top.
            RootTreeViewModel = New Select_TreeViewModel_基礎単価(lstT116, True)
            _RootTreeViewModel = RootTreeViewModel
            lstKaisou = RootTreeViewModel.Children.ToList
            Return True
        Catch ex As Exception
            ' Any exception is logged to both the event log and the file log as a warning and
            ' reported as False; lstKaisou stays unset, so the next call tries again.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' ルートノードを初期選択済みにする
    ''' </summary>
    Public Overrides Sub set階層選択初期値()
        Try
            ' Does nothing before getItemsSource has built the tree, and leaves an already checked
            ' root untouched.
            If _RootTreeViewModel IsNot Nothing Then
                If _RootTreeViewModel.IsCheckBoxSelected = False Then
                    _RootTreeViewModel.IsCheckBoxSelected = True
                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' 明細Listを作成する
    ''' </summary>
    ''' <returns></returns>
    Friend Overrides Function getItemsSource_Meisai() As Boolean
        Try
            ' The result of the text-file variant is not inspected; only an exception makes this
            ' return False.
            getItemsSource_Meisai_テキスト対応版()
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 選択された回想に属する明細Listを作成する
    ''' 既にlstMeisaiに登録されていて再読み込みしなくても良い場合は何もしない
    ''' 既にlstMeisaiに登録されている場合でも、配合設計画面等から来た場合には
    ''' 再読み込みしなけばならない場合がある。
    ''' </summary>
    ''' <param name="parentID"></param>
    ''' <returns></returns>
    Public Overrides Function addlstMeisai(ByVal parentID As String) As Boolean
        Try
            Dim _dm_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            ' Details are loaded once per parent: if lstMeisai already holds any row whose
            ' Kaisou_ParentID equals parentID, nothing is added, so a node's rows are not
            ' duplicated.
            If (From a In lstMeisai
                Where a.Kaisou_ParentID = parentID).Count < 1 Then     '明細Listに指定されたパラメータの親に属する明細が登録されていない場合
                ' A missing or mistyped cache entry makes TryCast yield Nothing, and the query
                ' then throws, which the catch turns into False. Matching entries need L002 equal
                ' to parentID and a non-blank A010.
                Dim mdlKensaku = From a In TryCast(Application.Current.Properties(_検索対象_明細_ModelName), List(Of 検索対象))
                                 Where a.L002 = parentID And Not String.IsNullOrWhiteSpace(a.A010)

                Dim vm_Kensaku As New ViewModel_マスター検索_基礎単価
                For Each mdl In mdlKensaku
                    ' DirectCast throws if the converter returns another row type; the loop then
                    ' ends with False, and rows already added remain in lstMeisai.
                    lstMeisai.Add(DirectCast(vm_Kensaku.KensakuTaisyoMeisai_Model_To_Row_Select_検索結果(mdl), Row_Select_検索結果_基礎単価))
                Next
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 回想データから親Noを返す（基礎単価では使用しない）
    ''' </summary>
    ''' <param name="KaisouID"></param>
    ''' <param name="Kaisou_HyoujyunUser"></param>
    ''' <returns></returns>
    Public Overrides Function getKaisou_ParentID(ByVal KaisouID As String, ByVal Kaisou_HyoujyunUser As String) As String
        Return Nothing
    End Function


    Protected Overrides Function createMeisai() As Row_Select_Base
        ' No detail row is created here; callers receive Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' 基礎単価のTreeViewより表示状態を保存する場合
    ''' </summary>
    ''' <param name="lstTvModel"></param>
    ''' <returns></returns>
    Public Overrides Function 表示状態の保存(ByVal lstTvModel As List(Of TreeView_Model)) As Boolean
        ' Nothing is saved; Nothing converts to False for the Boolean result.
        Return Nothing


    End Function

    Friend Overrides Function get標準階層() As List(Of 階層区分)

        Try
            Dim lst階層区分 As New List(Of 階層区分)
            ' The parameter-center settings are consulted only when a startup standard hierarchy
            ' is specified; otherwise, or if nothing matches, the T116 fallback below is used.
            If _起動時標準階層指定 <> "" Then
                Dim lst_data As New List(Of 階層区分)
                ' Reads the value of the INI-form parameter center setting from T330 rows with
                ' 領域区分 2 and a non-null value; the first match, or Nothing, becomes the hierarchy
                ' information string.
                Dim rowaT330 = From c In _dsGakusyu.T330
                               Where c.L000_領域区分 = 2 And c.A000_Form = "INI" And c.A001_KeyName = "パラメータセンタ設定" And Not (c.IsM010_値Null)
                               Select c.M010_値
                Dim str階層情報 As String = rowaT330.FirstOrDefault

                Dim g As New ViewModel_パラメータセンタ設定一覧
                Dim T170_value As String = ""
                Dim rows As Row_Settei_Base
                ' With no stored string, the settings are loaded for an empty level and the list
                ' is read from the 基礎単価検索設定 group; otherwise Get設定値 extracts it from the stored
                ' string. A missing setting leaves T170_value empty.
                If str階層情報 Is Nothing OrElse String.IsNullOrEmpty(str階層情報) Then
                    str階層情報 = ""
                    g.Loadパラメータセンタ設定_設定レベル別(str階層情報, "")

                    rows = g.ViewModel_基礎単価検索設定.Get設定("基本単価階層区分毎の階層名リスト")
                    If rows IsNot Nothing Then
                        T170_value = rows.設定値
                    End If
                Else
                    g.Get設定値(str階層情報, "検索機能設定", "基本単価階層区分毎の階層名リスト", T170_value, "")
                End If
                ' Items are split on "[項目]", and each item is read as "区分[階層]name[;]name". For
                ' example, "X[階層]A[;]B[項目]Y[階層]C" yields (X,A), (X,B) and (Y,C), all at level 1.
                ' Items without exactly one "[階層]" and empty names are skipped.
                Dim stes() As String = Split(T170_value, "[項目]")
                For Each ste As String In stes
                    Dim st() As String = Split(ste, "[階層]")
                    If st.Length = 2 Then
                        Dim 区分 As String = st(0)
                        Dim 階層 As String() = Split(st(1), "[;]")
                        For Each 名称 As String In 階層
                            If Not String.IsNullOrEmpty(名称) Then
                                lst_data.Add(New 階層区分(区分, 名称, 1))
                            End If
                        Next
                    End If
                Next
                ' The startup value is a space-separated list of 区分 values matched exactly. For
                ' example, "X Z" keeps (X,A) and (X,B). When nothing matches, lst階層区分 stays empty
                ' and the fallback runs.
                Dim hoge() As String = _起動時標準階層指定.Split(" "c)
                Dim q = From a In lst_data
                        Where hoge.Contains(a.区分)
                If q.Count > 0 Then
                    lst階層区分 = q.ToList
                End If
            End If

            If lst階層区分.Count > 0 Then
                Return lst階層区分
            Else
                ' Fallback: parent-7 hierarchy rows from the standard dataset in application
                ' properties, excluding rows whose M900 contains "追加=data"; each name becomes a
                ' level-1 entry with an empty 区分.
                Dim dic = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun).T116
                Dim qr = From c In dic
                         Where c.L004_0階層1明細 = 0 AndAlso c.L002_親No = 7 AndAlso (c.IsM900_M_予備1Null OrElse Not c.M900_M_予備1.Contains("追加=data"))
                         Select c.M010_階層名_機械運転明細50Byte以内
                For Each st As String In qr.ToList
                    lst階層区分.Add(New 階層区分("", st, 1))
                Next
                Return lst階層区分
            End If

        Catch ex As Exception
            ' Errors are logged and an empty list is returned, so callers never receive Nothing
            ' from this path.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return New List(Of 階層区分)
        End Try
    End Function

    ''' <summary>
    ''' テキスト保存用の明細Fillと保存を行う(Select_ViewModel_Baseのオーバーライド)
    ''' </summary>
    ''' <param name="sw"></param>
    ''' <param name="lst_検索対象明細_Model"></param>
    ''' <param name="dic階層All">保存中に足りない回想を補うためのDictionary</param>
    ''' <returns></returns>
    Protected Overrides Function 明細_Fillとテキスト保存(ByRef sw As StreamWriter, ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model), ByRef dic階層All As Dictionary(Of String, Integer)) As Boolean
        Try
            '明細が未読込の場合のみFillする
            Dim _dm_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)

            ' Detail rows (L004 = 1) of design document 0 are filled only when none are loaded
            ' yet, so repeated saves reuse the rows already in the dataset.
            If (From a In _ds_Hyoujyun.T116
                Where a.L000_設計書No = 0 And a.L004_0階層1明細 = 1).Count < 1 Then
                _dm_Hyoujyun.T116_FillBy_L000_L004(_ds_Hyoujyun, 0, 1, False)    '明細データセット
            End If

            Dim vm_Marster As New ViewModel_マスター検索_基礎単価
            Dim vmKensaku As New ViewModel_Kensaku
            Dim ss As New SkStringData
            ' The same counter and the caller's dic階層All are passed to every row write in both the
            ' standard and the user loops.
            Dim intKaisouCount As Integer = 0
            For Each r In From a In _ds_Hyoujyun.T116 Where a.L000_設計書No = 0 And a.L004_0階層1明細 = 1
                ' Each row becomes a search model whose pdfコード is the "コード" parameter of its M900
                ' string. The model is added to the caller's list and written as a text line with
                ' master class "D".
                Dim mdlKensaku As KensakuTaisyoMeisai_Model = vm_Marster.DataSetRow_To_KensakuTaisyoMeisai_Model(r)
                mdlKensaku.pdfコード = ss.PrmGet(mdlKensaku.M900, "コード")
                lst_検索対象明細_Model.Add(mdlKensaku)
                vmKensaku.テキストファイル_行書出し(sw, mdlKensaku, "D", dic階層All, intKaisouCount)
            Next

            ' Only in the program mode that EH判定 accepts for this check are user T216 detail rows
            ' appended after the standard ones, in the same way and with the same counter.
            If (New H2Classes.Model.H2Classes_Classes.プログラムモード判定).EH判定(Global_Protect.ProKubu, "ピラミッドⅢ") Then
                Dim dm_User As New DataManager_User(Global_Variable.CS_User)
                ' As with T116, user detail rows are filled only when none of design document 0
                ' are present.
                If (From a In _ds_User.T216
                    Where a.L000_設計書No = 0 And a.L004_0階層1明細 = 1).Count < 1 Then
                    dm_User.T216_Fill(_ds_User, False)
                End If
                For Each r In From a In _ds_User.T216 Where a.L000_設計書No = 0 And a.L004_0階層1明細 = 1
                    Dim mdlKensaku As KensakuTaisyoMeisai_Model = vm_Marster.DataSetRow_To_KensakuTaisyoMeisai_Model(r)
                    mdlKensaku.pdfコード = ss.PrmGet(mdlKensaku.M900, "コード")
                    lst_検索対象明細_Model.Add(mdlKensaku)
                    vmKensaku.テキストファイル_行書出し(sw, mdlKensaku, "D", dic階層All, intKaisouCount)
                Next
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 基礎単価T216を更新するプログラム
    ''' </summary>
    ''' <returns></returns>
    Public Function HK_基礎単価_T216更新() As Boolean
        Try
            Dim ss As New SkStringData
            Dim _dm_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            Dim _dm_Hyoujyun_KisoTanka As New DataManager_Hyoujyun(Global_Variable.CS_User_KisoTanka)
            ' This fixed switch-over date decides which T114 and T214 rows are treated as valid
            ' below.
            Dim date標準基礎単価切り替え日 As Date = CDate("2018/04/01")

            Dim _dm_User As New DataManager_User(Global_Variable.CS_User)
            ' T216 is filled only if it has no design-0 detail rows; T214 is always refilled.
            If (From a In _ds_User.T216
                Where a.L000_設計書No = 0 And a.L004_0階層1明細 = 1).Count < 1 Then
                _dm_User.T216_Fill(_ds_User, False)
            End If
            ' One failed T214 fill is retried once; a second failure reaches the outer handler and
            ' the method returns False.
            Try
                _dm_User.T214_Fill(_ds_User, True)
            Catch ex As Exception
                _dm_User.T214_Fill(_ds_User, True)
            End Try

            _dm_Hyoujyun.T114_Fill(_ds_Hyoujyun)

            ' Maps a count number to its index in lstT216 for design-0 rows whose 区分 and 標準ユーザー
            ' are blank, so parent numbers can be resolved to rows.
            Dim intDicT216 As New Dictionary(Of Integer, Integer)           'key=カウントNo, value=rowNo

            ' Indexes into the date-filtered lstT214 for rows whose count ID starts with "DZ",
            ' keyed by standard ID.
            Dim stand標準基礎単価IDDic As New Dictionary(Of String, Integer)      'Key=基礎単価標準ID value=rowNo
            ' Indexes into the date-filtered lstT214 for rows whose count ID starts with "D0",
            ' keyed by count ID.
            Dim user基礎単価CountIDDic As New Dictionary(Of String, Integer)      'Key=基礎単価CountID value=rowNo
            ' Indexes into the date-filtered lstT114_標準単価, keyed by standard ID.
            Dim user_基礎単価標準IDDic As New Dictionary(Of String, Integer)      'Key=基礎単価標準ID value=rowNo


            ' Filled by T210_取得 with code-to-code pairs; a duplicate code in the source table
            ' throws there and aborts the run with False.
            Dim newstrCodeDic As New Dictionary(Of String, String)     'Key=基礎単価ID　value=新しい基礎単価ID

            Dim lstT214 As List(Of DataSet_User.T214Row) = _ds_User.T214.ToList
            Dim lstT216 As List(Of DataSet_User.T216Row) = _ds_User.T216.ToList
            Dim lstT210_User As List(Of DataSet_User_KisoTanka.T210Row) = _ds_User_KisoTanka.T210.ToList
            Dim lstT114_標準単価 As List(Of DataSet_Hyoujyun.T114Row) = _ds_Hyoujyun.T114.ToList

            Dim strディレクトリ名 As String = "C:\CT_EH\ﾕｰｻﾞｰ\東H3104地区ﾕｰｻﾞｰ.mdb"
            Dim strGyousyu As String = "T210_201904_0000050"
            T210_取得(strディレクトリ名, strGyousyu, newstrCodeDic)     'T210から基礎単価コード対応表取得

            '切り替え日時点で有効な行に絞り込む
            lstT114_標準単価 = (From a In lstT114_標準単価
                            Where date標準基礎単価切り替え日 >= a.D000_運用開始年月 AndAlso Not date標準基礎単価切り替え日 > a.D001_有効終了年月).ToList

            ' Dictionary.Add throws on a duplicate standard ID, so the filtered T114 rows must
            ' have unique IDs; the same holds for the two T214 indexes below.
            For i = 0 To lstT114_標準単価.Count - 1             '基礎単価Stand用
                user_基礎単価標準IDDic.Add(lstT114_標準単価(i).A004_基礎単価標準ID, i)
            Next
            lstT214 = (From a In lstT214
                       Where date標準基礎単価切り替え日 >= a.D000_運用開始年月 AndAlso Not date標準基礎単価切り替え日 > a.D001_有効終了年月).ToList

            For i = 0 To lstT214.Count - 1                  '基礎単価Key用
                If lstT214(i).A000_基礎単価カウントID.StartsWith("DZ") Then
                    stand標準基礎単価IDDic.Add(lstT214(i).A004_基礎単価標準ID, i)
                End If
            Next
            For i = 0 To lstT214.Count - 1                  '基礎単価Key用
                If lstT214(i).A000_基礎単価カウントID.StartsWith("D0") Then
                    user基礎単価CountIDDic.Add(lstT214(i).A000_基礎単価カウントID, i)
                End If
            Next

            For i = 0 To lstT216.Count - 1
                ' Null 区分 and 標準ユーザー are replaced by empty strings in the rows themselves, and
                ' these values are later written to the CSV.
                If lstT216(i).IsA006_区分Null Then lstT216(i).A006_区分 = ""
                If lstT216(i).IsA007_標準ユーザーNull Then lstT216(i).A007_標準ユーザー = ""
                If lstT216(i).L000_設計書No = 0 AndAlso String.IsNullOrWhiteSpace(lstT216(i).A006_区分) AndAlso String.IsNullOrWhiteSpace(lstT216(i).A007_標準ユーザー) Then
                    ' A duplicate count number among the qualifying rows throws here and ends the
                    ' run with False.
                    intDicT216.Add(lstT216(i).L001_カウントNo, i)
                End If
            Next
            Dim intCount As Integer = 0
            Dim vmKensaku As New ViewModel_Kensaku
            Dim row_Select_検索キーワード As New Row_Select_検索キーワード
            For Each mdlT216 In lstT216
                intCount += 1

                ' Only design-0 detail rows whose parent number is indexed get a new M900; all
                ' other rows keep their values but are still written back below.
                If mdlT216.L000_設計書No = 0 AndAlso mdlT216.L004_0階層1明細 = 1 Then
                    If intDicT216.ContainsKey(mdlT216.L002_親No) Then
                        Dim parentmodelT216 As DataSet_User.T216Row = lstT216(intDicT216(mdlT216.L002_親No))
                        Dim str階層文字列 As String = ""
                        ' The path is built from the parent's own parent upward, so the direct
                        ' parent's name is not part of str階層文字列.
                        T216_親検索(parentmodelT216.L002_親No, str階層文字列, intDicT216, lstT216)
                        If mdlT216.IsM900_M_予備1Null Then mdlT216.M900_M_予備1 = ""
                        mdlT216.M900_M_予備1 = ss.PrmSet(mdlT216.M900_M_予備1, "階層=" & str階層文字列)
                        Dim str名称_規格 As String = ""
                        Dim str単位 As String = ""
                        Dim str旧基礎単価ID As String = ""
                        ' Lookup order is the "DZ" T214 row first, then the standard T114 row. If
                        ' neither matches, name, spec and unit stay empty but are still written
                        ' into M900.
                        If stand標準基礎単価IDDic.ContainsKey(mdlT216.A010_基礎単価ID) Then  '基礎単価Key用のKey検索
                            With lstT214(stand標準基礎単価IDDic(mdlT216.A010_基礎単価ID))
                                If .IsA011_名称Null Then .A011_名称 = ""
                                If .IsA012_規格Null Then .A012_規格 = ""
                                If .IsA014_単位Null Then .A014_単位 = ""
                                ' Name and spec are keyword-converted and joined with "[:]"; for
                                ' example, name N and spec S give "N'[:]S'", where each primed
                                ' value is the converted form.
                                str名称_規格 = ss.KeywordHenkanToWord(.A011_名称) & "[:]" & ss.KeywordHenkanToWord(.A012_規格)
                                str単位 = ss.KeywordHenkanToWord(.A014_単位)
                                ' When the T210 map gives a different code for this ID, that code
                                ' is appended, separated by a space, unless the text already
                                ' contains it.
                                If newstrCodeDic.ContainsKey(mdlT216.A010_基礎単価ID) AndAlso Not mdlT216.IsA010_基礎単価IDNull AndAlso mdlT216.A010_基礎単価ID <> newstrCodeDic(mdlT216.A010_基礎単価ID) Then
                                    If Not String.IsNullOrWhiteSpace(str旧基礎単価ID) Then
                                        str旧基礎単価ID &= " "
                                    End If
                                    If Not str旧基礎単価ID.Contains(newstrCodeDic(mdlT216.A010_基礎単価ID)) Then
                                        str旧基礎単価ID &= newstrCodeDic(mdlT216.A010_基礎単価ID)
                                    End If
                                End If
                                row_Select_検索キーワード.マスター区分 = "D"
                                ' M010 is overwritten with the equivalent-search keyword derived
                                ' from the name/spec text for master class "D".
                                mdlT216.M010_階層名_機械運転明細50Byte以内 = vmKensaku.set同等検索キーワード(str名称_規格, row_Select_検索キーワード)
                            End With
                        ElseIf user_基礎単価標準IDDic.ContainsKey(mdlT216.A010_基礎単価ID) Then          '基礎単価Stand用のKey検索
                            With lstT114_標準単価(user_基礎単価標準IDDic(mdlT216.A010_基礎単価ID))
                                If .IsA011_名称Null Then .A011_名称 = ""
                                If .IsA012_規格Null Then .A012_規格 = ""
                                If .IsA014_単位Null Then .A014_単位 = ""
                                str名称_規格 = ss.KeywordHenkanToWord(.A011_名称) & "[:]" & ss.KeywordHenkanToWord(.A012_規格)
                                str単位 = ss.KeywordHenkanToWord(.A014_単位)
                                ' In the T114 branch, the "D0" T214 row with the same count ID
                                ' supplies its standard ID as an old code when it differs from the
                                ' row's ID.
                                If user基礎単価CountIDDic.ContainsKey(.A000_基礎単価カウントID) AndAlso
                                   Not .IsA004_基礎単価標準IDNull AndAlso
                                   mdlT216.A010_基礎単価ID <> lstT214(user基礎単価CountIDDic(.A000_基礎単価カウントID)).A004_基礎単価標準ID Then
                                    str旧基礎単価ID = lstT214(user基礎単価CountIDDic(.A000_基礎単価カウントID)).A004_基礎単価標準ID
                                End If
                                ' The mapped T210 code is then appended. For example, an old ID P
                                ' and a mapped Q give "P Q". The check is a substring test, so a
                                ' code contained in earlier text is not added again.
                                If Not mdlT216.IsA010_基礎単価IDNull AndAlso newstrCodeDic.ContainsKey(mdlT216.A010_基礎単価ID) AndAlso newstrCodeDic(mdlT216.A010_基礎単価ID) <> mdlT216.A010_基礎単価ID Then
                                    If Not String.IsNullOrWhiteSpace(str旧基礎単価ID) Then
                                        str旧基礎単価ID &= " "
                                    End If
                                    If Not str旧基礎単価ID.Contains(newstrCodeDic(mdlT216.A010_基礎単価ID)) Then
                                        str旧基礎単価ID &= newstrCodeDic(mdlT216.A010_基礎単価ID)
                                    End If
                                End If
                                row_Select_検索キーワード.マスター区分 = "D"
                                mdlT216.M010_階層名_機械運転明細50Byte以内 = vmKensaku.set同等検索キーワード(str名称_規格, row_Select_検索キーワード)
                            End With
                        End If

                        ' M900 ends up carrying 階層, 名称_規格 and 単位 for every processed row, and コード
                        ' only when old codes were collected.
                        mdlT216.M900_M_予備1 = ss.PrmSet(mdlT216.M900_M_予備1, "階層=" & str階層文字列)

                        mdlT216.M900_M_予備1 = ss.PrmSet(mdlT216.M900_M_予備1, "名称_規格=" & str名称_規格)
                        mdlT216.M900_M_予備1 = ss.PrmSet(mdlT216.M900_M_予備1, "単位=" & str単位)
                        If Not String.IsNullOrWhiteSpace(str旧基礎単価ID) Then
                            mdlT216.M900_M_予備1 = ss.PrmSet(mdlT216.M900_M_予備1, "コード=" & str旧基礎単価ID)
                        End If
                    End If
                    ' Progress is traced for each processed detail row as total count and current
                    ' position.
                    Trace.WriteLine(lstT216.Count & " ： " & intCount)
                End If
            Next
            'Update開始
            ConvertDataTableToCsv(lstT216, "C:\work\T216.txt")

            Dim dbconn As New System.Data.OleDb.OleDbConnection
            Dim dbcom As New System.Data.OleDb.OleDbCommand
            ' A single connection and command from the user data manager are reused for all
            ' updates.
            dbconn.ConnectionString = _dm_User._strConnectionString
            dbcom.Connection = dbconn
            dbconn.Open()
            intCount = 0
            For Each mdlT216 In lstT216
                intCount += 1
                Dim objM900値 As Object = DBNull.Value

                Dim int設計書No As Integer = mdlT216.L000_設計書No
                Dim int親No As Integer = mdlT216.L001_カウントNo
                Dim d運用開始年月 As Date = mdlT216.D000_運用開始年月
                Dim d有効終了年月 As Date = mdlT216.D001_有効終了年月
                Dim ValuesStr As String = ""
                If mdlT216.IsB000_制御Null Then
                    ValuesStr = "0,"
                Else
                    ValuesStr = CStr(mdlT216.B000_制御) & ","
                End If
                ValuesStr &= CStr(mdlT216.L000_設計書No) & ","
                ValuesStr &= CStr(mdlT216.L001_カウントNo) & ","
                ValuesStr &= CStr(mdlT216.D000_運用開始年月) & ","
                ValuesStr &= CStr(mdlT216.D001_有効終了年月) & ","
                If mdlT216.IsM900_M_予備1Null Then
                    ValuesStr &= "null"
                    objM900値 = DBNull.Value
                Else
                    ValuesStr &= "'" & ss.skReplace(mdlT216.M900_M_予備1, "'", "’") & "'"
                    ' Single quotes in M900 are replaced with full-width ones before storing; a
                    ' null M900 is written as DBNull.
                    objM900値 = ss.skReplace(mdlT216.M900_M_予備1, "'", "’")
                End If
                ' OLE DB binds ? placeholders by position, not name, so the Add order below must
                ' stay M900, L000, L001, D000, D001. Rows are identified by design number, count
                ' number (held in int親No) and the two validity dates.
                Dim str開発登録更新 As String = "UPDATE T216 " _
                                     & "Set T216.M900 = ? " _
                                      & " WHERE(((T216.L000) = ?" _
                                            & ") And ((T216.L001) = ?" _
                                            & ") And ((T216.D000) = ?" _
                                            & ") And ((T216.D001) = ?));"
                dbcom.CommandText = str開発登録更新
                dbcom.Parameters.Clear()
                dbcom.Parameters.Add("@M900", System.Data.OleDb.OleDbType.VarWChar).Value = objM900値
                dbcom.Parameters.Add("@L000", System.Data.OleDb.OleDbType.Integer).Value = int設計書No
                dbcom.Parameters.Add("@L001", System.Data.OleDb.OleDbType.Integer).Value = int親No
                dbcom.Parameters.Add("@D000", System.Data.OleDb.OleDbType.Date).Value = d運用開始年月
                dbcom.Parameters.Add("@D001", System.Data.OleDb.OleDbType.Date).Value = d有効終了年月
                ' Each row issues its own UPDATE, and the first failure ends the loop through the
                ' outer handler.
                dbcom.ExecuteNonQuery()
                Trace.WriteLine("Update:" & lstT216.Count & " ： " & intCount)
            Next
            dbconn.Close()

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks up the parent chain, prefixing each ancestor's keyword-converted name and a comma. For
    ''' example, with grandparent G under root R: the first call finds G and gives "G", the next
    ''' finds R and gives "R,G", and the walk stops at R's parent, which is not in dicT216. The
    ''' chain must reach a number missing from dicT216 for the recursion to end.
    ''' </summary>
    Private Sub T216_親検索(intL002_親No As Integer, ByRef str階層文字列 As String, dicT216 As Dictionary(Of Integer, Integer), lstT216 As List(Of DataSet_User.T216Row))

        Try
            Dim ss As New SkStringData
            If dicT216.ContainsKey(intL002_親No) Then
                Dim r As DataSet_User.T216Row = lstT216(dicT216(intL002_親No))
                Dim str階層名_区切り As String = ""
                If Not String.IsNullOrWhiteSpace(str階層文字列) Then
                    str階層名_区切り = ","
                End If
                str階層文字列 = ss.KeywordHenkanToWord(r.M010_階層名_機械運転明細50Byte以内) & str階層名_区切り & str階層文字列
                T216_親検索(r.L002_親No, str階層文字列, dicT216, lstT216)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' The error is logged and rethrown so the calling update aborts instead of writing a
            ' partial path.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole named table through the ACE OLE DB provider with a Jet workgroup file;
    ''' DataAdapter.Fill opens and closes the connection itself.
    ''' </summary>
    Private Sub T210_取得(ByVal strPath As String, ByVal strTableName As String,
                          ByRef dicT210 As Dictionary(Of String, String))

        Try
            Dim T210 As New DataTable()
            Dim conn As New System.Data.OleDb.OleDbConnection()
            Dim dc As New System.Data.OleDb.OleDbCommand()
            Dim da As New System.Data.OleDb.OleDbDataAdapter()
            Dim ds As New DataSet()
            Dim str開発登録検索 As String = "SELECT * FROM " & strTableName

            conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" &
                      "Data Source=" & strPath & ";" &
                    "Password=<password>;User ID=CTﾕｰｻﾞｰ;" &      'Jetユーザー名とパスワード
                    "Jet OLEDB:System database=C:\H2\GI_VB6\bin\Release\CTsys.mdw;" &   'Jetユーザー読込ファイル
                    "Jet OLEDB:Database Password=<database password>"
            dc.Connection = conn
            dc.CommandText = str開発登録検索
            da.SelectCommand = dc
            da.Fill(T210)
            For t210Index As Integer = 0 To T210.Rows.Count - 1     '明細マスタのあてはめ開始
                ' Column 2 becomes the key and column 4 the value. Rows where either is null or
                ' blank are skipped, and a duplicate key throws and is rethrown after logging.
                If Not Information.IsDBNull(T210.Rows(t210Index).Item(4)) AndAlso
                   Not String.IsNullOrWhiteSpace(CStr(T210.Rows(t210Index).Item(4))) AndAlso
                   Not Information.IsDBNull(T210.Rows(t210Index).Item(2)) AndAlso
                   Not String.IsNullOrWhiteSpace(CStr(T210.Rows(t210Index).Item(2))) Then
                    dicT210.Add(CStr(T210.Rows(t210Index).Item(2)), CStr(T210.Rows(t210Index).Item(4)))
                End If
            Next

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the rows in the header's column order, converting each value with CStr and quoting it
    ''' when needed. A null column writes only a comma, and a null M900 writes nothing, so every
    ''' line ends after its last field.
    ''' </summary>
    Public Sub ConvertDataTableToCsv(ByVal lstT216 As List(Of DataSet_User.T216Row), csvPath As String)
        'データセットをＣＳＶファイルを変換する関数
        Try

            'ファイル書き込み用の文字コード（ここでは日本語コードSHIFT-JISを利用）
            Dim binaryEncoding As Encoding = Encoding.GetEncoding("Shift_JIS") 'ここに書き込みたい文字コードを書く

            '第2引数がTrueだと追記、Falseだと新規作成,第3引数が文字コード
            Dim sw As New StreamWriter(csvPath, False, binaryEncoding)
            Dim a As New SkFile.SkFile
            '全入力列のヘッダー行を書く
            sw.Write("B000,L000,L001,D000,D001,L002,L003,L004,A006,A007,A008,A010,M010,M900" & vbCrLf)

            For Each row As DataSet_User.T216Row In lstT216
                If row.IsB000_制御Null Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.B000_制御), ","))
                End If
                sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.L000_設計書No), ","))
                sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.L001_カウントNo), ","))
                sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.D000_運用開始年月), ","))
                sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.D001_有効終了年月), ","))

                If row.IsL002_親NoNull Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.L002_親No), ","))
                End If
                If row.IsL003_行Null Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.L003_行), ","))
                End If
                If row.IsL004_0階層1明細Null Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.L004_0階層1明細), ","))
                End If
                If row.IsA006_区分Null Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.A006_区分), ","))
                End If

                If row.IsA007_標準ユーザーNull Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.A007_標準ユーザー), ","))
                End If
                If row.IsA008_TypeNull Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.A008_Type), ","))
                End If
                If row.IsA010_基礎単価IDNull Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.A010_基礎単価ID), ","))
                End If
                If row.IsM010_階層名_機械運転明細50Byte以内Null Then
                    sw.Write(",")
                Else
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.M010_階層名_機械運転明細50Byte以内), ","))
                End If
                If Not row.IsM900_M_予備1Null Then
                    sw.Write(a.EncloseDoubleQuotesIfNeed(CStr(row.M900_M_予備1), ""))
                End If
                sw.Write(vbCrLf)
            Next

            'ファイルを閉じる
            sw.Close()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Loads design-0 detail rows (L004 = 1) as structures straight into the caller's list. A False
    ''' from the data manager only shows a message box, and the method still returns True.
    ''' </summary>
    Protected Overrides Function 明細_FillとStructureセット(ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model_Structure)) As Boolean
        Try
            Dim _dm_Hyoujyun As New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
            If _dm_Hyoujyun.T116_接続型_Structure_L000_L004(0, 1, lst_検索対象明細_Model) = False Then
                MessageBox.Show("False")
            End If
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' AI用単価情報ファイルを生成する
    ''' </summary>
    ''' <param name="aiFilePath">生成ファイルパス</param>
    Protected Overrides Sub CreateAI用単価情報(aiFilePath As String)

        ' A Nothing path writes no file.
        If IsNothing(aiFilePath) Then
            Return
        End If

        Dim ai As New Data_AI用単価情報

        ' The file is created or overwritten in Shift_JIS with the header written first. If the
        ' query returns no tables, Return leaves a header-only file, and Using still disposes both
        ' the dataset and the writer.
        Using sw As New StreamWriter(aiFilePath, False, Encoding.GetEncoding("shift_jis"))

            'ヘッダ生成
            Dim header As String = ai.GenerateHeader()
            sw.WriteLine(header)

            'DB読込み
            Using ds As DataSet = (New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)).T114_T116_Fill_処分費()

                If ds.Tables.Count = 0 Then
                    Return
                End If

                Dim dt As DataTable = ds.Tables(0)
                ' One Data_AI用単価情報 instance is reused: each row is loaded into it with SetData
                ' before its record line is generated, so the two calls must stay in that order.
                For Each dr As DataRow In dt.Rows

                    'データセット
                    ai.SetData(dr)

                    'レコード生成
                    Dim record As String = ai.GenerateRecord()
                    sw.WriteLine(record)
                Next
            End Using
            sw.Close()
        End Using

    End Sub

End Class
