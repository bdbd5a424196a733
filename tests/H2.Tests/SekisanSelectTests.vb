Imports System.Collections
Imports Xunit
Imports H2.Sekisan
Imports H2Classes.Model
Imports H2.[Select]

''' <summary>
''' The start chain of the program (005 ApplicationSub) and the search / selection rules (006) that need no
''' WPF type.
''' </summary>
Public Class SekisanSelectTests

    ''' <summary>
    ''' The global stage stores what every window reads at construction: today's log file of the program, in a
    ''' folder that exists, the process's one protection (ViewModel_Path and the licence check read that one) and the
    ''' culture the windows format dates with, in the Japanese era. A second call (a COM host calling again) keeps
    ''' the instances the windows already hold.
    ''' </summary>
    <Fact>
    Public Sub GlobalStageKeepsSharedInstances()
        Dim props As New Hashtable
        Assert.True(New ApplicationSub().Application_Startup_Global(props))
        Dim filelog = CType(props("filelog"), SkClasses.Common.SkLog.SKFileLog)
        Assert.Equal(H2Classes.Model.Global_Variable.GetLogFilePath, filelog.strLogFile)
        Assert.True(IO.Directory.Exists(IO.Path.GetDirectoryName(filelog.strLogFile)))
        Assert.Same(SkProtection.SkProtection.SkProtection_GI.Instance, props("protect"))
        Assert.Equal("平成31年04月", New Date(2019, 4, 1).ToString("ggyy年MM月", TryCast(props("ci"), Globalization.CultureInfo)))

        Dim keys = {"eventlog", "filelog", "messagelog", "variable", "protect", "ci"}
        Dim held = keys.Select(Function(k) props(k)).ToArray
        Assert.DoesNotContain(Nothing, held)
        Assert.True(New ApplicationSub().Application_Startup_Global(props))
        Assert.Equal(held, keys.Select(Function(k) props(k)).ToArray)
    End Sub

    ''' <summary>
    ''' The data stage fills the unit-price lists from the list data of the shared "dataset_sonota" (T400 単価種類 /
    ''' 単価名), and Sekisan_Open's priority set-up (ViewModel_KisoTanka) finds the table an estimate ranks in the
    ''' stored "lst_tankaname" and loads its price table; the licence's basic unit prices (KisoTan) tell which
    ''' tables are licensed. A second call keeps what the windows hold.
    ''' </summary>
    <Fact>
    Public Sub DataStageListsTheTablesThePriorityTablesLoad()
        Dim ds As New H2Classes.Model.DataSet_Sonota
        Dim addRow = Sub(kubun As String, id As String, data As String, section As String, gyou As Integer, m900 As String)
                         Dim r = ds.T400.NewT400Row
                         r.A000_名称_区分 = kubun
                         r.A010_リストID = id
                         r.A010_リストデータ = data
                         r.A001_セクション = section
                         r.L003_行 = gyou
                         r.M900_M_予備1 = m900
                         ds.T400.AddT400Row(r)
                     End Sub
        addRow("単価種類", "", "基本単価", "", 2, "テーブル種類=T110")
        addRow("単価名", "T110_A", "建設物価", "2", 1, "テーブル名=T110_A_201904;地区名=広島;地区コード=34001;単価区分=00;年月=201904")
        addRow("単価名", "T110_B", "積算資料", "2", 2, "テーブル名=T110_B_201904;地区コード=13001;単価区分=00;年月=201904")
        Dim props As New Hashtable From {{"dataset_sonota", ds}, {"protect", SkProtection.SkProtection.SkProtection_GI.Instance}}
        Dim protect = SkProtection.SkProtection.SkProtection_GI.Instance
        Dim oldKiso = protect.KisoTan
        Try
            protect.KisoTan = {"2019040034001"}
            Assert.True(New ApplicationSub().Application_Startup_Data(props))
        Finally
            protect.KisoTan = oldKiso
        End Try
        Assert.Same(ds, props("dataset_sonota"))
        Dim syurui = CType(props("lst_tankasyurui"), List(Of H2Classes.Model.Row_TankaSyurui))
        Dim names = CType(props("lst_tankaname"), List(Of H2Classes.Model.Row_TankaName))
        Assert.Equal({"2:基本単価:T110"}, syurui.Select(Function(k) k.TankaSyuruiNo & ":" & k.TankaSyuruiName & ":" & k.TableSyurui).ToArray)
        Assert.Equal({True, False}, names.Select(Function(n) n.権限).ToArray)
        Assert.Equal(201904, names(0).TableName_年月)

        Dim loaded As New List(Of String)
        Dim vm As New H2Classes.ViewModel.ViewModel_KisoTanka With {.lstTankaName = names}
        vm.TableLoader = Function(n)
                             loaded.Add(n.TableName)
                             Return New H2Classes.Model.DataSet_Hyoujyun_KisoTanka
                         End Function
        vm.StoreDataSet = Sub(k, d)
                          End Sub
        Dim t031 = (New H2Classes.Model.DataSet_Sekkeisyo).T031.NewT031Row
        t031.M100_基礎単価01位 = "T110_B:積算資料"
        Dim dicDataSet As New Dictionary(Of String, Integer), dicName As New Dictionary(Of String, Integer), count As Integer
        Assert.True(vm.Add_KisoTanka_DataSet_Yuusenjyun_Tanka(0, t031, dicDataSet, dicName, count))
        Assert.Equal({"T110_B_201904"}, loaded.ToArray)
        Assert.Equal(1, dicName(H2Classes.ViewModel.ViewModel_Yuusenjyun_Tanka.Key(0, 1)))

        Dim sekkeisyo = props("dataset_sekkeisyo")
        CType(props("dic_calc_data"), Dictionary(Of String, Integer))("Sekkeisyo_Sekisan_Dataset_No") = 3
        Assert.True(New ApplicationSub().Application_Startup_Data(props))
        Assert.Same(sekkeisyo, props("dataset_sekkeisyo"))
        Assert.Same(names, props("lst_tankaname"))
        Assert.Equal(2, names.Count)
        Assert.Equal(3, CType(props("dic_calc_data"), Dictionary(Of String, Integer))("Sekkeisyo_Sekisan_Dataset_No"))
    End Sub

    ''' <summary>
    ''' The search over the past design documents keeps the candidates whose 名称・規格 hold every keyword word
    ''' (full- or half-width blank between words) and whose unit is the asked one, past documents first.
    ''' </summary>
    <Fact>
    Public Sub KiniriNarrowsByKeywordWordsAndUnit()
        Dim vm As New H2.Kiniri.Kiniri_ViewModel
        Dim a = New H2Classes.Model.KensakuTaisyoMeisai_Model With {.A001 = "1", .A011 = "生コンクリート 18-8-40", .A014 = "m3"}
        Dim b = New H2Classes.Model.KensakuTaisyoMeisai_Model With {.A001 = "2", .A011 = "生コンクリート 21-8-40", .A014 = "m3"}
        Dim c = New H2Classes.Model.KensakuTaisyoMeisai_Model With {.A001 = "3", .A011 = "生コンクリート 18-8-40", .A014 = "t"}
        vm.lstTankahyoItiran_金入DB = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model) From {c, a}
        vm.lstTankahyoItiran_Master = New List(Of H2Classes.Model.KensakuTaisyoMeisai_Model) From {a, b}
        vm.dic設定("A011") = "コンクリート　18-8"
        vm.dic設定("A014") = "m3"
        Assert.True(vm.Yobidashi_Shiborikomi())
        Assert.Equal({"1"}, vm.lstTankahyoItiran_Hyoji_All.Select(Function(r) r.A001).ToArray)
        vm.dic設定("A014") = ""
        vm.Yobidashi_Shiborikomi()
        Assert.Equal({"3", "1"}, vm.lstTankahyoItiran_Hyoji_All.Select(Function(r) r.A001).ToArray)
        Assert.Equal({"1", "3"}, vm.コード検索("1", Nothing).Concat(vm.コード検索("3", Nothing)).Select(Function(r) r.A001).ToArray)
    End Sub


    ''' <summary>
    ''' A path list as the design-document parameters hand it, ending with a comma: its paths, and no empty
    ''' path after the last one (Select_ViewModel_Files.GetFilePathSplit), also in the dialog's list.
    ''' </summary>
    <Fact>
    Public Sub FilePathListEndingWithCommaGivesOnlyItsPaths()
        Dim paths = "C:\work\a.pdf,C:\work\b,c.xlsx,"
        Assert.Equal({"C:\work\a.pdf", "C:\work\b,c.xlsx"}, New Select_ViewModel_Files().GetFilePathSplit(paths))
        Assert.Equal({"C:\work\a.pdf", "C:\work\b,c.xlsx"}, New Select_ViewModel_Files(paths).ListFilePaths.Select(Function(f) f.FilePath).ToArray)
    End Sub

    ''' <summary>
    ''' A file added under "ｺﾌﾞﾘｽ" that the list already holds (in other case) stays listed once, and the
    ''' category gives its path once; a new list of files forgets the files tracked for the old one.
    ''' </summary>
    <Fact>
    Public Sub CobrisFileAlreadyListedIsGivenOnce()
        Dim vm As New Select_ViewModel_Files("C:\work\a.pdf")
        vm.AddFilePaths("C:\WORK\A.pdf", "ｺﾌﾞﾘｽ")
        Assert.Single(vm.ListFilePaths)
        Assert.Equal("C:\work\a.pdf", vm.GetFilePaths("ｺﾌﾞﾘｽ"))

        vm.ListFilePaths = New ObjectModel.ObservableCollection(Of pdfFile) From {New pdfFile("C:\work\b.pdf")}
        Assert.Equal("", vm.GetFilePaths("ｺﾌﾞﾘｽ"))
    End Sub

    ''' <summary>
    ''' The calculation-setting picker (Select_ViewModel_KeisanSettei.getItemsSource) lists every standard
    ''' master: one without its estimate row (T131) does not stop the rows after it, and one without a stored
    ''' name is named by its design number. A master's ID is its stored name, which the estimates and orderers
    ''' keep (T031_A042_計算設定マスター_ID).
    ''' </summary>
    <Fact>
    Public Sub KeisanSetteiPickerListsMastersWithoutEstimateRowOrName()
        Dim dsH As New DataSet_Hyoujyun
        For Each x In {New Object() {1, "国交省"}, New Object() {2, Nothing}, New Object() {3, "県"}}
            Dim t = dsH.T130.NewT130Row()
            t.L000_設計書No = CInt(x(0))
            If x(1) IsNot Nothing Then t.A008_初期値名称 = CStr(x(1))
            t.M900_M_予備2 = ""
            dsH.T130.AddT130Row(t)
            If CInt(x(0)) = 1 Then Continue For
            Dim s = dsH.T131.NewT131Row()
            s.L000_設計書No = CInt(x(0))
            s.L001_積算No = 0
            s.A043_A_予備10 = "KW" & x(0).ToString()
            s.M900_M_予備9 = ""
            dsH.T131.AddT131Row(s)
        Next
        dsH.AcceptChanges()

        Dim vm = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Select_ViewModel_KeisanSettei)), Select_ViewModel_KeisanSettei)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(Select_ViewModel_Base).GetField("_ds_Hyoujyun", flags).SetValue(vm, dsH)
        GetType(Select_ViewModel_Base).GetField("_dm_Hyoujyun", flags).SetValue(vm, New DataManager_Hyoujyun(""))
        GetType(Select_ViewModel_Base).GetField("_ds_User", flags).SetValue(vm, New DataSet_User)
        GetType(Select_ViewModel_Base).GetField("_dm_User", flags).SetValue(vm, New DataManager_User(""))
        GetType(Select_ViewModel_KeisanSettei).GetField("_dsHyoujyun", flags).SetValue(vm, dsH)
        vm.lstMeisai = New List(Of Row_Select_Base)

        Assert.True(vm.getItemsSource())
        Assert.Equal({"国交省", "標準 : 2", "県"}, vm.lstMeisai.Select(Function(r) r.Name).ToArray)
        Assert.Equal({"国交省", "標準 : 2", "県"}, vm.lstMeisai.Select(Function(r) r.ID).ToArray)
        Assert.Equal({"", "KW2", "KW3"}, vm.lstMeisai.Select(Function(r) If(r.KeyWord, "")).ToArray)
    End Sub
End Class
