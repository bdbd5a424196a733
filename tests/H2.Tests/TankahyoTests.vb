Imports System.IO
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules part 007 (H2.Tankahyo, unit-price tables) rests on that need no WPF type. The automatic-posting modes
''' (自動積上_*) read the parameter-center settings the caller hands in dicNet as H2_SP_Yobidashi.12 does: the
''' attribute names from the first "|"-record, the values of each record, the record's period against 歩掛年月, then
''' one attribute (条件タイトル). The 年度改訂 test mode reads its old/new CSV lines from a text file.
''' </summary>
Public Class TankahyoTests

    Private ReadOnly sd As New SkStringData
    Private ReadOnly skdic As New SkClasses.Common.Dictionary

    ' Two records of 条件付合完全一致判定条件タイトル指定機能: one valid in FY2019, one from FY2020 on.
    Private Const strSetting As String =
        "単価表[コード]B3K00011-422510-00[条件タイトル]ブロック種類[開始年月日]2019/04/01[終了年月日]2020/03/31|" &
        "単価表[コード]B3K00011-422510-00[条件タイトル]ブロック規格[開始年月日]2020/04/01[終了年月日]"

    ''' <summary>The 条件タイトル of the records valid for 歩掛年月, read as the 広島 rule reads them.</summary>
    Private Function 有効な条件タイトル(ByVal str歩掛年月 As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim strSplit() As String = Split(strSetting, "|")
        Dim str属性名配列() As String = sd.ParameterCenter属性名配列(strSplit(0))
        For Each item In strSplit
            Dim 属性配列() As String = sd.ParameterCenter値取出(item, str属性名配列)
            If sd.ParameterCenter値取出_有効範囲判定(str歩掛年月, 属性配列) Then
                lst.Add(sd.ParameterCenter値取出(item, str属性名配列, "条件タイトル"))
            End If
        Next
        Return lst
    End Function

    <Fact>
    Public Sub AutoPosting_PicksTheConditionTitleOfTheRecordValidOnTheCostingDate()
        Assert.Equal({"ブロック種類"}, 有効な条件タイトル("2019/10/01").ToArray)
        Assert.Equal({"ブロック規格"}, 有効な条件タイトル("2021/04/01").ToArray)
        ' The period ends are inclusive.
        Assert.Equal({"ブロック種類"}, 有効な条件タイトル("2020/03/31").ToArray)
        Assert.Equal({"ブロック規格"}, 有効な条件タイトル("2020/04/01").ToArray)
        ' Before every period nothing applies; a blank date does not filter.
        Assert.Empty(有効な条件タイトル("2018/04/01"))
        Assert.Equal(2, 有効な条件タイトル("").Count)
    End Sub

    <Fact>
    Public Sub AutoPosting_RecordValues_AreNameTabValue_InTheOrderOfTheFirstRecordsNames()
        Dim names() As String = sd.ParameterCenter属性名配列(Split(strSetting, "|")(0))
        Dim vals() As String = sd.ParameterCenter値取出(Split(strSetting, "|")(1), names)
        Assert.Equal(names.Length, vals.Length)
        ' H2_ViewModelClass.20 compares the code with the second part of an entry.
        Assert.Equal("B3K00011-422510-00", Split(vals(0), vbTab)(1))
        Assert.Equal("ブロック規格", Split(vals(1), vbTab)(1))
        ' An attribute the record leaves blank reads as "" and its value does not run into the next attribute.
        Assert.Equal("", Split(vals(3), vbTab)(1))
        Assert.Equal("2020/04/01", sd.ParameterCenter値取出(Split(strSetting, "|")(1), names, "開始年月日"))
    End Sub

    <Fact>
    Public Sub ParameterCenterSettings_NestedKeyword_ReadsTheValue_OrEmptyWhenASectionIsMissing()
        Dim dic自動計上 As New Dictionary(Of String, Object) From {{"条件設定チェックフラグ", "使用する"}}
        Dim dic優先順 As New Dictionary(Of String, Object) From {{"自動計上設定", dic自動計上}}
        Assert.Equal("使用する", skdic.valueGet2(dic優先順, "自動計上設定[,]条件設定チェックフラグ"))
        Assert.Equal("", skdic.valueGet2(dic優先順, "基本入力設定[,]工種別歩掛年月日"))
        Assert.Null(skdic.ValueGet(dic優先順, "適用基準単価"))
    End Sub

    <Fact>
    Public Sub YearRevisionTestMode_ReadsTheFileLineByLine()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2tankahyo_" & Guid.NewGuid.ToString("N") & ".txt")
        Try
            File.WriteAllText(path, "旧CSV a" & vbCrLf & "b" & vbCrLf & "新CSV c" & vbCrLf, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim strLines() As String = {}
            Assert.True(New SkClasses.Common.SkFile.SkFile().Textfile_Input(path, strLines))
            Assert.Equal({"旧CSV a", "b", "新CSV c"}, strLines)
        Finally
            If File.Exists(path) Then File.Delete(path)
        End Try
        Dim missing() As String = {"x"}
        Assert.False(New SkClasses.Common.SkFile.SkFile().Textfile_Input(path, missing))
        Assert.Empty(missing)
    End Sub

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
        ' The columns H2_SP_JyokenJIdo.16 reads: 3 the title number, 6 "基準", 7 the formula (base detail), 8 the code.
        Dim c() As String = Split(rows(1), vbTab)
        Assert.Equal({"タイトル1", "1", "人力[_]人力(夜間)", "基準", "D099150000011000000000", "D081013100000000000000"}, {c(3), c(4), c(5), c(6), c(7), c(8)})
        ' A row without its own base item takes the one of the row before (no "基準").
        Assert.Equal("", Split(rows(2), vbTab)(6))

        ' 新一覧定義の適用 (H2_SP_JyokenJIdo.15) puts the list choice of column 10 on the condition sets whose choice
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

        ' dic追加コンボリスト_準備 (H2_SP_JyokenJIdo.15) takes each row's entry as Get_Parameter_sub reads it.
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
