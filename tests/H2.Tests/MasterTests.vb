Imports System.Collections.ObjectModel
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Xunit

''' <summary>
''' The masters of part 004 as H2Classes keeps them (in-memory DataSets; the Access engine is not
''' available here, so a save stops at the DataSets UpdateDatabase writes): the calculation-settings
''' master window's save and the orderer master's save by part 002 read back what was saved.
''' </summary>
Public Class MasterTests

    ''' <summary>
    ''' 004's window on the user masters (as 002's 計算設定マスター button opens it): a user master is
    ''' renamed and given another keyword, and a copy of it is pasted (as 004's paste
    ''' menu builds it), renamed and tagged; read again, the masters come back as saved, under their
    ''' names, with their keywords where the picker (006) reads them and editable by the user; the renamed
    ''' master keeps its ID (A008), by which documents name their master (T031 A042).
    ''' </summary>
    <Fact>
    Public Sub KeisanSetteiMaster_RenamedTaggedPastedUserMaster_ReadsBackAsSaved()
        Dim dsH As New DataSet_Hyoujyun
        Dim dsU As New DataSet_User
        OneMaster(dsU.T230, dsU.T231, "U1", "KW")

        Dim vm As New ViewModel_KeisanSettei(dsH, dsU, New DataManager_Hyoujyun(""), New DataManager_User(""))
        vm.SetCollection(vm.GetMaster())
        Dim src = vm.Collection計算設定マスタ.Single()
        Assert.Equal("U1", src.Name)
        Assert.Equal("KW", src.KeyWord)
        Assert.True(src.CanUserEditable)

        src.Name = "U1改"
        src.KeyWord = "道路"
        Dim pasted As New Row_KeisanSetteiMaster With {.Name = src.Name, .HyoujyunUser = src.HyoujyunUser, .元HyoujyunUser = src.HyoujyunUser,
                                                        .IsNewKeisanSetteiMaster = True, .L000_設計書No = src.L000_設計書No, .元L000_設計書No = src.L000_設計書No,
                                                        .KeyWord = src.KeyWord, .更新日 = src.更新日}
        vm.Collection計算設定マスタ.Add(pasted)
        Assert.True(pasted.CanUserEditable)
        pasted.Name = "複写"
        pasted.KeyWord = "橋梁"
        Assert.True(vm.ApplyChanges())

        Dim back As New ViewModel_KeisanSettei(dsH, dsU, New DataManager_Hyoujyun(""), New DataManager_User(""))
        back.SetCollection(back.GetMaster())
        Assert.Equal(New String() {"U1改", "複写"}, back.Collection計算設定マスタ.Select(Function(m) m.Name).ToArray())
        Assert.Equal(New String() {"道路", "橋梁"}, back.Collection計算設定マスタ.Select(Function(m) m.KeyWord).ToArray())
        Assert.All(back.Collection計算設定マスタ, Sub(m) Assert.True(m.CanUserEditable))
        Assert.Equal("U1", back.Collection計算設定マスタ(0).ID)
        ' The copy has its own design number, with its source's settings and its keyword in A043.
        Dim copy = dsU.T231.Single(Function(r) r.L000_設計書No = back.Collection計算設定マスタ(1).L000_設計書No)
        Assert.Equal("T110_A:建設物価", copy.M100_基礎単価01位)
        Assert.Equal("橋梁", copy.A043_A_予備10)
    End Sub

    ''' <summary>
    ''' Outside mode 1, a master pasted from a standard one (as 004's paste menu builds it, with its source's "0")
    ''' and one inserted by the row menu (an empty row, then named) are saved as user masters, each with its
    ''' estimate row of 積算No 0 (the copy with its source's settings), so 詳細一覧 reads every master.
    ''' </summary>
    <Fact>
    Public Sub KeisanSetteiMaster_PastedAndInsertedMasters_AreUserMastersWithDetails()
        Dim dsH As New DataSet_Hyoujyun
        Dim dsU As New DataSet_User
        OneMaster(dsH.T130, dsH.T131, "S1", Nothing)

        Dim vm As New ViewModel_KeisanSettei(dsH, dsU, New DataManager_Hyoujyun(""), New DataManager_User(""))
        vm.SetCollection(vm.GetMaster())
        Dim src = vm.Collection計算設定マスタ.Single()
        Dim pasted As New Row_KeisanSetteiMaster With {.Name = "複写", .HyoujyunUser = src.HyoujyunUser, .元HyoujyunUser = src.HyoujyunUser,
                                                        .IsNewKeisanSetteiMaster = True, .L000_設計書No = src.L000_設計書No, .元L000_設計書No = src.L000_設計書No}
        Dim inserted As New Row_KeisanSetteiMaster
        Dim oldMode = Global_Variable.Program_Mode
        Global_Variable.Program_Mode = Global_Variable.Program_Mode_enum.Local
        Try
            vm.Collection計算設定マスタ.Add(pasted)
            vm.Collection計算設定マスタ.Add(inserted)
        Finally
            Global_Variable.Program_Mode = oldMode
        End Try
        inserted.Name = "新規"
        Assert.True(vm.ApplyChanges())

        Assert.Equal(New String() {"複写", "新規"}, dsU.T230.Select(Function(r) r.A008_初期値名称).ToArray())
        Assert.Equal("T110_A:建設物価", dsU.T231.Single(Function(r) r.L000_設計書No = pasted.L000_設計書No AndAlso r.L001_積算No = 0).M100_基礎単価01位)
        Assert.Single(dsU.T231.Where(Function(r) r.L000_設計書No = inserted.L000_設計書No AndAlso r.L001_積算No = 0))
        Assert.Equal(1, dsH.T130.Count)
        Assert.True(vm.Get全計算設定マスタ一覧データ(New Dictionary(Of String, Object), New Dictionary(Of String, ViewModel_T031_設計書_積算_Master_標準)))
    End Sub

    ''' <summary>
    ''' One master in the title table (T130/T230) under design number 1, with its estimate row (積算No 0, T131/T231) ranking
    ''' 建設物価 first and holding the keyword when one is given; the DataSet is then as read.
    ''' </summary>
    Private Shared Sub OneMaster(ByVal title As DataTable, ByVal sekisan As DataTable, ByVal name As String, ByVal keyWord As String)
        Dim t = title.NewRow()
        t("L000_設計書No") = 1
        t("A008_初期値名称") = name
        title.Rows.Add(t)
        Dim s = sekisan.NewRow()
        s("L000_設計書No") = 1
        s("L001_積算No") = 0
        If keyWord IsNot Nothing Then s("A043_A_予備10") = keyWord
        s("M100_基礎単価01位") = "T110_A:建設物価"
        sekisan.Rows.Add(s)
        title.DataSet.AcceptChanges()
    End Sub

    ''' <summary>A ViewModel_Haccyuusya on the given DataSets (its constructor reads the WPF application's).</summary>
    Private Shared Function HaccyuusyaViewModel(ByVal dsH As DataSet_Hyoujyun, ByVal dsU As DataSet_User) As ViewModel_Haccyuusya
        Dim vm = CType(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(ViewModel_Haccyuusya)), ViewModel_Haccyuusya)
        vm._clt発注者マスター = New ObservableCollection(Of row_HaccyuusyaMaster)
        vm._dsHyoujyun = dsH
        vm._dsUser = dsU
        vm._dsSonota = New DataSet_Sonota
        vm._dmHyoujyun = New DataManager_Hyoujyun("")
        vm._dmUser = New DataManager_User("")
        Return vm
    End Function

    ''' <summary>
    ''' 002's ユーザー設定として保存: a new user orderer with the window's ranks, 歩掛年度, display setting
    ''' and chosen calculation setting and overhead class (as Kihon_View.New's UpdateNew発注者 sets them), its
    ''' rules (keywords, as 004's pickers join them) and the settings 004's window edits, saved and read
    ''' again, comes back with all of them, its chosen masters where 002 reads them (get計算設定 /
    ''' get経費区分); so does an orderer under the first user number (20000000, which 002's import of old
    ''' unit-price patterns gives). The calculation-setting rule is where 002's
    ''' Set_HaccyuusyaMaster_To_KeisanSettei reads it: the orderer's T231 row (積算No 0), A029_A_予備1.
    ''' </summary>
    <Fact>
    Public Sub HaccyuusyaMaster_UserSettingSave_ReadsBackRulesAndSettings()
        Dim dsH As New DataSet_Hyoujyun
        Dim dsU As New DataSet_User
        Dim k = dsH.T146.NewT146Row()
        k.L000_設計書No = 2
        dsH.T146.AddT146Row(k)
        Dim uk = dsU.T246.NewT246Row()
        uk.L000_設計書No = 2
        uk.L001_カウントNo = 5
        dsU.T246.AddT246Row(uk)
        dsU.AcceptChanges()

        Dim vm = HaccyuusyaViewModel(dsH, dsU)
        Dim row As New row_HaccyuusyaMaster With {.HyoujyunUser = "Z", .Kaisou_HyoujyunUser = "Z", .ID = "20000001", .Name = "ユーザー設定",
                                                 .Kaisou_ParentID = "5", .Kaisou_ID = "6", .Kaisou_Order = 1}
        vm._clt発注者マスター.Add(row)
        row.Kiso01TankaKijyunTable = "T110_A" : row.Kiso01TankaName = "建設物価"
        row.Sonryou01TankaKijyunTable = "T120_S" : row.Sonryou01TankaName = "損料標準"
        row.歩掛年度 = "令和06年度"
        row.表示設定 = "207P版"
        row.KeisanSetteiRule = "道路;橋梁;"
        row.KeisanSetteiHyoujyunUser = "Z" : row.KeisanSetteiID = "U1" : row.KeisanSetteiName = "ユーザー計算"
        row.KeihiKubunRule = "上水;"
        row.KeihiKubunHyoujyunUser = "0" : row.KeihiKubunID = "KH1"
        row.帳票パターン_ルール = "P1"
        row.施工パッケージ設定 = "施工P設定=A;B"
        row.パラメータセンタ設定 = "[区分1]基本入力設定[,1][Dic]"
        vm._clt発注者マスター.Add(New row_HaccyuusyaMaster With {.HyoujyunUser = "Z", .ID = "20000000", .Name = "旧単価パターン"})
        vm.変更機能(True)
        vm.ApplyChanges()
        Assert.Equal("道路;橋梁;", dsU.T231.Single(Function(r) r.L000_設計書No = 20000001 AndAlso r.L001_積算No = 0).A029_A_予備1)

        Dim back = HaccyuusyaViewModel(dsH, dsU)
        Assert.True(back.Get_clt発注者マスター())
        Dim m = back._clt発注者マスター.Single(Function(x) x.ID = "20000001")
        Assert.Equal("ユーザー設定", m.Name)
        Assert.Equal("5", m.Kaisou_ParentID)
        Assert.Equal("T110_A", m.Kiso01TankaKijyunTable)
        Assert.Equal("建設物価", m.Kiso01TankaName)
        Assert.Equal("損料標準", m.Sonryou01TankaName)
        Assert.Equal("令和06年度", m.歩掛年度)
        Assert.Equal("207P版", m.表示設定)
        Assert.Equal("道路;橋梁;", m.KeisanSetteiRule)
        Assert.Equal("上水;", m.KeihiKubunRule)
        Dim keisan = m.get計算設定()
        Assert.Equal({"U1", "Z", "ユーザー計算"}, {keisan.ID, keisan.HyoujyunUser, keisan.Name})
        Assert.Equal({"KH1", "0"}, {m.get経費区分().ID, m.get経費区分().HyoujyunUser})
        Assert.Equal("P1", m.帳票パターン_ルール)
        Assert.Equal("施工P設定=A;B", m.施工パッケージ設定)
        Assert.Equal("[区分1]基本入力設定[,1][Dic]", m.パラメータセンタ設定)
        Assert.Null(m.明細表示する)
        Assert.Contains(back._clt発注者マスター, Function(x) x.ID = "20000000" AndAlso x.Name = "旧単価パターン")
    End Sub

End Class
