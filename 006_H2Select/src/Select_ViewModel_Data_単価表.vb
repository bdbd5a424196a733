' Builds the data for a unit-price-table selection screen from the standard dataset's T156 rows
' and, in one program mode, the user dataset's T256 rows. getItemsSource filters T156 hierarchy
' rows into a tree and caches it in lstKaisou. After that, set階層選択初期値 can tick the root, and
' addlstMeisai lists the detail rows under a chosen parent. 明細_Fillとテキスト保存 writes every detail row
' to a text writer. HK_単価表_T256更新 rebuilds each user detail row's M900 parameter string from the
' T254 and T154 tables, then saves it through T256_親検索 and ConvertDataTableToCsv. Most failures
' are logged and returned as False.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Model.Collections

Public Class Select_ViewModel_Data_単価表
    Inherits Select_ViewModel_Base


    'ユーザー単価表のFillの判定 'FHO16
    Private Const T156Fill_Meisai = "T156Fill_Meisai"

    Public Property selected発注者マスター As H2Classes.Model.row_HaccyuusyaMaster

    Public Property _dicprm As Dictionary(Of String, Object)

    Public Sub New()
        ' Stores the detail model name in the inherited field when the object is created, before
        ' any data method runs.
        _検索対象_明細_ModelName = "T156_単価表_明細"
    End Sub

    'Select_ViewModel_Baseを抽象クラスに変更するため空実装
    Protected Overrides Function createMeisai() As Row_Select_Base
    End Function

    Public Overrides Function getItemRow(ID As String) As Row_Select_Base

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns True at once if the tree is already cached. Otherwise it narrows T156 to design
    ''' number 0, optionally to the date, then to hierarchy rows and allowed hierarchy names, and
    ''' builds the tree from what remains; a failed fill or any exception gives False.
    ''' </summary>
    Overrides Function getItemsSource() As Boolean
        Try

            ' The cached list is reused as is, so a rebuilt tree needs lstKaisou reset to Nothing
            ' first.
            If lstKaisou IsNot Nothing Then
                Return True
            End If

            ' Ensures the flag exists with False so the Item reads in both branches below find a
            ' value.
            If Not System.Windows.Application.Current.Properties.Contains(T156Fill_Meisai) Then
                System.Windows.Application.Current.Properties.Add(T156Fill_Meisai, False)
            End If

            Dim dm = New DataManager_Hyoujyun(CS_Hyoujyun)
            Dim tree As New List(Of TreeView_Model)
            ' Deferred query; it is rebuilt after a fill so it runs against the refreshed table.
            Dim cmp2 = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 0)

            '日付指定
            If 歩掛年月日 = Nothing Then
                ' With no date given, only the design-number condition applies; the fill is called
                ' with 0, 7, 0 and False.
                If System.Windows.Application.Current.Properties.Item(T156Fill_Meisai) = False Then
                    'ユーザー単価表 'FHO16
                    If dm.T156_FillBy_L000_L002_L004(_ds_Hyoujyun, 0, 7, 0, False) = False Then Return False

                    ' After the fill, the query is rebuilt with the 設計書No = 0 condition set above.
                    cmp2 = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 0)
                End If
            Else
                ' Keeps rows whose operating range includes 歩掛年月日, with both ends inclusive.
                cmp2 = cmp2.Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)

                If System.Windows.Application.Current.Properties.Item(T156Fill_Meisai) = False Then

                    'ユーザー単価表 'FHO16
                    If dm.T156_FillBy_L000_L002_L004(_ds_Hyoujyun, 0, 7, 0, False) = False Then Return False

                    ' The date condition has to be applied again because the query is rebuilt from
                    ' the refilled table.
                    cmp2 = _ds_Hyoujyun.T156.Where(Function(c) c.L000_設計書No = 0).Where(Function(a) a.D000_運用開始年月 <= 歩掛年月日 And a.D001_有効終了年月 >= 歩掛年月日)
                End If
            End If

            ' Only hierarchy rows (value 0) enter the tree; detail rows are listed separately by
            ' addlstMeisai.
            cmp2 = cmp2.Where(Function(a) a.L004_0階層1明細 = 0)


            ' ユーザー階層優先順.. 2022.3.7
            If _ユーザー階層優先順_パラメータセンター <> Nothing Then
                ' Runs before _dic表示県単価階層 is read below, where its keys become the allowed
                ' hierarchy names.
                Call set_dicユーザー階層優先度("B", Nothing, cmp2)
                Dim lstユーザー階層 As List(Of String)
                ' An empty dictionary still yields a list for AddRange. Otherwise the keys are
                ' copied, so adding names never touches the dictionary.
                If _dic表示県単価階層.Count < 1 Then
                    lstユーザー階層 = New List(Of String)
                Else
                    lstユーザー階層 = _dic表示県単価階層.Keys.ToList

                End If
                Dim 標準階層 = get標準階層()
                ' get標準階層 returns Nothing when it fails; in that case the hierarchy-name filter is
                ' skipped and the date-filtered rows go to the tree unchanged.
                If 標準階層 Is Nothing Then GoTo L0
                Dim 標準階層名 As IEnumerable(Of String)
                Dim 表示階層名 As IEnumerable(Of String)

                表示階層名 = 標準階層.Where(Function(a) a.レベル = 1).Select(Function(a) a.階層名)
                ' Level-1 standard names are allowed alongside the user's names.
                lstユーザー階層.AddRange(表示階層名)

                標準階層名 = 標準階層.Where(Function(a) a.レベル = 2).Select(Function(a) a.階層名)

                ' This class's get標準階層 creates only level-1 entries, so the level-2 list is empty
                ' here and the first filter is used.
                If 標準階層名.Count < 1 Then
                    ' Rows under parent 7 stay only with a non-null name in the list; rows with
                    ' any other parent always stay. Example: a parent-7 row named "X" that is not
                    ' listed is dropped, while a row with parent 3 is kept.
                    cmp2 = cmp2.Where(Function(a) (a.IsM010_階層名Null = False AndAlso (a.L002_親No = 7 AndAlso lstユーザー階層.Contains(a.M010_階層名))) Or Not a.L002_親No = 7)
                Else
                    ' AndAlso binds tighter than Or, so parent-7 rows need a listed user name, and
                    ' other rows need a non-null name found in the level-2 list.
                    cmp2 = cmp2.Where(Function(a) (a.IsM010_階層名Null = False) AndAlso (a.L002_親No = 7 AndAlso lstユーザー階層.Contains(a.M010_階層名)) Or (a.L002_親No <> 7 AndAlso a.IsM010_階層名Null = False AndAlso 標準階層名.Contains(a.M010_階層名)))
                End If

            End If
L0:

            ' The filtered query becomes the tree model; its root is kept for set階層選択初期値.
            Dim tvm As New Select_TreeViewModel_単価表(cmp2, True)
            _RootTreeViewModel = tvm


            tree = tvm.Children.ToList()

            ' These children are the cached result checked at the top of this method.
            lstKaisou = tree

            Return True
        Catch ex As Exception
            ' Each method here logs the message to the event log and the file log, then reports
            ' failure.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 2020.1.20 ルート検索結果のチェックボックスをオンにする
    ''' </summary>
    Public Overrides Sub set階層選択初期値()
        ' Nothing happens before getItemsSource has built the root, so the call order matters.
        If _RootTreeViewModel IsNot Nothing Then
            If Not _RootTreeViewModel.IsCheckBoxSelected Then
                _RootTreeViewModel.IsCheckBoxSelected = True
            End If
        End If
    End Sub

    Friend Overrides Function getItemsSource_Meisai() As Boolean
        Try

            ' Any exception from the text-based detail load is turned into False here.
            getItemsSource_Meisai_テキスト対応版()

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Appends one search-result row to lstMeisai for each T156 row under parentID. The list is not
    ''' cleared first, so repeated calls add rows again.
    ''' </summary>
    Public Overrides Function addlstMeisai(parentID As String) As Boolean
        Try
            Dim dm = New DataManager_Hyoujyun(CS_Hyoujyun)
            Dim dsm = New SkClasses.Common.SkStringMath.SkStringData

            ' Rows without an ID or an M900 parameter string are skipped, so the name and unit
            ' lookups below always have a source.
            Dim caRowArray = _ds_Hyoujyun.T156.Where(Function(c) c.L002_親No = parentID And Not c.IsA010_単価表IDNull And Not c.IsM900_M_予備1Null)

            For Each row In caRowArray
                Dim rsb As New Row_Select_検索結果

                ' Every row built here is marked "0" in the hierarchy standard/user field.
                rsb.Kaisou_HyoujyunUser = "0"
                rsb.Kaisou_ID = row.L001_カウントNo
                rsb.Kaisou_ParentID = row.L002_親No
                rsb.Kaisou_Order = row.L003_行

                ' Null columns become a single space, not an empty string.
                If row.IsA006_区分Null Then
                    rsb.Kubun = " "
                Else
                    rsb.Kubun = row.A006_区分
                End If

                If row.IsA007_標準ユーザーNull Then
                    rsb.HyoujyunUser = " "
                Else
                    rsb.HyoujyunUser = row.A007_標準ユーザー
                End If

                If row.IsA008_TypeNull Then
                    rsb.Type = " "
                Else
                    rsb.Type = row.A008_Type
                End If

                rsb.ID = row.A010_単価表ID
                ' The name and spec are joined by the same "[:]" marker that HK_単価表_T256更新 writes;
                ' it becomes a line break here. For example, "A[:]B" becomes "A", CRLF, "B".
                rsb.Name = dsm.PrmGet(row.M900_M_予備1, "名称_規格").Replace("[:]", vbCrLf)
                rsb.単位 = dsm.PrmGet(row.M900_M_予備1, "単位")

                ' The row carries a reference to itself in obj.
                rsb.obj = rsb

                lstMeisai.Add(rsb)

            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    'FHO16
    Friend Overrides Function get標準階層() As List(Of 階層区分)
        ' Reads T156 from the dataset stored in application Properties under "dataset_hyoujyun",
        ' not from _ds_Hyoujyun. If that entry is missing, the TryCast yields Nothing, the access
        ' fails, and the method returns Nothing.
        Try
            Dim lst = New List(Of 階層区分)
            Dim dt = (TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)).T156 'FHO16

            ' 2020.10.1 検索対象条件に「追加＝data」を追加
            Dim cmp2 = dt.Where(Function(c) c.L004_0階層1明細 = 0 AndAlso c.L002_親No = 7 AndAlso (c.IsM900_M_予備1Null OrElse c.M900_M_予備1.Contains("追加=data") = False)).Select(Function(c) c.M010_階層名)
            ' Source rows are hierarchy rows under parent 7 whose M900 is null or lacks "追加=data".
            ' Each name becomes one level-1 entry, so repeated names give repeated entries.
            For Each kensaku In cmp2.ToList
                lst.Add(New 階層区分("", kensaku, 1))
            Next

            Return lst
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return Nothing
        End Try
    End Function

    Public Overrides Function getKaisou_ParentID(KaisouID As String, Kaisou_HyoujyunUser As String) As String

    End Function

    Public Overrides Function 表示状態の保存(lstTvModel As List(Of SkClasses.Model.Collections.TreeView_Model)) As Boolean

    End Function

    ''' <summary>
    ''' Loads T156 detail rows for design 0 and turns each into a search-target model. Each model
    ''' gets pdfコード from its コード parameter, is appended to the list and is written as one "B" line.
    ''' In one program mode the user T256 rows follow the standard rows.
    ''' </summary>
    Protected Overrides Function 明細_Fillとテキスト保存(ByRef sw As IO.StreamWriter, ByRef lst_検索対象明細_Model As List(Of KensakuTaisyoMeisai_Model), ByRef dic階層All As Dictionary(Of String, Integer)) As Boolean
        Try

            Dim dm = New DataManager_Hyoujyun(CS_Hyoujyun)

            '--- 先頭行取得
            With _ds_Hyoujyun.T156.Where(Function(a) a.L000_設計書No = 0 And a.L004_0階層1明細 = 1)
                ' The fill runs only when no matching rows are present, so later calls reuse
                ' loaded rows.
                If .Count < 1 Then
                    If dm.T156_FillBy_L000_L004(_ds_Hyoujyun, 0, 1, False) = False Then
                        Return False
                    End If
                End If
            End With


            Dim vm_単価表 = New ViewModel_マスター検索_単価表

            Dim kensaku As New ViewModel_Kensaku
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData

            Dim intcount As Integer = 0
            For Each row As DataSet_Hyoujyun.T156Row In _ds_Hyoujyun.T156.Where(Function(a) a.L000_設計書No = 0 And a.L004_0階層1明細 = 1)


                Dim mr = vm_単価表.DataSetRow_To_KensakuTaisyoMeisai_Model(row)
                ' The コード parameter exists only where HK_単価表_T256更新 found a standard code;
                ' otherwise PrmGet's result for a missing key is used.
                mr.pdfコード = sd.PrmGet(mr.M900, "コード")

                lst_検索対象明細_Model.Add(mr)

                ' Both loops pass the same writer, dictionary and intcount.
                kensaku.テキストファイル_行書出し(sw, mr, "B", dic階層All, intcount)

            Next

            ' User rows are added only when EH判定 returns True for the current program mode.
            If New H2Classes.Model.H2Classes_Classes.プログラムモード判定().EH判定(Global_Protect.ProKubu, "ピラミッドⅢ") Then
                Dim dm_user = New DataManager_User(CS_User)

                'ユーザー単価表
                With _ds_User.T256.Where(Function(a) a.L000_設計書No = 0 And a.L004_0階層1明細 = 1)
                    If .Count < 1 Then
                        ' As with T156, the user table is filled only when no design-0 detail rows
                        ' are loaded.
                        If dm_user.T256_Fill(_ds_User) = False Then
                            Return False
                        End If
                    End If
                End With

                For Each row As DataSet_User.T256Row In _ds_User.T256.Where(Function(a) a.L000_設計書No = 0 And a.L004_0階層1明細 = 1)

                    Dim mr = vm_単価表.DataSetRow_To_KensakuTaisyoMeisai_Model(row)
                    mr.pdfコード = sd.PrmGet(mr.M900, "コード")

                    lst_検索対象明細_Model.Add(mr)

                    kensaku.テキストファイル_行書出し(sw, mr, "B", dic階層All, intcount)

                Next
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the M900 parameters and M010 keyword of user detail rows whose parent is a
    ''' hierarchy node. It looks up name, spec, unit and codes in T254 and T154 rows valid at a
    ''' fixed reference date, then writes a text dump and saves T256. It returns False on a failed
    ''' save or any exception.
    ''' </summary>
    Public Function HK_単価表_T256更新() As Boolean
        Try

            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dm_h = New DataManager_Hyoujyun(CS_Hyoujyun)


            ' Only T154 and T254 rows whose operating range includes this day are indexed below.
            Dim day As Date = "2018/04/01"


            Dim dmu = New DataManager_User(CS_User)

            With _ds_User.T256.Where(Function(a) a.L000_設計書No = 0 And a.L004_0階層1明細 = 1)
                If .Count < 1 Then
                    dmu.T256_Fill(_ds_User, False)
                End If
            End With

            Try
                ' The retry in the Catch is not guarded, so a second failure ends the method
                ' through the outer handler with False.
                dmu.T254_Fill(_ds_User, True)
            Catch ex As Exception
                ' アクセスロック対応
                dmu.T254_Fill(_ds_User, True)
            End Try


            dm_h.T154_Fill(_ds_Hyoujyun)

            Dim PD_T256親No可変検索 As New Dictionary(Of Integer, Integer)
            Dim dic_標準 As New Dictionary(Of String, Integer)
            Dim dic_階層名 As New Dictionary(Of String, Integer)
            Dim dic_標準ID_T154 As New Dictionary(Of String, Integer)
            Dim dicT154_標準ID_String As New Dictionary(Of String, Integer)

            ' The dictionaries below store indexes into these lists, so the lists must stay in
            ' this order while they are used.
            Dim lst_T254 = _ds_User.T254.ToList
            Dim lst_T256 = _ds_User.T256.ToList
            Dim lst_T154 = _ds_Hyoujyun.T154.ToList

            '----------単価表検索表作成-----過去ユーザー単価表WAN.xls
            For i As Integer = 0 To lst_T154.Count - 1
                ' Indexes valid T154 rows by standard ID and by count ID. Add throws on a repeated
                ' key, so two valid rows with the same ID abort the whole update.
                If day >= lst_T154.Item(i).D000_運用開始年月 AndAlso day <= lst_T154.Item(i).D001_有効終了年月 Then
                    dic_標準ID_T154.Add(lst_T154.Item(i).A004_単価表標準ID, i)
                    dicT154_標準ID_String.Add(lst_T154.Item(i).A000_単価表カウントID, i)
                End If
            Next
            '----------単価表標準辞書完成-----------

            For i As Integer = 0 To lst_T254.Count - 1
                ' "BZ" rows are indexed by standard ID only.
                If lst_T254.Item(i).A000_単価表カウントID.StartsWith("BZ") AndAlso day >= lst_T254.Item(i).D000_運用開始年月 AndAlso day <= lst_T254.Item(i).D001_有効終了年月 Then
                    dic_標準.Add(lst_T254.Item(i).A004_単価表標準ID, i)
                End If
            Next
            For i As Integer = 0 To lst_T254.Count - 1
                ' "B0" rows go into both dictionaries. A "B0" row with the same standard ID as a
                ' "BZ" row makes Add throw.
                If lst_T254.Item(i).A000_単価表カウントID.StartsWith("B0") AndAlso day >= lst_T254.Item(i).D000_運用開始年月 AndAlso day <= lst_T254.Item(i).D001_有効終了年月 Then
                    dic_階層名.Add(lst_T254.Item(i).A000_単価表カウントID, i)
                    dic_標準.Add(lst_T254.Item(i).A004_単価表標準ID, i)
                End If
            Next


            For i As Integer = 0 To lst_T256.Count - 1
                ' Nulls become "" so the blank tests below work. These edits are also saved with
                ' the table.
                If lst_T256.Item(i).IsA006_区分Null Then
                    lst_T256.Item(i).A006_区分 = ""
                End If
                If lst_T256.Item(i).IsA007_標準ユーザーNull Then
                    lst_T256.Item(i).A007_標準ユーザー = ""
                End If

                ' Design-0 rows with blank 区分 and 標準ユーザー are treated as hierarchy nodes and keyed
                ' by count number for parent lookups.
                If lst_T256.Item(i).L000_設計書No = 0 AndAlso String.IsNullOrWhiteSpace(lst_T256.Item(i).A006_区分) AndAlso String.IsNullOrWhiteSpace(lst_T256.Item(i).A007_標準ユーザー) Then
                    PD_T256親No可変検索.Add(lst_T256.Item(i).L001_カウントNo, i)
                End If
            Next

            Dim count As Integer = 0
            Dim vm_kensaku As New ViewModel_Kensaku
            Dim keyword As New Row_Select_検索キーワード
            For Each row In lst_T256

                count += 1
                If row.L000_設計書No = 0 AndAlso row.L004_0階層1明細 = 1 Then

                    ' Only detail rows whose direct parent is such a node are rewritten; the
                    ' others are left as they are.
                    If PD_T256親No可変検索.ContainsKey(row.L002_親No) Then

                        '階層の親検索 2019.12.3

                        Dim R_T256 = lst_T256.Item(PD_T256親No可変検索.Item(row.L002_親No))
                        Dim str階層 As String = ""
                        ' The search starts from the parent's own parent, so the path omits the
                        ' direct parent. Example: A(1) is parent of B(2), and the detail's parent
                        ' is 2; the path becomes "A".
                        T256_親検索(R_T256.L002_親No, str階層, PD_T256親No可変検索, lst_T256)
                        If row.IsM900_M_予備1Null Then
                            row.M900_M_予備1 = ""
                        End If
                        row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "階層=" & str階層)

                        Dim str名称規格 As String = ""
                        Dim str単位 As String = ""
                        Dim str標準コード As String = ""


                        ' Lookups are tried in order. First, a T254 match whose count ID is also a
                        ' valid T154 row, using that T154 row. Second, a T254 match alone, using
                        ' the T254 row. Third, a direct T154 standard-ID match.
                        If dic_標準.ContainsKey(row.A010_単価表ID) AndAlso dicT154_標準ID_String.ContainsKey(lst_T254(dic_標準.Item(row.A010_単価表ID)).A000_単価表カウントID) Then
                            With lst_T154(dicT154_標準ID_String.Item(lst_T254(dic_標準.Item(row.A010_単価表ID)).A000_単価表カウントID))
                                If .IsA011_名称Null Then
                                    .A011_名称 = ""
                                End If
                                If .IsA012_規格Null Then
                                    .A012_規格 = ""
                                End If
                                If .IsA014_単位Null Then
                                    .A014_単位 = ""
                                End If
                                ' For a converted name N and spec S the value is "N[:]S", which
                                ' addlstMeisai later splits into two lines.
                                str名称規格 = sd.KeywordHenkanToWord(.A011_名称) & "[:]" & sd.KeywordHenkanToWord(.A012_規格)
                                str単位 = sd.KeywordHenkanToWord(.A014_単位)
                                row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "標準コード=" & .A004_単価表標準ID)

                                ' コード is set only when the T154 row's count ID is also a "B0" T254
                                ' row; the value is that T254 row's standard ID.
                                If dic_階層名.ContainsKey(.A000_単価表カウントID) Then
                                    If Not .IsA004_単価表標準IDNull Then
                                        str標準コード = lst_T254(dic_階層名.Item(.A000_単価表カウントID)).A004_単価表標準ID
                                    End If
                                End If
                                keyword.マスター区分 = "B"
                                ' M010 is replaced by the equivalent-search keyword built from
                                ' name and spec. The keyword object is reused for every row.
                                row.M010_階層名 = vm_kensaku.set同等検索キーワード(str名称規格, keyword)
                            End With
                        ElseIf dic_標準.ContainsKey(row.A010_単価表ID) Then
                            ' The T254-only path writes no 標準コード and no コード.
                            With lst_T254(dic_標準.Item(row.A010_単価表ID))
                                If .IsA011_名称Null Then
                                    .A011_名称 = ""
                                End If
                                If .IsA012_規格Null Then
                                    .A012_規格 = ""
                                End If
                                If .IsA014_単位Null Then
                                    .A014_単位 = ""
                                End If
                                str名称規格 = sd.KeywordHenkanToWord(.A011_名称) & "[:]" & sd.KeywordHenkanToWord(.A012_規格)
                                str単位 = sd.KeywordHenkanToWord(.A014_単位)
                                keyword.マスター区分 = "B"
                                row.M010_階層名 = vm_kensaku.set同等検索キーワード(str名称規格, keyword)
                            End With
                        ElseIf dic_標準ID_T154.ContainsKey(row.A010_単価表ID) Then

                            ' Same steps as the first branch, but the T154 row is found directly
                            ' by the row's ID.
                            With lst_T154(dic_標準ID_T154.Item(row.A010_単価表ID))
                                If .IsA011_名称Null Then
                                    .A011_名称 = ""
                                End If
                                If .IsA012_規格Null Then
                                    .A012_規格 = ""
                                End If
                                If .IsA014_単位Null Then
                                    .A014_単位 = ""
                                End If
                                str名称規格 = sd.KeywordHenkanToWord(.A011_名称) & "[:]" & sd.KeywordHenkanToWord(.A012_規格)
                                str単位 = sd.KeywordHenkanToWord(.A014_単位)
                                row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "標準コード=" & .A004_単価表標準ID)

                                If dic_階層名.ContainsKey(.A000_単価表カウントID) Then
                                    If Not .IsA004_単価表標準IDNull Then
                                        str標準コード = lst_T254(dic_階層名.Item(.A000_単価表カウントID)).A004_単価表標準ID
                                    End If
                                End If
                                keyword.マスター区分 = "B"
                                row.M010_階層名 = vm_kensaku.set同等検索キーワード(str名称規格, keyword)
                            End With
                        End If

                        ' When no lookup matched, 名称_規格 and 単位 are written with empty values.
                        row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "階層=" & str階層)
                        row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "名称_規格=" & str名称規格)
                        row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "単位=" & str単位)
                        ' コード is written only when a "B0" standard code was found above.
                        If Not String.IsNullOrWhiteSpace(str標準コード) Then
                            row.M900_M_予備1 = sd.PrmSet(row.M900_M_予備1, "コード=" & str標準コード)
                        End If

                    End If


                    ' Progress trace: total row count against the current position.
                    Trace.WriteLine(lst_T256.Count & " ： " & count)
                End If

            Next


            Dim skf As New SkClasses.Common.SkFile.SkFile

            ' Every listed T256 row is dumped to this fixed path before the save.
            ConvertDataTableToCsv(lst_T256, "C:\work\T256.txt")

            ' Changes are accepted only after a successful update; on failure they stay pending
            ' and False is returned.
            If dmu.T256_Update(_ds_User) Then
                _ds_User.T256.AcceptChanges()
            Else
                Return False
            End If


            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prepends each ancestor's converted name with a comma, then recurses through that ancestor's
    ''' parent, and stops at a parent that is not a hierarchy node. Example: C, then B, then A gives
    ''' "A,B,C".
    ''' </summary>
    Private Sub T256_親検索(intL002_親No As Integer, ByRef str階層文字列 As String, dicT256 As Dictionary(Of Integer, Integer), lstT256 As List(Of DataSet_User.T256Row))
        Try

            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            If dicT256.ContainsKey(intL002_親No) Then

                Dim row = lstT256.Item(dicT256.Item(intL002_親No))
                Dim strD As String = ""
                ' The comma is added only when text already exists, so the path never ends with a
                ' comma.
                If Not String.IsNullOrWhiteSpace(str階層文字列) Then
                    strD = ","
                End If
                str階層文字列 = sd.KeywordHenkanToWord(row.M010_階層名) & strD & str階層文字列


                T256_親検索(row.L002_親No, str階層文字列, dicT256, lstT256)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' The exception is rethrown after logging, so the caller's handler returns False.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes the rows as Shift_JIS text, overwriting the file, with a 14-column header. A null
    ''' field writes a bare comma; other fields go through EncloseDoubleQuotesIfNeed with ",".
    ''' </summary>
    Public Sub ConvertDataTableToCsv(lstT256 As List(Of DataSet_User.T256Row), ByVal csvPath As String)
        Try


            Dim enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            Dim sw = New System.IO.StreamWriter(csvPath, False, enc)
            Dim skf = New SkClasses.Common.SkFile.SkFile
            sw.Write("B000,L000,L001,D000,D001,L002,L003,L004,A006,A007,A008,A010,M010,M900" & vbCrLf)

            For Each row In lstT256


                If row.IsB000_制御Null Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.B000_制御, ","))
                End If

                sw.Write(skf.EncloseDoubleQuotesIfNeed(row.L000_設計書No, ","))
                sw.Write(skf.EncloseDoubleQuotesIfNeed(row.L001_カウントNo, ","))
                sw.Write(skf.EncloseDoubleQuotesIfNeed(row.D000_運用開始年月, ","))
                sw.Write(skf.EncloseDoubleQuotesIfNeed(row.D001_有効終了年月, ","))

                If row.IsL002_親NoNull Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.L002_親No, ","))
                End If

                If row.IsL003_行Null Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.L003_行, ","))
                End If


                If row.IsL004_0階層1明細Null Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.L004_0階層1明細, ","))
                End If


                If row.IsA006_区分Null Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.A006_区分, ","))
                End If
                If row.IsA007_標準ユーザーNull Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.A007_標準ユーザー, ","))
                End If


                If row.IsA008_TypeNull Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.A008_Type, ","))
                End If

                If row.IsA010_単価表IDNull Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.A010_単価表ID, ","))
                End If


                If row.IsM010_階層名Null Then
                    sw.Write(",")
                Else
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.M010_階層名, ","))

                End If


                If row.IsM900_M_予備1Null = False Then
                    ' The last column passes an empty string instead of ","; a null M900 writes
                    ' nothing before the line break.
                    sw.Write(skf.EncloseDoubleQuotesIfNeed(row.M900_M_予備1, ""))

                End If
                sw.Write(vbCrLf)
            Next


            ' ファイルを閉じる
            sw.Close()
        Catch ex As Exception
            ' Errors are only logged, so HK_単価表_T256更新 carries on to the save.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
End Class
