Imports System.Collections
Imports Xunit
Imports H2.Sekisan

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

End Class
