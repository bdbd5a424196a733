Imports System.Collections
Imports Xunit
Imports H2.Sekisan

''' <summary>
''' The start chain of the program (005 ApplicationSub) and the search / selection rules (006) that need no
''' WPF type.
''' </summary>
Public Class SekisanSelectTests

    ''' <summary>
    ''' The global stage stores loggers, variables and protection once; a second call (a COM host calling again)
    ''' keeps the instances the windows already hold.
    ''' </summary>
    <Fact>
    Public Sub GlobalStageKeepsSharedInstances()
        Dim props As New Hashtable
        Dim app As New ApplicationSub
        Assert.True(app.Application_Startup_Global(props))
        Dim filelog = TryCast(props("filelog"), SkClasses.Common.SkLog.SKFileLog)
        Assert.NotNull(filelog)
        Assert.False(String.IsNullOrEmpty(filelog.strLogFile))
        Assert.IsType(Of SkClasses.Common.SkLog.SKEventLog)(props("eventlog"))
        Assert.IsType(Of SkClasses.Common.SkLog.SKMessageLog)(props("messagelog"))
        Assert.IsType(Of H2Classes.Model.Global_Variable)(props("variable"))
        Assert.Same(SkProtection.SkProtection.SkProtection_GI.Instance, props("protect"))

        Dim variable = props("variable")
        Assert.True(New ApplicationSub().Application_Startup_Global(props))
        Assert.Same(filelog, props("filelog"))
        Assert.Same(variable, props("variable"))
    End Sub

    ''' <summary>The data stage makes the shared data sets and dic_calc_data once and keeps them on later calls.</summary>
    <Fact>
    Public Sub DataStageKeepsSharedDataSets()
        Dim props As New Hashtable
        Dim app As New ApplicationSub
        Assert.True(app.Application_Startup_Data(props))
        Dim ds = props("dataset_sekkeisyo")
        Assert.IsType(Of H2Classes.Model.DataSet_Sekkeisyo)(ds)
        Assert.IsType(Of Dictionary(Of String, Integer))(props("dic_calc_data"))
        Assert.IsType(Of List(Of H2Classes.Model.Row_TankaSyurui))(props("lst_tankasyurui"))
        Assert.IsType(Of List(Of H2Classes.Model.Row_TankaName))(props("lst_tankaname"))
        CType(props("dic_calc_data"), Dictionary(Of String, Integer))("Sekkeisyo_Sekisan_Dataset_No") = 3
        Assert.True(app.Application_Startup_Data(props))
        Assert.Same(ds, props("dataset_sekkeisyo"))
        Assert.Equal(3, CType(props("dic_calc_data"), Dictionary(Of String, Integer))("Sekkeisyo_Sekisan_Dataset_No"))
    End Sub

    ''' <summary>自動読込定義自動選択: the definition of the caller's prefecture (characters 6-7), else none.</summary>
    <Fact>
    Public Sub PdfDefinitionFollowsPrefecture()
        Dim names = {"自動読込_1301A01", "その他", "自動読込_2701B02", "自動読込_27短"}
        Assert.Equal("自動読込_2701B02", H2.PDFConv.AutoSelectPDFConv.SelectPatternID(names, "27"))
        Assert.Equal("自動読込_1301A01", H2.PDFConv.AutoSelectPDFConv.SelectPatternID(names, ""))
        Assert.Equal("", H2.PDFConv.AutoSelectPDFConv.SelectPatternID(names, "40"))
    End Sub

    ''' <summary>The build-up is carried over unless the parameter center's flag says otherwise.</summary>
    <Fact>
    Public Sub JidouTumiageCarryOverFlag()
        Dim vm As New H2.Kiniri.Kiniri_ViewModel_JidouTumiage
        Dim prm As New Dictionary(Of String, Object)
        Assert.True(vm.JidouTumiage_Jyouken(prm))
        Assert.Equal("1", CType(prm("自動計上設定"), Dictionary(Of String, Object))("引継ぎによる自動計上フラグ"))
        Assert.True(vm.JidouTumiage_Hikitugi(prm))
        CType(prm("自動計上設定"), Dictionary(Of String, Object))("引継ぎによる自動計上フラグ") = "0"
        Assert.False(vm.JidouTumiage_Hikitugi(prm))
        Assert.False(vm.JidouKeihiJyoken_Hikitugi(prm))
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
