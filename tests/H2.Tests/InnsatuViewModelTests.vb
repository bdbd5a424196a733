Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Output keys of the printing part (H2Classes.ViewModel.SeKeisyo) on an in-memory design document: the line
''' list, the depth and root of a line, and the tables with the lines each holds that the unit-price table
''' statements walk (明細レコード番号); and the print view model's table list (全表一覧), the lines of the
''' level-unit check, the split of a document's lines by estimate with the frame keys of dic定数, the template
''' slots of a pattern, the free entries of the basic items, and which lines and compared records the preview shows. H2_Insatu_ViewModel's instance fields read Application.Current (WPF), so it is made without
''' running its initialisers.
''' </summary>
Public Class InnsatuViewModelTests

    Private Shared ReadOnly sd As New SkStringData

    Private Shared Function Line(count As Integer, parent As Integer, kubun As String, name As String) As Row_U000_U040
        Return New Row_U000_U040 With {.U000_L002_設計書階層カウントNo = count, .U000_L004_設計書階層親No = parent,
                                       .U040_A006_区分 = kubun, .U040_A011_名称 = name, .U040_M900_M_予備2 = ""}
    End Function

    ''' <summary>
    ''' 0 root 10 (直接工事費 of design 1), 1 work type under it, 2 table under that, 3 base price (D) in the table,
    ''' 4 a line under the expense root 31 that no line holds.
    ''' </summary>
    Private Shared Function Document() As List(Of Row_U000_U040)
        Return New List(Of Row_U000_U040) From {
            Line(10, 0, "", "本工事費"),
            Line(100, 10, "A", "土工"),
            Line(101, 100, "B", "掘削"),
            Line(102, 101, "D", "普通作業員"),
            Line(200, 31, "A", "交通誘導")}
    End Function

    <Fact>
    Public Sub MakeHyoList_GivesDepthRootKindAndParentOfEachLine()
        Dim dic As New Dictionary(Of Decimal, String)
        Assert.True(New SeKeisyo().MakeHyoList(True, dic, Document(), New Dictionary(Of String, Object)))

        Assert.Equal(5, dic.Count)
        Assert.Equal("0", sd.PrmGet(dic(0), "階層の深さ"))
        Assert.Equal("1", sd.PrmGet(dic(0), "設計番号"))
        Assert.Equal("2", sd.PrmGet(dic(2), "階層の深さ"))
        Assert.Equal("1", sd.PrmGet(dic(2), "親レコードID"))          ' parent by its index in the list
        Assert.Equal("直工積上", sd.PrmGet(dic(3), "明細種別"))
        Assert.Equal("掘削", sd.PrmGet(dic(2), "レベル名称"))
        ' A top line whose root no line holds points at the root number; root 3x is the 経費 side.
        Assert.Equal("31", sd.PrmGet(dic(4), "親レコードID"))
        Assert.Equal("経費積上", sd.PrmGet(dic(4), "明細種別"))
        Assert.Equal("31", sd.PrmGet(dic(4), "設計番号"))
    End Sub

    <Fact>
    Public Sub MakeHyoList_WithoutBasePrices_LeavesOutLinesOutsideABCI()
        Dim dic As New Dictionary(Of Decimal, String)
        Assert.True(New SeKeisyo().MakeHyoList(False, dic, Document(), Nothing))
        Assert.False(dic.ContainsKey(3))   ' 区分 D
        Assert.True(dic.ContainsKey(0))    ' empty 区分 counts as a table line
        Assert.Equal(4, dic.Count)
    End Sub

    <Fact>
    Public Sub LineDepth_FollowsParentsToTheRootNumber()
        Dim lst = Document()
        Dim dicIdx = SeKeisyo.IndexByCount(lst)
        Dim root As Integer
        Assert.Equal(3, SeKeisyo.LineDepth(lst, dicIdx, 3, root))
        Assert.Equal(10, root)
        Assert.Equal(1, SeKeisyo.LineDepth(lst, dicIdx, 4, root))
        Assert.Equal(31, root)
        Assert.Equal("経費明細", SeKeisyo.RootKind(21))
        Assert.Equal(50, SeKeisyo.RootSekkeiNo(21))
    End Sub

    <Fact>
    Public Sub MakeKaiso_ListsTheChosenLinesOfEachTableInOrder()
        Dim lst = Document()
        Dim dicItiran As New Dictionary(Of Decimal, String)
        Call New SeKeisyo().MakeHyoList(True, dicItiran, lst, Nothing)
        dicItiran.Remove(3)                  ' not chosen for output
        lst.Add(Line(103, 101, "E", "バックホウ"))
        dicItiran(5) = "階層の深さ=3;明細種別=直工積上;親レコードID=2"

        Dim dicKaiso As New Dictionary(Of Decimal, String)
        Dim dicHyo As New Dictionary(Of Decimal, String)
        Assert.True(New SeKeisyo().MakeKaiso(False, dicKaiso, dicHyo, dicItiran, lst, 1, 2, Nothing))

        Assert.False(dicKaiso.ContainsKey(0))                               ' above the start depth
        Assert.Equal("5", sd.PrmGet(dicHyo(2), "明細レコード番号"))         ' only the chosen line of table 2
        Assert.Equal("2", sd.PrmGet(dicHyo(1), "明細レコード番号"))
        Assert.Equal("True", sd.PrmGet(dicKaiso(5), "最終階層"))
        Assert.Equal("False", sd.PrmGet(dicKaiso(2), "最終階層"))
        Assert.Equal("バックホウ", sd.PrmGet(dicKaiso(5), "レベル名称"))    ' name filled in from the line
        Assert.False(dicHyo.ContainsKey(5))
    End Sub

    <Fact>
    Public Sub MakeKaiso_KeyThatIsNoLineIndex_Fails()
        Dim dicItiran As New Dictionary(Of Decimal, String) From {{9, "階層の深さ=1;親レコードID=10"}}
        Assert.False(New SeKeisyo().MakeKaiso(False, New Dictionary(Of Decimal, String), New Dictionary(Of Decimal, String),
                                              dicItiran, Document(), 0, 1, Nothing))
    End Sub

    Private Shared Function NewViewModel() As H2.Innsatu.H2_Insatu_ViewModel
        Return DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(H2.Innsatu.H2_Insatu_ViewModel)), H2.Innsatu.H2_Insatu_ViewModel)
    End Function

    <Fact>
    Public Sub TableList_FollowsTheTreeAndAddsRootsNoLineHolds()
        Dim lst As List(Of H2.Innsatu.ZenhyoList) = Nothing
        Assert.True(NewViewModel().G2_SS_MakeHyoList(False, Nothing, lst, Document(), "コード:名称/規格", Nothing, Nothing))

        Dim root = lst.Single(Function(z) z.明細種別 IsNot Nothing AndAlso z.明細種別.Contains("ルート"))
        Assert.Equal(31, root.ID)                                   ' 10 is held by a line, 31 is not
        Assert.Equal("経費ルートダミー", root.明細種別)
        Assert.DoesNotContain(lst, Function(z) z.レコードID = "3")  ' base price left out without blnMode
        Dim lines = lst.Where(Function(z) z.行番号 >= 0).ToList()
        Assert.Equal(New Integer() {0, 1, 2, 4}, lines.Select(Function(z) z.行番号).ToArray())
        Assert.Equal(2, lines(2).Level)
        Assert.Equal("直工積上", lines(2).明細種別)
        Assert.Equal(":掘削/", lines(2).Text)
        Assert.Equal("経費積上", lines(3).明細種別)
    End Sub

    <Fact>
    Public Sub StackedList_PutsRootsFirstThenTreeOrder()
        Dim a As New H2.Innsatu.ZenhyoList With {.明細種別 = "直工積上", .階層順 = 1}
        Dim b As New H2.Innsatu.ZenhyoList With {.明細種別 = "直工ルートダミー", .階層順 = 5}
        Dim c As New H2.Innsatu.ZenhyoList With {.明細種別 = "経費積上", .階層順 = 0}
        Dim result = NewViewModel().ZenhyoList_Tumiage_Select(New List(Of H2.Innsatu.ZenhyoList) From {a, b, c})
        Assert.Equal(New H2.Innsatu.ZenhyoList() {b, c, a}, result.ToArray())
    End Sub

    <Fact>
    Public Sub LevelCheckLines_ReadFromTheHandedOverParameters()
        Dim str明細 As String = "U000_L002_設計書階層カウントNo=100;A011_名称=土工;C010_数量=2.5" & vbCrLf & vbCrLf & "A011_名称=掘削;C010_数量=x"
        Dim lst = NewViewModel().階層単位チェックデータ準備_積算結果(str明細, Nothing)
        Assert.Equal(2, lst.Count)
        Assert.Equal(100, lst(0).U000_L002_設計書階層カウントNo)
        Assert.Equal(2.5D, lst(0).U040_C010_数量)
        Assert.Equal("掘削", lst(1).U040_A011_名称)
        Assert.Null(lst(1).U040_C010_数量)                           ' a value that is no number stays empty

        Dim dic As New Dictionary(Of String, Object) From {{"1", New Dictionary(Of String, Object) From {{"A011_名称", "土工"}}}}
        Assert.Equal("土工", NewViewModel().階層単位チェックデータ準備_発注図書(dic, Nothing).Single().U040_A011_名称)
    End Sub

    Private Shared Function EstimateLine(sekisan As Integer, count As Integer) As Row_U000_U040
        Return New Row_U000_U040 With {.U040_L001_積算No = sekisan, .U000_L002_設計書階層カウントNo = count, .U000_L005_設計書階引用ID = count}
    End Function

    ''' <summary>Lines of a design document with two estimates: 0 (lines 10, 11) and 1 (lines 20, 21).</summary>
    Private Shared Function TwoEstimates() As List(Of Row_U000_U040)
        Return New List(Of Row_U000_U040) From {EstimateLine(0, 10), EstimateLine(0, 11), EstimateLine(1, 20), EstimateLine(1, 21)}
    End Function

    <Fact>
    Public Sub LineLoad_TakesTheEstimateTheHostNames_AndStoresTheFrameKeys()
        ' The print window loads with (0) = 積算No of dic定数, (1) = -1 and 基準枠 1, as the comparison window does.
        Dim dic定数 As New Dictionary(Of String, Object) From {{"設計書No", 7}, {"積算No", 1}}
        Dim kijyun As New List(Of Row_U000_U040), taisyo As New List(Of Row_U000_U040)
        Dim dicL005 As New Dictionary(Of Integer, String)
        Dim int積算検索実指示 As Integer() = {-1, -1}
        NewViewModel().Load_Sekeisyo_Kijyun_Taisyo(TwoEstimates(), 7, 1, {1, -1}, int積算検索実指示, kijyun, taisyo, dic定数, dicL005)

        Assert.Equal({20, 21}, kijyun.Select(Function(r) r.U000_L002_設計書階層カウントNo.Value).ToArray())
        Assert.Empty(taisyo)
        Assert.Equal({1, -1}, int積算検索実指示)
        Assert.Equal("1", dicL005(21))
        Assert.Equal(1, dic定数("積算No"))
        ' The keys the Option settings (枠) and the expense lines read.
        Assert.Equal(1, dic定数("基準枠"))
        Assert.Equal(1, dic定数("基準積算"))
        Assert.Equal("1", dic定数("積算枠1"))
        Assert.Equal("使用しない", dic定数("積算枠2"))
    End Sub

    <Fact>
    Public Sub LineLoad_Frame2_MakesTheComparedEstimateTheBase()
        Dim dic定数 As New Dictionary(Of String, Object)
        Dim kijyun As New List(Of Row_U000_U040), taisyo As New List(Of Row_U000_U040)
        Dim dicL005 As New Dictionary(Of Integer, String)
        NewViewModel().Load_Sekeisyo_Kijyun_Taisyo(TwoEstimates(), 7, 2, {1, 0}, Nothing, kijyun, taisyo, dic定数, dicL005)

        Assert.Equal({10, 11}, kijyun.Select(Function(r) r.U000_L002_設計書階層カウントNo.Value).ToArray())
        Assert.Equal({20, 21}, taisyo.Select(Function(r) r.U000_L002_設計書階層カウントNo.Value).ToArray())
        Assert.Equal("1", dicL005(1000021))                        ' compared lines under ID + 1000000
        Assert.Equal(0, dic定数("基準積算"))
        Assert.Equal("1", dic定数("積算枠1"))
        Assert.Equal("0", dic定数("積算枠2"))
    End Sub

    <Fact>
    Public Sub TemplateSlots_UnusedSlotsHoldTheEmptyMark()
        ' The output loop (H2_Insatu.DispPreview Disp_Preview) skips slot "0" and reads the template of every other slot.
        Dim lst As New List(Of H2.Innsatu.TemplateProperty) From {
            New H2.Innsatu.TemplateProperty With {.テンプレートID = "T01"}, New H2.Innsatu.TemplateProperty With {.テンプレートID = "T02"}}
        Dim strTemplateID(10) As String
        NewViewModel().strTemplateID_Set(strTemplateID, lst)

        Assert.Equal({"T01", "T02"}, strTemplateID.Take(2).ToArray())
        Assert.All(strTemplateID.Skip(2), Sub(id) Assert.Equal("0", id))
        Assert.Equal(11, strTemplateID.Length)
    End Sub

    <Fact>
    Public Sub ComparisonCodeCheck_GroupsTheListedLinesByDetailID()
        Dim lst = Document()
        lst(1).U040_A001_明細ID = "A01"
        lst(4).U040_A001_明細ID = "A01"
        lst(2).U040_A004_ユーザーID = "U9"
        Dim dicHyo As New Dictionary(Of Decimal, String)
        Call New SeKeisyo().MakeHyoList(True, dicHyo, lst, Nothing)
        Dim vm = DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(H2.Innsatu.H2_Insatu_ViewModelCodeTukekae)), H2.Innsatu.H2_Insatu_ViewModelCodeTukekae)
        Dim dicA004 As New Dictionary(Of String, String)
        Assert.True(vm.CodeDouituCheck_Jyunbi(lst, dicHyo, dicA004))
        Assert.Equal("1,4", dicA004("A01"))
        Assert.Equal("2", dicA004("U9"))      ' no 明細ID: grouped by the user ID
    End Sub

    ''' <summary>
    ''' A template range split as the first-commit callers split it (H2_InsatuSttei_UC.MouseOperation.vb's TemplateRangeAdjust, dispPage_GyoHeight,
    ''' Excel数式配置: Integer variables for column and row): "B3:F10" gives columns 2 to 6 (5 wide) and rows 3 to 10;
    ''' a caller holding the column as text still gets the letters.
    ''' </summary>
    <Fact>
    Public Sub ExcelColRowBunkatu_IntegerVariablesGetColumnAndRowNumbers()
        Dim intColFrom, intRowFrom, intColTo, intRowTo As Integer
        NewViewModel().ExcelColRowBunkatu("B3", intColFrom, intRowFrom)
        NewViewModel().ExcelColRowBunkatu("$F$10", intColTo, intRowTo)
        Assert.Equal({2, 3, 6, 10}, {intColFrom, intRowFrom, intColTo, intRowTo})
        Dim strCol As String = "", strRow As String = ""
        NewViewModel().ExcelColRowBunkatu("AB40", strCol, strRow)
        Assert.Equal("AB|40", strCol & "|" & strRow)
    End Sub

    ''' <summary>
    ''' A free entry (任意登録項目) named after a basic item but stored under another field name keeps its item name
    ''' when the read rebuilds it, so reading again still finds the basic item and adds no extra item.
    ''' </summary>
    <Fact>
    Public Sub KihonkoumokuRead_FreeEntryOfABasicItemStaysThatItem()
        Dim vm = NewViewModel()
        GetType(H2.Innsatu.H2_Insatu_ViewModel).GetField("_ViewModel_Innsatu1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(vm, New ViewModel_Innsatu)
        Dim ds As New DataSet_Sekkeisyo
        ds.T030.AddT030Row(ds.T030.NewT030Row())
        Dim dic設定値 As New Dictionary(Of String, Object) From {{"任意登録項目", "フィールド名=F1;項目名=事業名;項目値=x"}}
        Dim dic基本項目 As New Dictionary(Of String, String), dic追加項目 As New Dictionary(Of String, String)

        Assert.True(vm.SekkeisyoKihonkoumoku_Read(dic設定値, ds, Nothing, New Dictionary(Of String, Object), dic基本項目, dic追加項目, True))
        Assert.True(vm.SekkeisyoKihonkoumoku_Read(dic設定値, ds, Nothing, New Dictionary(Of String, Object), dic基本項目, dic追加項目, True))
        Assert.Empty(dic追加項目)
    End Sub

    Private Shared Function CallHyoji(vm As H2.Innsatu.H2_Insatu_ViewModelHyoji, method As String, args As Object()) As Object
        Return GetType(H2.Innsatu.H2_Insatu_ViewModelHyoji).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(vm, args)
    End Function

    Private Shared Function NewHyoji() As H2.Innsatu.H2_Insatu_ViewModelHyoji
        Return DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(H2.Innsatu.H2_Insatu_ViewModelHyoji)), H2.Innsatu.H2_Insatu_ViewModelHyoji)
    End Function

    ''' <summary>A trailing comma in 指定文字を名称に含む行を非表示 hides only the named rows, not every expense row.</summary>
    <Fact>
    Public Sub HideByName_TrailingCommaKeepsOtherExpenseRows()
        Dim tp As New H2.Innsatu.TemplateProperty With {.帳票種類 = "1", .定義情報 = "指定文字を名称に含む行を非表示=契約保証費,;"}
        Dim rec As New Row_U000_U040 With {.U040_A006_区分 = "A", .U040_A011_名称 = "共通仮設費", .U040_C010_数量 = 1D, .U040_C012_金額 = 100D}
        Dim args As Object() = {tp, 0, "明細種別=経費積上;階層の深さ=1", rec, New Dictionary(Of String, String), New List(Of Row_U000_U040) From {rec},
                                100, New Dictionary(Of Integer, Integer), New List(Of Row_U000_U040), rec, New Dictionary(Of Decimal, String)}
        Assert.True(CBool(CallHyoji(NewHyoji(), "Syosaijyoho_SyuturyokuHantei", args)))
    End Sub

    ''' <summary>A table-end row (key 12000000) of a comparison takes the compared record that dicL002_L003 maps its parent to.</summary>
    <Fact>
    Public Sub TableEndRow_TakesTheMappedComparedRecord()
        Dim vm = NewHyoji()
        vm._dic定数 = New Dictionary(Of String, Object) From {{"基準枠", 1}}
        Dim kijyun As New List(Of Row_U000_U040) From {New Row_U000_U040, New Row_U000_U040}
        Dim taisyo As New List(Of Row_U000_U040) From {New Row_U000_U040, New Row_U000_U040, New Row_U000_U040}
        Dim tp As New H2.Innsatu.TemplateProperty With {.帳票種類 = "2", .定義情報 = ""}
        Dim args As Object() = {"親レコードID=1", 12000000, 0, tp, "", "", "", "", "親レコードID=1", kijyun, Nothing, taisyo, Nothing,
                                New Dictionary(Of Integer, Integer) From {{1, 2}}}
        Assert.Equal(1, CInt(CallHyoji(vm, "MeisaisyuturyokuHantei", args)))
        Assert.Same(taisyo(2), args(12))
    End Sub

    ''' <summary>The last row of the print area reaches the caller's variable, as ExcelCopyPageSetup hands it in.</summary>
    <Fact>
    Public Sub PrintAreaLastRow_ReachesTheCallersVariable()
        Dim sheet = New Microsoft.Office.Interop.Excel.Application().Workbooks.Add().Sheets.Add()
        sheet.PageSetup.PrintArea = "$A$1:$H$40"
        Dim intRow As Integer = 0
        Assert.True(NewViewModel().ExcelSheetPageCyoSyutoku(sheet, intRow))
        Assert.Equal(40, intRow)
    End Sub

    ''' <summary>A 設計書No with no 区分 10 rows gives no text, not the text "False".</summary>
    <Fact>
    Public Sub TotalQuantityText_WithoutRowsOfKind10_IsEmpty()
        Dim vm = DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(H2.Innsatu.Innsatu_ViewModel_Keihi)), H2.Innsatu.Innsatu_ViewModel_Keihi)
        vm._dsSekkeisyo = New DataSet_Sekkeisyo
        vm._dsSagyo = New DataSet_Sagyo
        Dim t041 = vm._dsSekkeisyo.T041.NewT041Row() : t041.L000_設計書No = 2 : t041.I000_区分_Minus1_明細_5_共通基礎単価_6_共通損料単価 = 10 : vm._dsSekkeisyo.T041.AddT041Row(t041)
        Dim u041 = vm._dsSagyo.U041.NewU041Row() : u041.L000_設計書No = 2 : u041.I000_区分_1_明細_5_共通基礎単価_6_共通損料単価 = 10 : vm._dsSagyo.U041.AddU041Row(u041)
        Dim load = GetType(H2.Innsatu.Innsatu_ViewModel_Keihi).GetMethod("load総量集計表", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Equal("", load.Invoke(vm, New Object() {1}))
    End Sub

End Class
