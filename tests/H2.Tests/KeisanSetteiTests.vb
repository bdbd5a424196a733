Imports H2.Kihon
Imports H2Classes.Model
Imports Xunit
Imports System.Reflection
Imports H2.Kihon.Kihon_Model
Imports SkClasses.WPF.Collections

''' <summary>
''' 計算設定 (part 002) rules that need no WPF type: HasuKeisan's banded rounding rules not covered
''' in KihonTests, and the write-back of a rounding row into the settings rows it was read from.
''' </summary>
Public Class KeisanSetteiTests

    ' 端数処理計算(値, 設定値, マイナス数量端数処理 1 = on the absolute value, 結果, エラー)
    Private Shared Function Hasu(ByVal value As Decimal, ByVal setting As String) As Decimal
        Dim result As Decimal
        Dim message As String = Nothing
        Assert.True(New HasuKeisan().端数処理計算(value, setting, 1, result, message), message)
        Return result
    End Function

    <Fact>
    Public Sub HasuKeisan_YenBands_CutToDecimalPlaces()
        Const rule As String = "百円以上小数第１位切り捨て・百円未満小数第２位切り捨て・十円未満小数第３位切り捨て"
        Assert.Equal(123D, Hasu(123.456D, rule))
        Assert.Equal(12.3D, Hasu(12.345D, rule))
        Assert.Equal(1.23D, Hasu(1.2345D, rule))
    End Sub

    <Fact>
    Public Sub HasuKeisan_SignificantDigitBands_ByTenThousand()
        ' 1万円以上は有効4桁, 未満は有効3桁 (四捨五入).
        Const rule As String = "万円以上有効４桁四捨五入・万円未満有効３桁四捨五入"
        Assert.Equal(123500D, Hasu(123456D, rule))
        Assert.Equal(9880D, Hasu(9876D, rule))
        Assert.Equal(-123500D, Hasu(-123456D, rule))
    End Sub

    <Fact>
    Public Sub HasuKeisan_ThousandAndHundredYenStops()
        Const withOneYen As String = "100万円以上1,000円止め,100万円未満100円止め,100円未満1円止め"
        Assert.Equal(1234000D, Hasu(1234567D, withOneYen))
        Assert.Equal(12300D, Hasu(12345D, withOneYen))
        Assert.Equal(99D, Hasu(99.9D, withOneYen))
        ' Without the 1円 band, amounts under 100 are cut to the hundred as well.
        Assert.Equal(0D, Hasu(99D, "100万円以上1,000円止め,100万円未満100円止め"))
    End Sub

    <Fact>
    Public Sub HasuKeisan_UnsupportedSetting_Fails()
        Dim result As Decimal = 1D
        Dim message As String = Nothing
        Assert.False(New HasuKeisan().端数処理計算(5.5D, "存在しない端数処理", 1, result, message))
        Assert.Equal(0D, result)
        Assert.False(String.IsNullOrEmpty(message))
    End Sub

    ' 有効桁 settings (端数処理ItemsWith有効桁And五捨五入, built on every HasuKeisan call of a setting name that is no
    ' special rule): the list builds with 有効１桁 to 有効１０桁 and HasuKeisan rounds to N significant digits, in the
    ' form 007 H2_SP_Keisan uses (マイナス数量端数処理 0, the VB6 form) and in the 計算設定 form (1).
    <Fact>
    Public Sub 有効桁_リストが作れ有効N桁の設定で丸める()
        Dim items As New 端数処理ItemsWith有効桁And五捨五入
        Assert.Equal(3, items("有効３桁切り捨て").端数処理有効桁)
        Assert.Equal(10, items("有効１０桁四捨五入").端数処理有効桁)

        Assert.Equal(123000D, Hasu(123456D, "有効３桁切り捨て"))
        Assert.Equal(124000D, Hasu(123456D, "有効３桁切り上げ"))
        Dim result As Decimal
        Dim message As String = Nothing
        Assert.True(New HasuKeisan().端数処理計算(123456D, "有効２桁四捨五入", 0, result, message), message)
        Assert.Equal(120000D, result)
    End Sub

    ' An 有効桁 setting marked ※ rounds at the 3rd decimal place after the significant digits in the VB6 form (0)
    ' too, as the 計算設定 form (1) does.
    <Fact>
    Public Sub 有効桁_末尾に印のある設定は有効桁の後に小数第３位で四捨五入する()
        Dim result As Decimal
        Dim message As String = Nothing
        Assert.True(New HasuKeisan().端数処理計算(1.23456D, "有効４桁四捨五入※", 0, result, message), message)
        Assert.Equal(1.24D, result)
    End Sub

    ' 計算設定 quick pick (Kihon_ViewModel_KeisainSettei_SubWindow, Show_MeisaiPropertyPopUp): the line's two choices
    ' are rows of their own, found by 名称_ID, so the second is added beside the first rather than found in it.
    <Fact>
    Public Sub クイック選択_労務費一括割増と明細ユーザー集計区分が別の行になる()
        Dim ds As New DataSet_Sagyo
        Dim u = ds.U040.NewU040Row()
        u.L000_設計書No = 1
        u.L001_積算No = 0
        u.L002_階層ID = 3
        u.M033_労務費一括割増 = "割増A"
        u.A040_明細ユーザー集計区分 = "処分費"
        ds.U040.AddU040Row(u)

        Dim sut = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Kihon_ViewModel_KeisainSettei_SubWindow))
        Dim header = DirectCast(GetType(Kihon_ViewModel_KeisainSettei_SubWindow).GetMethod("GetRow_KeisanSettei_Header_明細行",
                                    Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sut, {u}), Row_KeisanSettei_Header)
        Assert.Equal({"労務費一括割増", "明細ユーザー集計区分"}, header.Row_KeisanSettei_Meisai1.Select(Function(x) x.名称_ID).ToArray())
        Assert.Equal({"割増A", "処分費"}, header.Row_KeisanSettei_Meisai1.Select(Function(x) x.設定値).ToArray())
    End Sub

    ' 計算設定 read back (Show_MeisaiProperty, the 計算設定 window, the quick pick): rows made as the windows make them are
    ' saved to the settings text and read back (KeisanSettei_LoadAndSave), then each item is looked up with the view
    ' model's Get計算設定明細(ID, rows): each finds its own row, an item the text does not hold finds none.
    <Fact>
    Public Sub 計算設定_保存した設定を読み戻すと項目ごとに自分の値になる()
        Dim header As New Row_KeisanSettei_Header
        header.Row_KeisanSettei_Meisai1.Add(New Row_KeisanSettei_Meisai With {.名称_ID = "労務費一括割増", .設定値 = "割増A"})
        header.Row_KeisanSettei_Meisai1.Add(New Row_KeisanSettei_Meisai With {.名称_ID = "明細ユーザー集計区分", .設定値 = "処分費"})
        header.Row_KeisanSettei_Meisai1.Add(New Row_KeisanSettei_Meisai With {.名称_ID = "基礎単価_稼動状態補正", .設定値 = "1.2"})
        Dim io = CType(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(KeisanSettei_LoadAndSave)), KeisanSettei_LoadAndSave)
        Dim text As String = Nothing
        Assert.True(io.Keisansetei_Hozon_Main(text, header))
        Dim back As Row_KeisanSettei_Header = Nothing
        Assert.True(io.Keisansetei_Read_Main(text, back))

        Dim lookup = GetType(Kihon_ViewModel_KeisanSettei).GetMethod("Get計算設定明細", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance,
                                                                     Nothing, {GetType(String), GetType(List(Of Row_KeisanSettei_Meisai))}, Nothing)
        Dim sut = NewKeisanSetteiWithoutHost()
        Dim find = Function(id As String) DirectCast(lookup.Invoke(sut, {id, back.Row_KeisanSettei_Meisai1}), Row_KeisanSettei_Meisai)
        Assert.Equal("割増A", find("労務費一括割増").設定値)
        Assert.Equal("処分費", find("明細ユーザー集計区分").設定値)
        Assert.Equal("1.2", find("基礎単価_稼動状態補正").設定値)
        Assert.Null(find("施工Ｐ_賃料"))
    End Sub

    ' HasuKeisan's Dictionary form hands its items to the six-argument form in that form's order (ID, 数値, Data,
    ' マイナス数量端数処理, 結果, ErrorMessage): with no settings data the value comes back as it was, with no error.
    <Fact>
    Public Sub HasuKeisan_DictionaryForm_HandsItsItemsInOrder()
        Dim prm As New Dictionary(Of String, Object) From {{"設定項目ID", "内訳_明細_単価_端数処理"}, {"数値", 12.345D}, {"マイナス数量端数処理", 1}}
        Assert.False(New HasuKeisan().端数処理計算(prm))
        Assert.Equal(12.345D, prm("結果"))
        Assert.Equal("", prm("ErrorMessage"))
    End Sub

    ' ---- 条件付端数処理 (Kihon_ViewModel_明細種類別端数処理): the banded formula and its reading ----

    ''' <summary>The alias list depends on the host program's kind (Application.Current, WPF); these rules do not use it.</summary>
    Private Class 明細種類別端数処理WithoutHost
        Inherits Kihon_ViewModel_明細種類別端数処理
        Protected Overrides Sub Creatエイリアス関数()
        End Sub
    End Class

    <Fact>
    Public Sub 条件付端数処理_Formula_BuildReadAndApply()
        Dim sut As New 明細種類別端数処理WithoutHost
        ' Bands 10万円以上 and 1万円以上, 切り捨て, amounts under one yen not kept.
        Dim formula = sut.Get特殊端数処理関数(False, True, True, False, False, False, "切り捨て")
        Assert.Equal("iif(ABS(数値) >= 100000, 切り捨て(数値, -3), iif(ABS(数値) >= 10000, 切り捨て(数値, -2), 切り捨て(数値, 0)))", formula)
        Assert.Equal("", sut.Get特殊端数処理関数(True, True, True, True, True, True, " "))

        Dim b100万, b10万, b1万, b10, b1, bKeep As Boolean
        Dim method As String = ""
        Assert.True(sut.GetParaFrom特殊端数処理関数(b100万, b10万, b1万, b10, b1, bKeep, method, formula))
        Assert.Equal({False, True, True, False, False, False}, {b100万, b10万, b1万, b10, b1, bKeep})
        Assert.Equal("切り捨て", method)

        ' The first band the absolute value reaches decides: -250000 takes the 10万 band.
        Dim big = sut.Get端数処理For処理数値(formula, -250000D)
        Dim mid = sut.Get端数処理For処理数値(formula, 25000D)
        Dim small = sut.Get端数処理For処理数値(formula, 250D)
        Assert.Equal(sut.Get端数処理fromエイリアス関数("切り捨て(数値, -3)"), big)
        Assert.Equal(sut.Get端数処理fromエイリアス関数("切り捨て(数値, -2)"), mid)
        Assert.Equal(sut.Get端数処理fromエイリアス関数("切り捨て(数値, 0)"), small)
        Assert.NotEqual(big, mid)
    End Sub

    <Fact>
    Public Sub 端数処理Row_Update_WritesValuesBackToTheirSettingRows()
        Dim row端数処理 As New Row_KeisanSettei_Meisai With {.名称_ID = "代価表_明細_金額_端数処理", .設定値 = "切り捨て"}
        Dim row丸め桁 As New Row_KeisanSettei_Meisai With {.名称_ID = "代価表_明細_金額_丸め桁", .設定値 = "0"}
        Dim untouched As New Row_KeisanSettei_Meisai With {.名称_ID = "代価表_明細_金額_端数処理強制", .設定値 = "False"}

        Dim hasu As New H2.Kihon.Kihon_Model.row_KeisanSettei_HasuSyori
        hasu.Add設定値("端数処理", row端数処理)
        hasu.Add設定値("端数処理丸め桁", row丸め桁)
        hasu.Add設定値("強制チェック", Nothing)   ' no such setting: nothing to write back

        hasu.端数処理 = "四捨五入"
        hasu.端数処理桁数 = -2
        hasu.強制チェック = True
        Assert.Equal("切り捨て", row端数処理.設定値)   ' only Update writes

        hasu.計算設定明細Update()
        Assert.Equal("四捨五入", row端数処理.設定値)
        Assert.Equal("-2", row丸め桁.設定値)
        Assert.Equal("False", untouched.設定値)
    End Sub

    ' ---- CheckKeisansiki (計算式チェック): formula checks before a formula is stored ----

    ''' <summary>
    ''' The view model's fields read the WPF application's properties when it is constructed; the formula
    ''' check uses none of them, so it runs on an instance made without its constructor.
    ''' </summary>
    Private Shared Function NewKeisanSetteiWithoutHost() As Kihon_ViewModel_KeisanSettei
        Return CType(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Kihon_ViewModel_KeisanSettei)), Kihon_ViewModel_KeisanSettei)
    End Function

    <Fact>
    Public Sub CheckKeisansiki_BlankFormula_IsAcceptedUnchanged()
        Dim sut = NewKeisanSetteiWithoutHost()
        Dim siki As String = "   "
        Dim errNo As Integer = 0
        Dim mes As String = "前"
        Assert.True(sut.CheckKeisansiki(100, 128, siki, -1, errNo, mes))
        Assert.Equal(0, errNo)
        Assert.Equal("前", mes)
    End Sub

    <Fact>
    Public Sub CheckKeisansiki_DoubleQuote_IsRefusedWithMessage()
        Dim sut = NewKeisanSetteiWithoutHost()
        Dim siki As String = "1+""a"""
        Dim errNo As Integer = 0
        Dim mes As String = ""
        Assert.False(sut.CheckKeisansiki(100, 128, siki, -1, errNo, mes))
        Assert.Equal(1, errNo)
        Assert.Contains("ダブルコーテイション", mes)
    End Sub


    Private Const H1Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' 端数処理 table of the 計算設定 window (Get計算設定端数処理From計算設定明細): the 明細_単価 rows show and write back
    ' their own "<名称>_明細_単価_端数処理" setting, not the quantity one of the same category.
    <Fact>
    Public Sub 端数処理一覧_明細単価の行は単価の設定を表示し書き戻す()
        Dim row単価 As New Row_KeisanSettei_Meisai With {.名称_ID = "内訳_明細_単価_端数処理", .設定値 = "四捨五入"}
        Dim rows As New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai) From {row単価}

        Dim build = GetType(Kihon_ViewModel_KeisanSettei).GetMethod("Get計算設定端数処理From計算設定明細", H1Flags)
        Dim list = DirectCast(build.Invoke(NewKeisanSetteiWithoutHost(), {rows}), ItemPropertyChangedObservableCollection(Of row_KeisanSettei_HasuSyori))
        Dim hasu = list.Single(Function(x) x.項目名 = "明細_単価" AndAlso x.名称 = "内訳")
        Assert.Equal("四捨五入", hasu.端数処理)

        hasu.端数処理 = "切り捨て"
        hasu.計算設定明細Update()
        Assert.Equal("切り捨て", row単価.設定値)
    End Sub

    ' エイリアス関数 (計算設定 window): an edit made while 全表示 is off writes back every alias function, the hidden
    ' ones (表示区分=-) included, so their formulas stay in the stored setting.
    <Fact>
    Public Sub エイリアス関数_非表示の関数も設定値に残る()
        Dim shown As New AliasFunction With {.L003_Index = 1, .関数変数名 = "A1", .設計書計算式 = "数値*2"}
        Dim hidden As New AliasFunction With {.L003_Index = 2, .関数変数名 = "A2", .設計書計算式 = "数値*3"}
        hidden.Set表示設定("表示区分=-;")
        Dim aliasRow As New Row_KeisanSettei_Meisai With {.名称_ID = "ｴｲﾘｱｽ関数", .設定値 = "ｴﾘｱｽ関数1=数値*2;ｴﾘｱｽ関数2=数値*3;"}

        Dim sut = NewKeisanSetteiWithoutHost()
        Dim t = GetType(Kihon_ViewModel_KeisanSettei)
        t.GetProperty("_KeisanSettei_MeisaiCollection", H1Flags).SetValue(sut, New ItemPropertyChangedObservableCollection(Of Row_KeisanSettei_Meisai) From {aliasRow})
        t.GetField("_lstエイリアス関数", H1Flags).SetValue(sut, New List(Of AliasFunction) From {shown, hidden})
        t.GetField("_Row_KeisanSettei_Meisai_Alias関数", H1Flags).SetValue(sut, aliasRow)

        Assert.Equal({"A1"}, sut.エイリアス関数Collection.Select(Function(a) a.関数変数名).ToArray())
        shown.Locked = True
        Assert.Equal("ｴﾘｱｽ関数1=数値*2;ｴﾘｱｽ関数Lock1=1;ｴﾘｱｽ関数2=数値*3;", aliasRow.設定値)
    End Sub

    ' 条件付端数処理, dictionary form (band label -> choice): a band set to 処理しない passes the value through as '数値',
    ' as the list form and the 条件以外 entry do, so the formula holds no choice name.
    <Fact>
    Public Sub 条件付端数処理_辞書形式の処理しないは数値になる()
        Dim sut As New 明細種類別端数処理WithoutHost
        Dim dic As New Dictionary(Of String, String) From {{"10万円以上", "処理しない"}, {"条件以外", "切り捨て(数値, 0)"}}
        Dim formula = sut.Get特殊端数処理関数(dic)
        Assert.Equal("iif(ABS(数値) >= 100000,  数値, 切り捨て(数値, 0))", formula)
        Assert.DoesNotContain("処理しない", formula)
    End Sub

    ' 計算設定 item tree (TreeViewModel_KeisanSettei_Komoku.ParentNodeAllExpand, used by the item search): every collapsed
    ' ancestor is opened, also above a parent that is already open, so the found node is shown.
    <Fact>
    Public Sub 計算設定項目ツリー_親を遡って全て展開する()
        Dim root As New TreeViewModel_KeisanSettei_Komoku()
        Dim parent As New TreeViewModel_KeisanSettei_Komoku() With {.Parent = root}
        Dim node As New TreeViewModel_KeisanSettei_Komoku() With {.Parent = parent}
        parent.IsExpanded = True
        root.IsExpanded = False

        node.ParentNodeAllExpand()

        Assert.True(parent.IsExpanded)
        Assert.True(root.IsExpanded)
    End Sub

    ' A line's 計算設定 item tree (Kihon_ViewModel_KeisanSettei_Meisai, linked by 親ID): each item has its own ID, so
    ' 風浪海域補正 and 豪雪地域補正 (親ID 17) hang under 損料単価補正 only, not under 明細プロパティ too.
    <Fact>
    Public Sub 明細の計算設定項目ツリー_項目ごとに別のIDを持つ()
        Dim sut = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Kihon_ViewModel_KeisanSettei_Meisai))
        Dim list = DirectCast(GetType(Kihon_ViewModel_KeisanSettei_Meisai).GetMethod("GetKeisanSetteiKoumokuList", H1Flags).Invoke(sut, Nothing), List(Of Row_KeisanSettei_Koumoku))
        Assert.Equal(list.Count, list.Select(Function(x) x.ID).Distinct().Count())
    End Sub
End Class
