Imports System.Runtime.Serialization
Imports H2.Kihon
Imports H2Classes.Model
Imports Xunit

''' <summary>
''' Rules of part 002 (H2.Kihon) that need no WPF type. KeisanSettei_LoadAndSave's constructor reads
''' Application.Current (WPF), so its instance is made without running the constructor.
''' </summary>
Public Class KihonTests

    Private Shared Function NewLoadAndSave() As KeisanSettei_LoadAndSave
        Return DirectCast(FormatterServices.GetUninitializedObject(GetType(KeisanSettei_LoadAndSave)), KeisanSettei_LoadAndSave)
    End Function

    <Fact>
    Public Sub 計算設定_XmlRoundTrip_KeepsHeaderAndRows()
        Dim header As New Row_KeisanSettei_Header With {.設計書No = 12, .積算No = 2, .計算設定ID = "K01"}
        header.Row_KeisanSettei_Meisai1.Add(New Row_KeisanSettei_Meisai With {.名称_ID = "労務費_配管工_補正率", .分類１ = "配管工の労務単価補正", .分類２ = "補正率", .設定値 = "0.04"})
        header.Row_KeisanSettei_Meisai1.Add(New Row_KeisanSettei_Meisai With {.名称_ID = "マイナス金額端数処理", .設定区分 = "端数処理_明細_単価", .設定値 = "-1"})

        Dim sut = NewLoadAndSave()
        Dim xml As String = Nothing
        Assert.True(sut.Keisansetei_Hozon_Main(xml, header))

        Dim back As Row_KeisanSettei_Header = Nothing
        Assert.True(sut.Keisansetei_Read_Main(xml, back))
        Assert.Equal(12, back.設計書No)
        Assert.Equal(2, back.積算No)
        Assert.Equal("K01", back.計算設定ID)
        Assert.Equal(2, back.Row_KeisanSettei_Meisai1.Count)
        Assert.Equal("0.04", back.Row_KeisanSettei_Meisai1(0).設定値)
        Assert.Equal("配管工の労務単価補正", back.Row_KeisanSettei_Meisai1(0).分類１)
        Assert.Equal(-1, back.Row_KeisanSettei_Meisai1(1).Get設定値ToInteger())
    End Sub

    <Fact>
    Public Sub 計算設定_ReadOfBrokenXml_ReturnsFalse()
        Dim back As Row_KeisanSettei_Header = Nothing
        Assert.False(NewLoadAndSave().Keisansetei_Read_Main("<Row_KeisanSettei_Header><", back))
    End Sub

    <Fact>
    Public Sub Get設定値_WithoutData_FailsWithMessage()
        Dim prm As New Dictionary(Of String, Object) From {{"設定項目ID", "マイナス金額端数処理"}}
        Assert.False(NewLoadAndSave().Get設定値(prm))
        Assert.Equal("計算設定データが存在しません。", prm("ErrorMessage"))
        Assert.Equal("", prm("結果"))
    End Sub

    <Fact>
    Public Sub 明細数量端数処理with有効桁_AddsSignificantDigitItems()
        Dim items As New 明細数量端数処理with有効桁ItemsList
        Dim base As New 明細数量端数処理ItemsList
        ' 有効４桁 to 有効１桁, each with 切り上げ / 切り捨て / 四捨五入; the 機械運転 combo stores the item's 名称.
        Assert.Equal(base.Count + 12, items.Count)
        Dim p = items.Single(Function(x) x.名称 = "有効４桁切り上げ")
        Assert.Equal(4, p.端数処理有効桁)
        Assert.Equal(4, p.端数処理丸め桁)
        Assert.True(p.自動位下げ)
        ' HasuKeisan rounds a chosen item by its digits.
        Assert.Equal(12.3D, Hasu(12.3456D, items.Single(Function(x) x.名称 = "有効３桁切り捨て").名称, 0))
    End Sub

    <Fact>
    Public Sub 計算設定明細_設定値Conversions()
        Dim row As New Row_KeisanSettei_Meisai With {.設定値 = "1"}
        Assert.Equal(1, row.Get設定値ToVB6Boolean())
        row.設定値 = "True"
        Assert.Equal(1, row.Get設定値ToVB6Boolean())
        row.設定値 = "2.5"
        Assert.Equal(2.5F, row.Get設定値ToSingle())
        Assert.Equal(0, row.Get設定値ToInteger())
        row.設定値 = Nothing
        Assert.Equal(0D, row.Get設定値ToDecimal())
    End Sub

    ' ---- HasuKeisan (端数処理): the setting-name form 端数処理計算(値, 設定値, マイナス数量端数処理, 結果, エラー) ----
    ' マイナス数量端数処理: 0 = VB6 位下げ path, 1 = rounding on the absolute value, 2 = on the signed value.

    Private Shared Function Hasu(ByVal value As Decimal, ByVal setting As String, ByVal minusMode As Integer) As Decimal
        Dim result As Decimal
        Dim message As String = Nothing
        Assert.True(New HasuKeisan().端数処理計算(value, setting, minusMode, result, message), message)
        Return result
    End Function

    <Fact>
    Public Sub HasuKeisan_ByDigit_EachMethod()
        Dim sut As New HasuKeisan
        ' Get端数処理計算結果(値, 方法, 丸め桁, 有効桁, マイナス数量端数処理)
        Assert.Equal(12.35D, sut.Get端数処理計算結果(12.345D, "四捨五入", 2, 0, True))
        Assert.Equal(12.4D, sut.Get端数処理計算結果(12.31D, "切り上げ", 1, 0, True))
        Assert.Equal(12.3D, sut.Get端数処理計算結果(12.39D, "切り捨て", 1, 0, True))
        Assert.Equal(12340D, sut.Get端数処理計算結果(12345D, "切り捨て", -1, 0, True))
        Assert.Equal(2D, sut.Get端数処理計算結果(2.5D, "JIS四捨五入", 0, 0, True))
        Assert.Equal(12.345D, sut.Get端数処理計算結果(12.345D, "処理しない", 1, 0, True))
        ' 自動位下げ False first cuts one digit below, so 12.349 rounds as 12.34.
        Assert.Equal(12.3D, sut.Get端数処理計算結果(12.349D, "四捨五入", 1, 0, True, False))
        Assert.Equal(12.3D, sut.Get端数処理計算結果(12.349D, "四捨五入", 1, 0, True, True))
        Assert.Equal(12.4D, sut.Get端数処理計算結果(12.35D, "四捨五入", 1, 0, True, False))
    End Sub

    <Fact>
    Public Sub HasuKeisan_NegativeValues_ByMode()
        Dim sut As New HasuKeisan
        ' On the absolute value: -12.35 -> -12.4. VB6 form: +0.05 then 切り捨て -> -12.3.
        Assert.Equal(-12.4D, sut.Get端数処理計算結果(-12.35D, "四捨五入", 1, 0, True))
        Assert.Equal(-12.3D, sut.Get端数処理計算結果VB6(-12.35D, "四捨五入", 1, 0))
        Assert.Equal(-12300D, Hasu(-12345D, "10000円以上は100円止め,10000円未満は10円止め", 2))
        Assert.Equal(-9870D, Hasu(-9876D, "10000円以上は100円止め,10000円未満は10円止め", 1))
    End Sub

    <Fact>
    Public Sub HasuKeisan_SpecialRules()
        Assert.Equal(12300D, Hasu(12345D, "10000円以上は100円止め,10000円未満は10円止め", 1))
        Assert.Equal(9870D, Hasu(9876D, "10000円以上は100円止め,10000円未満は10円止め", 1))
        Assert.Equal(123000D, Hasu(123456D, "10万円以上1000円止め,1万円以上有効3桁", 1))
        Assert.Equal(12D, Hasu(12.7D, "率あり・率なし", 0))
        Assert.Equal(1235000D, Hasu(1234001D, "100万円以上は1000円未満切り上げ,10万円以上は100円未満切り上げ,1万円以上は10円未満切り上げ", 1))
    End Sub

    <Fact>
    Public Sub HasuKeisan_BlankOrUnknownSetting_Fails()
        Dim sut As New HasuKeisan
        Dim result As Decimal
        Dim message As String = Nothing
        Assert.False(sut.端数処理計算(5.5D, "", 1, result, message))
        Assert.Equal(5.5D, result)
    End Sub

    <Fact>
    Public Sub HasuKeisan_SignificantDigits()
        Dim sut As New HasuKeisan
        ' 有効桁 3: 123456 -> 123000 (切り捨て), 0 keeps 0.
        Assert.Equal(123000D, sut.Get端数処理計算結果(123456D, "切り捨て", 0, 3, True))
        Assert.Equal(124000D, sut.Get端数処理計算結果(123456D, "切り上げ", 0, 3, True))
        Assert.Equal(0D, sut.Get端数処理計算結果(0D, "切り上げ", 0, 3, True))
        ' VB6 form: 四捨五入 adds half a unit, then cuts.
        Assert.Equal(1.01D, sut.Get端数処理計算結果VB6(1.005D, "四捨五入", 2, 0))
        Assert.Equal(1D, sut.Get端数処理計算結果VB6(1.004D, "四捨五入", 2, 0))
    End Sub

    ' 複数設計書 tab (Kihon_View_複数設計書 save): section n's title record is 積算ID 130000 + n*10, its detail
    ' records add the estimate's 積算ID; delete keeps the sections below the count, and 0 (one section) clears all.
    <Fact>
    Public Sub 複数設計書レコード_InsertUpdateDelete()
        Dim vm As New H2Classes.ViewModel.ViewModel_T031_設計書_積算
        vm.lstT031_設計書_積算.Add(New Row_T031_設計書_積算 With {.T031_L001_積算ID = 0})
        vm.lstT031_設計書_積算.Add(New Row_T031_設計書_積算 With {.T031_L001_積算ID = 1})
        vm.insert_複数設計書レコード(0, New Row_複数設計書 With {.工事費名 = "A", .計算設定_ID = "K1"})
        vm.insert_複数設計書レコード(1, New Row_複数設計書 With {.工事費名 = "B"})
        Assert.Equal({130000, 130010}, vm.lstT031_複数設計書_表題.Select(Function(x) x.T031_L001_積算ID).ToArray())
        Assert.Equal({130000, 130001, 130010, 130011}, vm.lstT031_複数設計書_明細.Select(Function(x) x.T031_L001_積算ID).ToArray())
        Assert.Equal("K1", vm.lstT031_複数設計書_明細(1).T031_A042_計算設定マスター_ID)

        Assert.True(vm.update_複数設計書レコード(1, New Row_複数設計書 With {.工事費名 = "B2"}))
        Assert.Equal("B2", vm.lstT031_複数設計書_表題(1).T031_A017_工事費名)
        Assert.False(vm.update_複数設計書レコード(2, New Row_複数設計書))

        vm.delete_複数設計書レコード(1)
        Assert.Equal({130000}, vm.lstT031_複数設計書_表題.Select(Function(x) x.T031_L001_積算ID).ToArray())
        Assert.True(vm.複数設計書チェック())
        vm.delete_複数設計書レコード(0)
        Assert.False(vm.複数設計書チェック())
    End Sub

    ' 基本設定の保存 (Kihon_View 積算保存 → Kihon_ViewModel save設計書): 002 saves through the estimates' save_DataSet, which
    ' writes the document's title and estimates into their DataSet rows and hands both tables to the design-document
    ' DataManager's update. No Access database answers here, so the rows stay as the update got them: modified.
    <Fact>
    Public Sub 基本設定保存_積算のsave_DataSetが表題と積算の行を更新に渡す()
        Dim ds As New DataSet_Sekkeisyo
        Dim t = ds.T030.NewT030Row()
        t.L000_設計書No = 7
        t.A021_工事名1 = "旧工事名"
        ds.T030.AddT030Row(t)
        Dim r = ds.T031.NewT031Row()
        r.L000_設計書No = 7
        r.L001_積算No = 0
        ds.T031.AddT031Row(r)
        ds.AcceptChanges()

        Dim keep As Boolean = Global_Variable.Sekkeisyo_Data
        Try
            Global_Variable.Sekkeisyo_Data = True
            Dim vm As New H2Classes.ViewModel.ViewModel_T030_設計書(7) With {._dsSekkeisyo = ds}
            Assert.True(vm.SetInstance(ds.T030, ds.T031))
            vm._T030_設計書.T030_A021_工事名1 = "新工事名"
            vm.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_単価詳細設定_基礎01_20(1) = "T110_A:建設物価"

            vm.childViewModel_T031_設計書_積算.save_DataSet()

            Assert.Equal("新工事名", t.A021_工事名1)
            Assert.Equal("T110_A:建設物価", r.M100_基礎単価01位)
            Assert.Equal(DataRowState.Modified, t.RowState)
            Assert.Equal(DataRowState.Modified, r.RowState)
        Finally
            Global_Variable.Sekkeisyo_Data = keep
        End Try
    End Sub

    ' A design document 7 in memory: its T030 row (M015 text given) and a T031 row per 積算No.
    Private Shared Function 設計書DataSet(ByVal m015 As String, ParamArray 積算No As Integer()) As DataSet_Sekkeisyo
        Dim ds As New DataSet_Sekkeisyo
        Dim t = ds.T030.NewT030Row()
        t.L000_設計書No = 7
        t.M015_M_予備1 = m015
        ds.T030.AddT030Row(t)
        For Each no In 積算No
            Dim r = ds.T031.NewT031Row()
            r.L000_設計書No = 7
            r.L001_積算No = no
            ds.T031.AddT031Row(r)
        Next
        ds.AcceptChanges()
        Return ds
    End Function

    ' The basic-settings save of the document (Kihon_View 積算保存 → Kihon_ViewModel save設計書 → the estimates' save_DataSet); no
    ' Access database answers here, so the rows stay in the DataSet as the update got them.
    Private Shared Sub Save(ByVal vm As H2Classes.ViewModel.ViewModel_T030_設計書)
        Dim keep As Boolean = Global_Variable.Sekkeisyo_Data
        Try
            Global_Variable.Sekkeisyo_Data = True
            vm.childViewModel_T031_設計書_積算.save_DataSet()
        Finally
            Global_Variable.Sekkeisyo_Data = keep
        End Try
    End Sub

    ' 工事情報 added items (Kihon_ViewModel Update_active_設計書_積算 fills T030_M015_dic追加項目; get_帳票項目 reads them back
    ' with getDic任意登録項目): the save writes them as items of the T030 row's M015 text beside the T030_M015_* items, values
    ' in keyword form, and the next load gives them back.
    <Fact>
    Public Sub 基本設定保存_工事情報の追加項目がM015に残る()
        Dim ds = 設計書DataSet("帳票パターン_ID=P1;監督員=山田", 0)
        Dim vm As New H2Classes.ViewModel.ViewModel_T030_設計書(7) With {._dsSekkeisyo = ds}
        Assert.True(vm.SetInstance(ds.T030, ds.T031))
        Assert.Equal({"監督員"}, vm._T030_設計書.T030_M015_dic追加項目.Keys.ToArray())
        vm._T030_設計書.T030_M015_dic追加項目("監督員") = "田中"
        vm._T030_設計書.T030_M015_dic追加項目("工期備考") = "雨天=順延;" & vbCrLf & "2期"
        Save(vm)

        Dim v As String = ""
        Assert.True(New H2Classes.ViewModel.ViewModel_Innsatu().getDic任意登録項目(ds.T030(0).M015_M_予備1, "工期備考", v))
        Assert.Equal("雨天=順延;" & vbCrLf & "2期", v)
        Dim again As New H2Classes.ViewModel.ViewModel_T030_設計書(7)
        Assert.True(again.SetInstance(ds.T030, ds.T031))
        Assert.Equal("田中", again._T030_設計書.T030_M015_dic追加項目("監督員"))
        Assert.Equal("P1", again._T030_設計書.T030_M015_帳票パターン_ID)
        Assert.False(again._T030_設計書.T030_M015_dic追加項目.ContainsKey("帳票パターン_ID"))
    End Sub

    ' 積算の追加と削除 (Kihon_View RibbonButton_積算追加_Click / RibbonButton_積算削除_Click, then the save): the save adds the T031 row
    ' of an added estimate, with its title and the settings of the 元設計 it copies, and deletes the row of a removed one.
    <Fact>
    Public Sub 基本設定保存_積算の追加と削除がT031の行になる()
        Dim ds = 設計書DataSet("", 0, 1)
        ds.T031(0).M033_労務費一括割増 = "割増A"
        ds.T031(0).M100_基礎単価01位 = "T110_A:建設物価"
        ds.AcceptChanges()
        Dim vm As New H2Classes.ViewModel.ViewModel_T030_設計書(7) With {._dsSekkeisyo = ds}
        Assert.True(vm.SetInstance(ds.T030, ds.T031))
        Dim c = vm.childViewModel_T031_設計書_積算
        vm.set積算タイトル(2, "第1回変更")
        c.add積算(2, c.lstT031_設計書_積算(0))
        c.lstT031_設計書_積算.RemoveAll(Function(x) x.T031_L001_積算ID = 1)
        Dim row1 = ds.T031(1)
        Save(vm)

        Dim added = ds.T031.Single(Function(r) r.RowState = DataRowState.Added)
        Assert.Equal(7, added.L000_設計書No)
        Assert.Equal(2, added.L001_積算No)
        Assert.Equal("割増A", added.M033_労務費一括割増)
        Assert.Equal("T110_A:建設物価", added.M100_基礎単価01位)
        Assert.Equal("第1回変更", added.A011_経費区分名称_子設計書基本情報_事業名称タイトル)
        Assert.Equal(DataRowState.Deleted, row1.RowState)
    End Sub

    ' 複数設計書 (Kihon_View_複数設計書 Update_複数設計書 in 積算保存, then the save): the sections' title and detail records become
    ' T031 rows of their own 積算ID (the detail of estimate 0 is the title's row), come back into the 表題/明細 lists and not
    ' among the estimates at the next load, and a dropped section's rows are deleted.
    <Fact>
    Public Sub 基本設定保存_複数設計書レコードがT031の行になり読み戻される()
        Dim ds = 設計書DataSet("", 0, 1)
        Dim vm As New H2Classes.ViewModel.ViewModel_T030_設計書(7) With {._dsSekkeisyo = ds}
        Assert.True(vm.SetInstance(ds.T030, ds.T031))
        vm.childViewModel_T031_設計書_積算.insert_複数設計書レコード(0, New Row_複数設計書 With {.工事費名 = "本工事"})
        vm.childViewModel_T031_設計書_積算.insert_複数設計書レコード(1, New Row_複数設計書 With {.工事費名 = "附帯工事"})
        vm.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題(0).T031_M900_M_予備8 = "最終子設計書ﾌﾗｸﾞ=1;"
        Save(vm)
        Dim ids = Function() ds.T031.Where(Function(r) r.RowState <> DataRowState.Deleted).Select(Function(r) r.L001_積算No).OrderBy(Function(x) x).ToArray()
        Assert.Equal({0, 1, 130000, 130001, 130010, 130011}, ids())

        Dim again As New H2Classes.ViewModel.ViewModel_T030_設計書(7) With {._dsSekkeisyo = ds}
        Assert.True(again.SetInstance(ds.T030, ds.T031))
        Dim c = again.childViewModel_T031_設計書_積算
        Assert.Equal({0, 1}, c.lstT031_設計書_積算.Select(Function(x) x.T031_L001_積算ID).ToArray())
        Assert.Equal({130000, 130010}, c.lstT031_複数設計書_表題.Select(Function(x) x.T031_L001_積算ID).ToArray())
        Assert.Equal("附帯工事", c.lstT031_複数設計書_表題(1).T031_A017_工事費名)
        Assert.Equal("最終子設計書ﾌﾗｸﾞ=1;", c.lstT031_複数設計書_表題(0).T031_M900_M_予備8)
        Assert.Equal({130000, 130001, 130010, 130011}, c.lstT031_複数設計書_明細.Select(Function(x) x.T031_L001_積算ID).ToArray())

        c.delete_複数設計書レコード(1)
        Save(again)
        Assert.Equal({0, 1, 130000, 130001}, ids())
    End Sub

End Class
