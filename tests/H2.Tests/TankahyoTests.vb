Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules part 007 (H2.Tankahyo, unit-price tables) rests on that need no WPF type: the additional data ("csv+") and
''' the condition choices of the condition maintenance (ViewModel_Hosyu_Jyoken, H2_SP_JyokenJIdo).
''' </summary>
Public Class TankahyoTests

    Private ReadOnly sd As New SkStringData

    ' ---- Additional data ("csv+") of the condition maintenance: H2.Tankahyo.ViewModel_Hosyu_Jyoken ----

    Private Shared Function CsvRow(ByVal no As String, ByVal jyoken As String, ByVal disp As String, ByVal kijyun As String) As H2Classes.Model.SP_CsvPlus
        Return New H2Classes.Model.SP_CsvPlus With {.No = no, .条件番号 = jyoken, .表示項目名 = disp, .基準項目名 = kijyun, .判定式 = "", .基準明細コード = ""}
    End Function

    ''' <summary>H2_SP_JyokenJIdo without its constructor (which reads Application.Current, absent under Mono).</summary>
    Private Shared Function JyokenJIdo() As H2.Tankahyo.H2_SP_JyokenJIdo
        Dim o = DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(H2.Tankahyo.H2_SP_JyokenJIdo)), H2.Tankahyo.H2_SP_JyokenJIdo)
        For Each f In GetType(H2.Tankahyo.H2_SP_JyokenJIdo).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If f.FieldType Is GetType(SkStringData) Then f.SetValue(o, New SkStringData)
        Next
        Return o
    End Function

    <Fact>
    Public Sub AdditionalData_WrittenRows_AreReadBackByTheConditionReaders()
        ' The rows the condition window (一覧定義編集 / 追加データ編集) writes on OK.
        Dim vm As New H2.Tankahyo.ViewModel_Hosyu_Jyoken
        Dim r1 = CsvRow("1", "1", "人力(夜間)", "人力")
        r1.基準明細コード = "D099150000011000000000" : r1.置換明細コード = "D081013100000000000000"
        r1.一覧定義_選択列 = "費目=施設利用料" : r1.表示順 = "1"
        Dim r2 = CsvRow("2", "3", "再生ｸﾗｯｼｬﾗﾝ RC-40", "")
        r2.判定式 = "条件選択番号=1,2" : r2.パラメータ = "単価係数=1.05"
        Dim strCsv As String = ""
        vm.Set_CsvPlusParameter(New List(Of H2Classes.Model.SP_CsvPlus) From {r1, r2}, strCsv, "B3K00011-422510-00", "歩車道境界ブロック")
        Dim rows() As String = Split(strCsv, vbCrLf)
        Assert.Equal(3, rows.Length)
        ' The header's fifth field "1": the rows carry their display order.
        Assert.Equal("1", Split(rows(0), vbTab)(4))
        ' The columns H2_SP_JyokenJIdo.条件追加データ取込 reads: 3 the title number, 6 "基準", 7 the formula (base detail), 8 the code.
        Dim c() As String = Split(rows(1), vbTab)
        Assert.Equal({"タイトル1", "1", "人力[_]人力(夜間)", "基準", "D099150000011000000000", "D081013100000000000000"}, {c(3), c(4), c(5), c(6), c(7), c(8)})
        ' A row without its own base item takes the one of the row before (no "基準").
        Assert.Equal("", Split(rows(2), vbTab)(6))

        ' 新一覧定義の適用 (H2_SP_JyokenJIdo.条件追加_sub) puts the list choice of column 10 on the condition sets whose choice
        ' of that condition is the row's base item.
        Dim sets As New List(Of H2Classes.Model.JyokenClass) From {
            New H2Classes.Model.JyokenClass With {.J1_data = "人力"}, New H2Classes.Model.JyokenClass With {.J1_data = "機械"}}
        Dim apply = GetType(H2.Tankahyo.H2_SP_JyokenJIdo).GetMethod("新一覧定義の適用", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim j = JyokenJIdo()
        For Each row In rows
            Assert.True(CBool(apply.Invoke(j, New Object() {row, sets})))
        Next
        Assert.Equal("施設利用料", sd.PrmGet(sets(0).Itiran, "費目", ","))
        Assert.True(String.IsNullOrEmpty(sets(1).Itiran))

        ' dic追加コンボリスト_準備 (H2_SP_JyokenJIdo.条件追加_sub) takes each row's entry as Get_Parameter_sub reads it.
        Dim back As New List(Of H2Classes.Model.SP_CsvPlus)
        vm.Get_Parameter(Nothing, Nothing, Nothing, Nothing, back, "", strCsv, "", Nothing)
        Assert.Equal(2, back.Count)
        Assert.Equal({"B3K00011-422510-00", "1", "人力(夜間)", "人力", "D099150000011000000000", "D081013100000000000000", "費目=施設利用料", "1"},
                     {back(0).単価表コード, back(0).条件番号, back(0).表示項目名, back(0).基準項目名, back(0).基準明細コード, back(0).置換明細コード, back(0).一覧定義_選択列, back(0).表示順})
        Assert.Equal({"3", "再生ｸﾗｯｼｬﾗﾝ RC-40", "", "条件選択番号=1,2", "単価係数=1.05"},
                     {back(1).条件番号, back(1).表示項目名, back(1).基準項目名, back(1).判定式, back(1).パラメータ})
    End Sub

    <Fact>
    Public Sub AdditionalData_HeaderShortRowsAndNonConditionRows_AreNotRead()
        Dim vm As New H2.Tankahyo.ViewModel_Hosyu_Jyoken
        Dim header As String = H2.Tankahyo.ViewModel_Hosyu_Jyoken.CsvPlusHeader
        Dim lst As New List(Of H2Classes.Model.SP_CsvPlus)
        Dim no As Integer = 0
        Dim dics As New Dictionary(Of Integer, String)
        Dim komoku As String = "前"
        Assert.False(vm.Get_Parameter_sub(header, header, no, dics, komoku, Nothing, lst, Nothing))
        Assert.False(vm.Get_Parameter_sub(header, "a" & vbTab & "1" & vbTab & "b", no, dics, komoku, Nothing, lst, Nothing))
        Assert.False(vm.Get_Parameter_sub(header, String.Join(vbTab, {"a", "1", "b", "単位", "x", "y", "", ""}), no, dics, komoku, Nothing, lst, Nothing))
        Assert.Empty(lst)
        Assert.Equal(0, no)
        ' A condition row (here the eight-field form: name at 4, "基準" at 5, formula and code at 6 and 7) is counted,
        ' kept under its number and its base item name remembered.
        Dim row As String = String.Join(vbTab, {"C", "1", "名", "タイトル02", "人力[_]人力(夜間)", "基準", "D1", "D2"})
        Assert.True(vm.Get_Parameter_sub(header, row, no, dics, komoku, Nothing, lst, Nothing))
        Assert.Equal(1, no)
        Assert.Equal(row, dics(1))
        Assert.Equal("人力", komoku)
        Assert.Equal({"2", "人力(夜間)", "D1", "D2"}, {lst(0).条件番号, lst(0).表示項目名, lst(0).基準明細コード, lst(0).置換明細コード})
    End Sub

    <Fact>
    Public Sub AdditionalData_Check_WantsConditionNumber1To13AndADisplayName()
        Dim vm As New H2.Tankahyo.ViewModel_Hosyu_Jyoken
        Assert.Equal("", vm.CsvPlusチェック(New List(Of H2Classes.Model.SP_CsvPlus) From {CsvRow("1", "13", "a", "")}))
        Assert.StartsWith("1行目", vm.CsvPlusチェック(New List(Of H2Classes.Model.SP_CsvPlus) From {CsvRow("1", "14", "a", "")}))
        Assert.StartsWith("2行目", vm.CsvPlusチェック(New List(Of H2Classes.Model.SP_CsvPlus) From {CsvRow("1", "1", "a", ""), CsvRow("2", "2", " ", "")}))
    End Sub

    <Fact>
    Public Sub ConditionChoices_AreTheDistinctValuesOfTheCondition_AndThePathLeadsToTheBaseItem()
        Dim vm As New H2.Tankahyo.ViewModel_Hosyu_Jyoken
        Dim lst As New List(Of H2Classes.Model.JyokenClass) From {
            New H2Classes.Model.JyokenClass With {.J1_data = "機械", .J2_data = "大"},
            New H2Classes.Model.JyokenClass With {.J1_data = "人力", .J2_data = "小"},
            New H2Classes.Model.JyokenClass With {.J1_data = "機械", .J2_data = "小"}}
        Dim strOut As String = ""
        vm.Make_Dic選択項目(2, "基準項目名", lst, strOut)
        Assert.Equal("大" & vbCrLf & "小", strOut)
        Dim str判定式 As String = "", strErr As String = ""
        Assert.Equal("人力/小", vm.get_条件階層(lst, 2, "小", str判定式, strErr, Nothing, ""))
        Assert.Equal("条件選択番号=2,2", str判定式)
        Assert.Equal("", strErr)
        Assert.Equal("", vm.get_条件階層(lst, 2, "中", str判定式, strErr, Nothing, ""))
        Assert.NotEqual("", strErr)
    End Sub

End Class
