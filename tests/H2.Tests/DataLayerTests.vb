Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Xunit

''' <summary>
''' Rules of the H2Classes data layer that work on in-memory DataSets (the Access engine is not
''' available here): unit-price priority tables, code and level lookups over the work-data detail
''' rows, and changes to the calculation-settings masters.
''' </summary>
Public Class DataLayerTests

#Region "単価の優先順 (基礎単価 / 損料単価)"

    Private Shared Function TankaNames() As List(Of Row_TankaName)
        Return New List(Of Row_TankaName) From {
            New Row_TankaName With {.TankaKijyunTable = "T110_A", .TankaName = "建設物価", .TableName = "T110_A"},
            New Row_TankaName With {.TankaKijyunTable = "T110_B", .TankaName = "積算資料", .TableName = "T110_B"},
            New Row_TankaName With {.TankaKijyunTable = "T120_S", .TankaName = "損料標準", .TableName = "T120_S"}}
    End Function

    ''' <summary>A basic-price DataSet with the given codes and prices, as a loaded price table.</summary>
    Private Shared Function KisoTable(ParamArray codePrice As Object()) As DataSet
        Dim ds As New DataSet_Hyoujyun_KisoTanka
        For i As Integer = 0 To codePrice.Length - 1 Step 2
            Dim r = ds.T110.NewT110Row()
            r.A000_基礎単価標準ID = CStr(codePrice(i))
            r.C010_単価 = CDec(codePrice(i + 1))
            ds.T110.AddT110Row(r)
        Next
        Return ds
    End Function

    Private Shared Function NewKiso(ByVal store As Dictionary(Of String, DataSet), ByVal loads As List(Of String)) As ViewModel_KisoTanka
        Dim vm As New ViewModel_KisoTanka With {.lstTankaName = TankaNames()}
        vm.StoreDataSet = Sub(k, ds) store(k) = ds
        vm.FindDataSet = Function(k) If(store.ContainsKey(k), store(k), Nothing)
        vm.TableLoader = Function(n)
                             loads.Add(n.TableName)
                             Return If(n.TableName = "T110_A", KisoTable("K1", 100D), KisoTable("K1", 90D, "K2", 50D))
                         End Function
        Return vm
    End Function

    Private Shared Function T031With(ByVal ParamArray ranks As String()) As DataSet_Sekkeisyo.T031Row
        Dim ds As New DataSet_Sekkeisyo
        Dim r = ds.T031.NewT031Row()
        If ranks.Length > 0 Then r.M100_基礎単価01位 = ranks(0)
        If ranks.Length > 1 Then r.M101_基礎単価02位 = ranks(1)
        If ranks.Length > 2 Then r.M102_基礎単価03位 = ranks(2)
        Return r
    End Function

    <Fact>
    Public Sub KisoTanka_PriorityTable_LoadsEachTableOnce_AndKeysByEstimateAndRank()
        Dim store As New Dictionary(Of String, DataSet)
        Dim loads As New List(Of String)
        Dim vm = NewKiso(store, loads)
        Dim dicDataSet As New Dictionary(Of String, Integer)
        Dim dicName As New Dictionary(Of String, Integer)
        Dim count As Integer = 0

        ' Estimate 0: A first, B second; "設定しない" and an unknown table are left out.
        Assert.True(vm.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(0, T031With("T110_A:建設物価", "T110_B:積算資料", "設定しない"), dicDataSet, dicName, count))
        ' Estimate 1: B first, then a table nobody knows.
        Assert.True(vm.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(1, T031With("T110_B:積算資料", "T110_X:不明"), dicDataSet, dicName, count))

        Assert.Equal(New String() {"T110_A", "T110_B"}, loads.ToArray())
        Assert.Equal(2, count)
        Assert.Equal(0, dicDataSet("0" & vbCr & "01"))
        Assert.Equal(1, dicDataSet("0" & vbCr & "02"))
        Assert.Equal(1, dicDataSet("1" & vbCr & "01"))
        Assert.False(dicDataSet.ContainsKey("0" & vbCr & "03"))
        Assert.False(dicDataSet.ContainsKey("1" & vbCr & "02"))
        ' The name table points into the list of unit-price names.
        Assert.Equal(1, dicName("1" & vbCr & "01"))
        Assert.True(store.ContainsKey("dataset_hyoujyun_kisotanka1"))
    End Sub

    <Fact>
    Public Sub KisoTanka_Lookup_TakesTheFirstRankedTableHoldingTheCode()
        Dim store As New Dictionary(Of String, DataSet)
        Dim vm = NewKiso(store, New List(Of String))
        Dim dicDataSet As New Dictionary(Of String, Integer)
        Dim count As Integer = 0
        vm.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(0, T031With("T110_A:建設物価", "T110_B:積算資料"), dicDataSet, New Dictionary(Of String, Integer), count)

        Dim rank, no, idx As Integer
        ' K1 is in both tables: rank 1 (table A) wins.
        Assert.True(vm.Find_Yuusenjyun_Tanka(dicDataSet, 0, "K1", rank, no, idx))
        Assert.Equal(1, rank)
        Assert.Equal(100D, CType(store("dataset_hyoujyun_kisotanka" & no.ToString()), DataSet_Hyoujyun_KisoTanka).T110(idx).C010_単価)
        ' K2 only in table B: rank 2, its second row.
        Assert.True(vm.Find_Yuusenjyun_Tanka(dicDataSet, 0, "K2", rank, no, idx))
        Assert.Equal(2, rank)
        Assert.Equal(1, idx)
        ' Unknown code, or an estimate without a priority table.
        Assert.False(vm.Find_Yuusenjyun_Tanka(dicDataSet, 0, "K9", rank, no, idx))
        Assert.False(vm.Find_Yuusenjyun_Tanka(dicDataSet, 3, "K1", rank, no, idx))
    End Sub

    <Fact>
    Public Sub SonryouTanka_ReadsTheTenRentalRanks_M150ToM159()
        Dim vm As New ViewModel_SonryouTanka With {.lstTankaName = TankaNames()}
        Dim ds As New DataSet_Sekkeisyo
        Dim r = ds.T031.NewT031Row()
        r.M100_基礎単価01位 = "T110_A:建設物価"
        r.M159_損料単価10位 = "T120_S:損料標準"
        Dim ranks = vm.Get順位設定(r)
        Assert.Equal(10, ranks.Count)
        Assert.Equal("", ranks(0))
        Assert.Equal("T120_S:損料標準", ranks(9))
    End Sub

#End Region

#Region "U040/U042 のコード・階層の参照"

    Private Shared Function SagyoWithConditions() As DataSet_Sagyo
        Dim ds As New DataSet_Sagyo
        For Each x In {New Object() {1, 1, 20, 0S, "2_______", "B"}, New Object() {1, 1, 20, 0S, "1_______", "A"},
                       New Object() {1, 1, 10, 0S, "1_______", "C"}, New Object() {1, 1, 10, 1S, "1_______", "D"},
                       New Object() {1, 2, 10, 0S, "1_______", "E"}}
            Dim r = ds.U042.NewU042Row()
            r.L000_設計書No = CInt(x(0))
            r.L001_積算No = CInt(x(1))
            r.L002_階層ID = CInt(x(2))
            r("I000_区分_0_定数変数_1_一覧_2_規格_3_条件_10_引継変数_13_引継条件_20_単価表_30_集計区分_40_ユーザー集計_50_特殊_60_経費_70_歩掛集計分類_80_市場単価労務歩掛_90_外注_100_水替え_110_明細ユーザー集計区分_120_主たる工種_130_ユニットプライス経費") = x(3)
            r.A001_Key_変数名_一覧名_規格順序_選択順 = CStr(x(4))
            r.A011_データ_条件ID = CStr(x(5))
            ds.U042.AddU042Row(r)
        Next
        Return ds
    End Function

    <Fact>
    Public Sub U042_RowLookup_IsFalseAtTheFirstMissingItem_SoNumberedLoopsEnd()
        Dim ds = SagyoWithConditions()
        Dim dm As New DataManager_Sagyo("")
        Dim row As DataSet_Sagyo.U042Row = Nothing
        Dim found As New List(Of String)
        Dim c As Integer = 1
        ' The items of a detail are numbered 1_______, 2_______ ... ; the loop stops at the first gap.
        Do While dm.GetRow_U042_L000_L001_L002_I000_A001(ds, row, 1, 1, 20, 0S, (Hex(c) & New String("_"c, 8)).Substring(0, 8))
            found.Add(row.A011_データ_条件ID)
            c += 1
        Loop
        Assert.Equal(New String() {"A", "B"}, found.ToArray())
    End Sub

    <Fact>
    Public Sub U042_Lists_AreOrderedByItem_AndByLevelThenItem()
        Dim ds = SagyoWithConditions()
        Dim dm As New DataManager_Sagyo("")
        Dim lst As New List(Of DataSet_Sagyo.U042Row)
        Assert.True(dm.GetList_U042_L000_L001_L002_I000_ORDERBY_A001(ds, lst, 1, 1, 20, 0S))
        Assert.Equal(New String() {"A", "B"}, lst.Select(Function(r) r.A011_データ_条件ID).ToArray())

        Dim all As List(Of DataSet_Sagyo.U042Row) = Nothing
        Assert.True(dm.Getlst_U042_L000_L001_I000(ds, all, 1, 1, 0S))
        ' Level 10 before level 20; state 1 (D) and estimate 2 (E) are not taken.
        Assert.Equal(New String() {"C", "A", "B"}, all.Select(Function(r) r.A011_データ_条件ID).ToArray())
        Assert.False(dm.Getlst_U042_L000_L001_I000(ds, all, 1, 3, 0S))
    End Sub

    <Fact>
    Public Sub U040_RowLookup_FindsTheDetailOfALevel_InTheDataSet()
        Dim ds As New DataSet_Sagyo
        For Each id In {5, 7}
            Dim r = ds.U040.NewU040Row()
            r.L000_設計書No = 1
            r.L001_積算No = 1
            r.L002_階層ID = id
            r.A011_名称 = "明細" & id.ToString()
            ds.U040.AddU040Row(r)
        Next
        Dim dm As New DataManager_Sagyo("")
        Dim row As DataSet_Sagyo.U040Row = Nothing
        Assert.True(dm.GetRow_U040_L000_L001_L002(ds, row, 1, 1, 7))
        Assert.Equal("明細7", row.A011_名称)
        Assert.False(dm.GetRow_U040_L000_L001_L002(ds, row, 1, 1, 6))
        Assert.Null(row)
    End Sub

#End Region

#Region "計算設定マスタの変更"

    Private Shared Function MasterViewModel() As ViewModel_KeisanSettei
        Dim dsH As New DataSet_Hyoujyun
        For Each x In {New Object() {1, "国交省"}, New Object() {2, "県"}}
            Dim t = dsH.T130.NewT130Row()
            t.L000_設計書No = CInt(x(0))
            t.A008_初期値名称 = CStr(x(1))
            dsH.T130.AddT130Row(t)
            Dim s = dsH.T131.NewT131Row()
            s.L000_設計書No = CInt(x(0))
            s.L001_積算No = 0
            s.A043_A_予備10 = "KW" & x(0).ToString()
            dsH.T131.AddT131Row(s)
        Next
        dsH.AcceptChanges()
        Dim vm As New ViewModel_KeisanSettei(dsH, New DataSet_User, New DataManager_Hyoujyun(""), New DataManager_User(""))
        vm.SetCollection(vm.GetMaster())
        Return vm
    End Function

    <Fact>
    Public Sub KeisanSettei_NewLinkedRow_CopiesTheSourceUnderTheNextNumber()
        ' A standard ("0") master is made in mode 1 only; elsewhere a new master is a user master.
        Dim oldMode = Global_Variable.Program_Mode
        Global_Variable.Program_Mode = Global_Variable.Program_Mode_enum.Syanai
        Try
            NewLinkedRow_CopiesTheSource()
        Finally
            Global_Variable.Program_Mode = oldMode
        End Try
    End Sub

    Private Shared Sub NewLinkedRow_CopiesTheSource()
        Dim vm = MasterViewModel()
        Assert.Equal(New String() {"国交省", "県"}, vm.Collection計算設定マスタ.Select(Function(m) m.Name).ToArray())
        Assert.False(vm.DataSetChangeState())

        Dim src = vm.Collection計算設定マスタ(0)
        vm.Collection計算設定マスタ.Add(New Row_KeisanSetteiMaster With {.Name = "国交省 改", .HyoujyunUser = "0", .元HyoujyunUser = "0",
                                         .IsNewKeisanSetteiMaster = True, .L000_設計書No = src.L000_設計書No, .元L000_設計書No = src.L000_設計書No,
                                         .リンク元計算設定名 = src.Name})
        Assert.True(vm.DataSetChangeState())
        Assert.True(vm.ApplyChanges())

        Dim added = vm._dsHyoujyun.T130.Single(Function(r) r.L000_設計書No = 3)
        Assert.Equal("国交省 改", added.A008_初期値名称)
        Assert.Equal(1, added.L001_初期値設定_元設計書No)
        Assert.Contains("リンク元計算設定名=国交省", added.M900_M_予備2)
        Assert.Equal("KW1", vm._dsHyoujyun.T131.Single(Function(r) r.L000_設計書No = 3).A043_A_予備10)
        Assert.False(vm.DataSetChangeState())
    End Sub

    <Fact>
    Public Sub KeisanSettei_Rename_IsAChange_AndRejectBringsTheNameBack()
        Dim vm = MasterViewModel()
        vm.Collection計算設定マスタ(1).Name = "県 2024"
        Assert.True(vm.DataSetChangeState())
        vm.RejectChanges()
        Assert.Equal("県", vm.Collection計算設定マスタ(1).Name)
        Assert.False(vm.DataSetChangeState())
    End Sub

    <Fact>
    Public Sub KeisanSettei_LinkChecks_RejectLinksToLinksMissingNamesAndDuplicates()
        Dim vm = MasterViewModel()
        Dim a = vm.Collection計算設定マスタ(0)
        Dim b = vm.Collection計算設定マスタ(1)
        b.リンク元計算設定名 = a.Name
        Assert.Equal("", vm.Check計算設定マスタ())
        ' Only roots can be chosen: not the master itself, not a link.
        Assert.Equal(New String() {"", "国交省"}, vm.Getリンク計算設定名称リスト(b).ToArray())
        Assert.Equal(New String() {""}, vm.Getリンク計算設定名称リスト(a).ToArray())

        a.リンク元計算設定名 = b.Name
        Assert.NotEqual("", vm.Check計算設定マスタ())
        Assert.False(vm.ApplyChanges())
        a.リンク元計算設定名 = "ない"
        Assert.NotEqual("", vm.Check計算設定マスタ())
        a.リンク元計算設定名 = ""
        b.Name = a.Name
        Assert.Contains("重複", vm.Check計算設定マスタ())
    End Sub

#End Region

#Region "積算 (T031) の行とモデル"

    <Fact>
    Public Sub T031Row_ToModelAndBack_KeepsRankedTablesAndM900Parameters()
        Dim ds As New DataSet_Sekkeisyo
        Dim r = ds.T031.NewT031Row()
        r.L000_設計書No = 5
        r.L001_積算No = 1
        r.M101_基礎単価02位 = "T110_B:積算資料"
        r.M150_損料単価01位 = "T120_S:損料標準"
        r.M900_M_予備8 = "週休補正区分=国交省;週休補正係数_労務=1.05;"
        ds.T031.AddT031Row(r)
        ds.AcceptChanges()

        Dim vm As New ViewModel_T031_設計書_積算
        vm.SetT031_設計書_積算From_DataTable(ds.T031, 5)
        Dim m = vm.activeT031_設計書_積算
        Assert.Equal(1, m.T031_L001_積算ID)
        Assert.Equal("T110_B:積算資料", m.T031_単価詳細設定_基礎01_20(2))
        Assert.Equal("", m.T031_単価詳細設定_基礎01_20(1))
        Assert.Equal("T120_S:損料標準", m.T031_単価詳細設定_損料01_10(1))
        Assert.Equal("国交省", m.T031_M900_週休補正区分)

        m.T031_単価詳細設定_基礎01_20(1) = "T110_A:建設物価"
        m.Set週休補正係数(New Dictionary(Of String, String) From {{"週休補正係数_機械", "1.02"}})
        Assert.True(vm.save_DataSet())
        Assert.Equal("T110_A:建設物価", r.M100_基礎単価01位)
        Assert.Contains("週休補正区分=国交省", r.M900_M_予備8)
        Assert.Contains("週休補正係数_機械=1.02", r.M900_M_予備8)
        Assert.DoesNotContain("週休補正係数_労務", r.M900_M_予備8)
    End Sub

#End Region

#Region "検索 (ViewModel_Kensaku)"

    Private Shared Function Taisyo(ByVal code As String, ByVal name As String, ByVal spec As String, ByVal unit As String, ByVal kaisou As Integer) As 検索対象
        Return New 検索対象 With {.A001 = code, .名称 = name, .規格 = spec, .単位 = unit, .階層No = kaisou}
    End Function

    <Fact>
    Public Sub Kensaku_一覧定義_keywords_exclusion_hierarchy_and_unit()
        Dim vm As New ViewModel_Kensaku
        Dim lst As New List(Of 検索対象) From {
            Taisyo("A1", "生コンクリート", "18-8-40 BB", "m3", 1),
            Taisyo("A2", "生コンクリート", "24-8-25 N 高炉", "m3", 1),
            Taisyo("B1", "鉄筋", "D13", "t", 2)}
        Dim dic階層 As New Dictionary(Of Integer, String) From {{1, "材料/コンクリート"}, {2, "材料/鋼材"}}
        Dim used = "", took = "", target = ""
        Dim r = vm.一覧定義検索実行(lst, "区分=;階層=コンクリート;キーワード=生コン BB;除外キーワード=高炉;単位=ｍ３", target, used, took, Nothing, dic階層)
        Assert.Equal({"A1"}, r.Select(Function(m) m.A001).ToArray)
        Assert.Equal("材料/コンクリート", r(0).階層名)
        r = vm.一覧定義検索実行(lst, "区分=コード;階層=;キーワード=B1;除外キーワード=;単位=", target, used, took, Nothing, dic階層)
        Assert.Equal({"B1"}, r.Select(Function(m) m.A001).ToArray)
    End Sub

    <Fact>
    Public Sub Kensaku_二分探索_returns_every_line_of_the_code()
        Dim vm As New ViewModel_Kensaku
        Dim lst As New List(Of 検索対象) From {Taisyo("C", "x", "", "", 0), Taisyo("A", "y", "", "", 0), Taisyo("B", "z1", "", "", 0), Taisyo("B", "z2", "", "", 0)}
        Dim r = vm.二分探索による検索("B", lst, Nothing, Nothing, Nothing)
        Assert.Equal({"z1", "z2"}, r.Select(Function(m) m.名称).OrderBy(Function(n) n).ToArray)
        Assert.Empty(vm.二分探索による検索("D", lst, Nothing, Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub Kensaku_数値比較_ranges_of_order_conditions()
        Dim vm As New ViewModel_Kensaku
        Assert.True(vm.GetHacyuJyokenValue_数値比較("１５ｍ", "１０ｍ以上２０ｍ未満"))
        Assert.False(vm.GetHacyuJyokenValue_数値比較("２０", "１０以上２０未満"))
        Assert.True(vm.GetHacyuJyokenValue_数値比較("2.5", "1～3"))
        Assert.False(vm.GetHacyuJyokenValue_数値比較("5", "1～3"))
        Assert.Equal("１０以上", vm.MojiSeiri_Itigenka_単位削除("１０ｍ以上"))
        Assert.Equal("ｍ３", vm.MojiSeiri_Itigenka_単位抽出("コンクリート 5m3"))
        Assert.Equal("生コン", vm.名称_カッコ内文字削除("生コン（普通(BB)）", ""))
        Dim nums As String() = Nothing
        Assert.True(vm.数値取り出し(vm.MojiSeiri_Itigenka_単位削除("１．９０以上２．００ｔ／ｍ３"), nums))
        Assert.Equal({"1.90", "2.00"}, nums)
    End Sub

#End Region

#Region "施工パッケージ (H2_SP_Models / ViewModel_Jacic / JyokenClass)"

    <Fact>
    Public Sub SP_condition_line_round_trip_and_normalised_form()
        Dim j As New JyokenClass With {.C_code = "C1", .C_code_branch = "01", .C_Name = "舗装", .J1_name = "厚さ", .J1_data = "5cm", .K1_SP_code = "K100", .k1_Percentage = 12.5D}
        Dim line = j.JyokenClassToCsv_Tab_改訂(j)
        Dim back = New H2_SP_Models().Get_SP_keisu(line)
        Assert.Equal("C1", back.C_code)
        Assert.Equal("5cm", back.J1_data)
        Assert.Equal(12.5D, back.k1_Percentage)
        Dim norm = ""
        Assert.True(New ViewModel_Jacic().変換物調To正規化(New Sp_Kagami, Nothing, Nothing, Nothing, New List(Of JyokenClass) From {back}, norm))
        Dim tmp = ""
        Assert.True(New ViewModel_Jacic().変換正規化To物調_CSV(norm, tmp, Nothing))
        Assert.Equal(line, tmp)
    End Sub

    <Fact>
    Public Sub SP_year_revision_takes_the_old_conditions_only()
        Dim 新 As New JyokenClass With {.C_code = "N", .J1_data = "new", .K1_SP_code = "KN"}
        Dim 旧 As New JyokenClass With {.C_code = "O", .J1_data = "old", .K1_SP_code = "KO"}
        Dim r = 新.JyokenClassClone_年度改訂_条件(新, 旧)
        Assert.Equal("old", r.J1_data)
        Assert.Equal("KN", r.K1_SP_code)
        Assert.Equal("N", r.C_code)
    End Sub

    <Fact>
    Public Sub Jacic_judgement_formula()
        Dim vm As New ViewModel_Jacic
        Assert.True(vm.Jacic_csv判定式_比較("[絞込&lt;=10]", "８"))
        Assert.False(vm.Jacic_csv判定式_比較("[絞込&lt;=10]", "12"))
        Assert.True(vm.Jacic_csv判定式_比較("ABC", "ABC"))
    End Sub

#End Region

#Region "歩掛年月日 / 単価詳細設定のルール / 設定テンプレート"

    <Fact>
    Public Sub BukakariDates_FromLicenceEntries_PeriodsAndYears_AndRulePicksTheDateInForce()
        Dim vm As New ViewModel_歩掛年月日
        vm.SetItemsSource({"201610", "201604", "201704", "201631", "bad"})
        Assert.Equal({#4/1/2016#, #10/1/2016#, #4/1/2017#}, vm.lst歩掛年月日全て.Select(Function(r) r.歩掛年月日).ToArray())
        Assert.Equal(#9/30/2016#, vm.lst歩掛年月日全て(0).歩掛年月日_終了年月日)
        Assert.Equal("年度", vm.lst歩掛年月日全て(0).表示区分)
        Assert.Equal({"2016年度", "2017年度"}, vm.lst歩掛年度のみ.Select(Function(r) r.歩掛年度).ToArray())
        Assert.Equal(#10/1/2016#, vm.lst歩掛年度のみ(0).歩掛年月日)
        Dim row As Row_歩掛年月日 = Nothing
        Dim k As String = ""
        Assert.True(vm.ルールによる歩掛年月日の取得(row, "", "", "", 201703, "", False, 0, k, ""))
        Assert.Equal(#10/1/2016#, row.歩掛年月日)
        Assert.Equal(#3/31/2017#, row.終了年月日)
        Assert.False(vm.ルールによる歩掛年月日の取得(row, "", "", "", 201503, "", False, 0, k, ""))
    End Sub

    <Fact>
    Public Sub KousyuBetsuBukakari_TextRoundTrip_AndComboOnlyWhenAllTypesShareTheDate()
        Dim vm As New ViewModel_歩掛年月日
        vm.SetItemsSource({"201604", "201704"})
        Dim lst As List(Of Row_工種別歩掛年月日) = Nothing
        vm.SetBukakariNenGetuList("2017/04/01,K1,2016/04/01;2017/04/01,K2,2017/04/01;2016/04/01,K3,2016/04/01", lst, #4/1/2017#, "", 0)
        Assert.Equal({"K1", "K2"}, lst.Select(Function(r) r.工種).ToArray())
        Assert.Equal("2016年度", lst(0).歩掛年度)
        vm.ListKosyubetuBukakari = lst
        Assert.False(vm.IsBukakariComboEnable())
        vm.KosyuBetuAllupdate("2017年度", #4/1/2017#)
        Assert.True(vm.IsBukakariComboEnable())
        Assert.Equal("2017/04/01,K1,2017/04/01;2017/04/01,K2,2017/04/01", vm.KosyubetuBukakariNendo)
    End Sub

    <Fact>
    Public Sub TankaSyousaiRule_TakesTheNewestTableOfKindAndRegion_PublishedByTheDate()
        Dim names As New List(Of Row_TankaName) From {
            New Row_TankaName With {.TankaKijyunTable = "K_201604_3401", .TankaName = "16/04", .TankaSyuruiNo = "5", .TableName_年月 = 201604, .権限 = True},
            New Row_TankaName With {.TankaKijyunTable = "K_201610_3401", .TankaName = "16/10", .TankaSyuruiNo = "5", .TableName_年月 = 201610, .権限 = False},
            New Row_TankaName With {.TankaKijyunTable = "K_201704_3401", .TankaName = "17/04", .TankaSyuruiNo = "5", .TableName_年月 = 201704, .権限 = True},
            New Row_TankaName With {.TankaKijyunTable = "K_201610_3402", .TankaName = "other", .TankaSyuruiNo = "5", .TableName_年月 = 201610, .権限 = True}}
        Dim vm As New Kihon_ViewModel_単価詳細設定 With {.lstTankaName = names, .lstTankaSyurui = New List(Of Row_TankaSyurui)}
        Dim kiso As New System.Collections.ObjectModel.ObservableCollection(Of row_単価詳細設定) From {
            New row_単価詳細設定 With {.Order = 1, .TankaKijyunTable = "K_201604_3401"},
            New row_単価詳細設定 With {.Order = 2, .TankaKijyunTable = "Z_201604_3401"}}
        Dim sonryou As New System.Collections.ObjectModel.ObservableCollection(Of row_単価詳細設定)
        Assert.True(vm.ルールによる単価詳細設定の更新(False, kiso, sonryou, 201703, "", Nothing, "", 0))
        Assert.Equal("K_201604_3401", kiso(0).TankaKijyunTable)
        Assert.Equal("権限の無い単価：16/10", kiso(0).Comments)
        Assert.Equal("_lstTankaNameに無い", kiso(1).Comments)
        Assert.True(vm.ルールによる単価詳細設定の更新(True, kiso, sonryou, 201705, "", Nothing, "", 0))
        Assert.Equal("K_201704_3401", kiso(0).TankaKijyunTable)
        Assert.Equal("17/04", kiso(0).TankaName)
    End Sub

    <Fact>
    Public Sub SettingValue_SavedAtAnOlderDataVersion_GivesWayToTheInitialValue()
        Dim t As New SetteiTemplate With {.名称_ID = "A", .初期値 = "既定", .DataVersion = "2020"}
        Assert.Equal("user", t.GetDataVersionChecked設定値("user", "2021"))
        Assert.Equal("既定", t.GetDataVersionChecked設定値("user", "2019"))
        Assert.Equal("user", New SetteiTemplate().GetDataVersionChecked設定値("user", ""))
    End Sub

    <Fact>
    Public Sub SettingsGroup_TemplatesFromT400_LoadSaveRoundTrip_KeepsOnlyChangedValues()
        Dim ds As New DataSet_Sonota
        For Each t In {({"直工機能設定", "明細種類リスト", "名称=明細種類;初期値=1[:]材料;DataVersion=2020", "1"}),
                       ({"直工機能設定", "タイヤ損耗費引継", "初期値=なし", "2"}),
                       ({"経費機能設定", "X", "初期値=x", "1"})}
            Dim r = ds.T400.NewT400Row()
            r.A000_名称_区分 = ViewModel_施工パッケージ設定.設定テンプレート区分
            r.A001_セクション = t(0)
            r.A010_リストデータ = t(1)
            r.M900_M_予備1 = t(2)
            r.L003_行 = CInt(t(3))
            ds.T400.AddT400Row(r)
        Next
        Dim vm As New ViewModel_施工パッケージ設定("直工機能設定")
        vm.Creat施工パッケージ設定テンプレートCollection(ds)
        Assert.Equal({"明細種類リスト", "タイヤ損耗費引継"}, vm.施工パッケージ設定テンプレートCollection.Select(Function(t) t.名称_ID).ToArray())
        vm.Load施工パッケージ設定("{""タイヤ損耗費引継"":""あり"",""別"":""v""}")
        Assert.Equal("1[:]材料", vm.Get設定("明細種類リスト").設定値)
        Assert.True(vm.タイヤ損耗費引継)
        Dim saved = vm.Get施工パッケージ設定値Only設定項目SaveValue(False, True)
        Dim back As New ViewModel_施工パッケージ設定("直工機能設定")
        back.Creat施工パッケージ設定テンプレートCollection(ds)
        back.Load施工パッケージ設定(saved)
        Assert.Equal("あり", back.Get設定("タイヤ損耗費引継").設定値)
        Assert.DoesNotContain("明細種類リスト", saved)
        Assert.Contains("別", saved)
    End Sub

#End Region

End Class
