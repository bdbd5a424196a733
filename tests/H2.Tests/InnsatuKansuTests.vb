Imports System.Reflection
Imports System.Runtime.Serialization
Imports H2.Innsatu
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules of the printing item calculations (H2_Insatu_Kansu) that need no WPF type: the parts-row key of
''' 項目計算_標準_部材集計_sub, the two text helpers its pieces call (小数桁合わせ, 取り消し), the row a frame-2 print
''' reads its code and quantity rate from, and where a number title's format is cut.
''' </summary>
Public Class InnsatuKansuTests

    ''' <summary>
    ''' Adds one T042 row carrying the four key fields that the parts key compares; when name is
    ''' Nothing the name column is left unassigned, and the amount serves only as a marker that
    ''' tells which row matched.
    ''' </summary>
    Private Shared Function T042(ds As DataSet_Sekkeisyo, no As Integer, sekisan As Integer, kaiso As Integer, name As Object, kingaku As Decimal) As DataSet_Sekkeisyo.T042Row
        Dim r = ds.T042.NewT042Row()
        r.L000_設計書No = no
        r.L001_積算No = sekisan
        r.L002_階層ID = kaiso
        If name IsNot Nothing Then r.A001_Key_変数名_一覧名_規格順序_選択順 = CStr(name)
        r.C010_金額 = kingaku
        ds.T042.AddT042Row(r)
        Return r
    End Function

    <Fact>
    Public Sub PartsKey_PicksTheRowOfAllFourKeys_AndSkipsRowsWithoutName()
        Dim ds As New DataSet_Sekkeisyo
        ' The four rows are a row without a name, a row with another name, a row with another
        ' 積算No, and the row matching all four keys, which is marked with amount 4.
        T042(ds, 7, 1, 3, Nothing, 1D)
        T042(ds, 7, 1, 3, "鉄筋", 2D)
        T042(ds, 7, 2, 3, "型枠", 3D)
        T042(ds, 7, 1, 3, "型枠", 4D)
        Dim key As New H2_Insatu_Kansu.設計書と変数で部材取得キー With {.設計書No = 7, .変数名 = "型枠", .積算ID = 1, .階層ID = 3}
        ' The selector is passed as a method address, so Where calls it once per row; only the row
        ' with amount 4 may pass.
        Dim hits = ds.T042.Where(AddressOf key.キー_設計書と変数名で部材_積算ID_階層ID_Selector).ToList()
        Assert.Single(hits)
        Assert.Equal(4D, hits(0).C010_金額)
        ' Changing one key, here 階層ID, leaves no row that matches, so FirstOrDefault gives
        ' Nothing.
        key.階層ID = 4
        Assert.Null(ds.T042.Where(AddressOf key.キー_設計書と変数名で部材_積算ID_階層ID_Selector).FirstOrDefault())
    End Sub

    <Fact>
    Public Sub DecimalAlignment_PadsDecimalsSoPointsLineUp()
        Dim sm As New SkStringMath
        ' 数量 layout (15, 12, 3) after the caller's LTrim.
        Assert.Equal("12.5  ", LTrim(sm.SyosyKetaHyoji("12.5", 15, 12, 3)))
        ' A whole number is padded with four spaces, one for the missing point and three for the
        ' missing decimals, so its points line up with "12.5  "; the untrimmed result keeps the
        ' full width of 15.
        Assert.Equal("12    ", LTrim(sm.SyosyKetaHyoji("12", 15, 12, 3)))
        Assert.Equal(15, sm.SyosyKetaHyoji("12", 15, 12, 3).Length)
        ' Decimals beyond the three slots are kept whole rather than cut.
        Assert.Equal("1.23456", LTrim(sm.SyosyKetaHyoji("1.23456", 15, 12, 3)))
        ' A dash is returned as it is, without padding.
        Assert.Equal("-", sm.SyosyKetaHyoji("-", 15, 12, 3))
    End Sub

    <Fact>
    Public Sub FormulaCancel_RemovesMarkerThroughEndMark()
        Dim sd As New SkStringData
        ' Everything from the marker through the end mark is removed, so the coefficient text
        ' after A*B disappears.
        Assert.Equal("A*B", sd.取り消し("A*B補正係数1.2_", "補正係数", "_"))
        Assert.Equal("ab", sd.取り消し("a「x」b", "「", "」"))
        ' When the end mark never appears, the cut runs to the end of the text.
        Assert.Equal("a", sd.取り消し("a\rest", "\", ";"))
        ' Text without the marker comes back unchanged.
        Assert.Equal("plain", sd.取り消し("plain", "「", "」"))
    End Sub

    ''' <summary>
    ''' H2_Insatu_Kansu's field initialisers read Application.Current (WPF), so it is made without them; the
    ''' parameter reader and the print constants (base frame 1, both frames estimated) are set by hand.
    ''' </summary>
    Private Shared Function NewKansu(waku As Integer) As H2_Insatu_Kansu
        Dim k = DirectCast(FormatterServices.GetUninitializedObject(GetType(H2_Insatu_Kansu)), H2_Insatu_Kansu)
        Dim f = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(H2_Insatu_Kansu).GetField("skdata", f).SetValue(k, New SkStringData)
        ' "枠" is the frame under test, and the other keys hold the print constants; the helper
        ' methods read these values through _dic定数.
        GetType(H2_Insatu_Kansu).GetField("_dic定数", f).SetValue(k, New Dictionary(Of String, Object) From {{"枠", waku}, {"基準枠", 1}, {"積算枠1", 0}, {"積算枠2", 1}})
        Return k
    End Function

    ''' <summary>Calls a private method of k; ByRef results come back in args.</summary>
    Private Shared Function Calc(k As H2_Insatu_Kansu, name As String, args() As Object) As Object
        ' GetMethod is looked up by name alone, so the name must match a single private instance
        ' method, or reflection throws an ambiguous-match error.
        Return GetType(H2_Insatu_Kansu).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(k, args)
    End Function

    ''' <summary>
    ''' M900 carries the row's parameter text (for example "数量率=1.5"), which the calculations read
    ''' with keys.
    ''' </summary>
    Private Shared Function Row(kubun As String, userId As String, m900 As String) As Row_U000_U040
        Return New Row_U000_U040 With {.U000_L002_設計書階層カウントNo = 1, .U040_A000_カウントID = "1", .U040_A006_区分 = kubun,
                                       .U040_A004_ユーザーID = userId, .U040_M900_M_予備2 = m900}
    End Function

    <Fact>
    Public Sub KanagawaCode_Frame2_PrintsTheSecondRowsCode()
        ' The arguments are the frame-1 record, the frame-2 record, and then the slots the method
        ' fills; args(4) receives the printed text.
        Dim args As Object() = {Row("A", "A1", ""), Row("A", "A2", ""), Nothing, "", "", Nothing}
        Calc(NewKansu(2), "項目計算_神奈川_コード_県土整備局_名称", args)
        Assert.Equal("A2", args(4))
    End Sub

    <Fact>
    Public Sub QuantityRate_Frame2WithoutRateAndZeroCoefficient_PrintsBlank()
        Dim rec_2 = Row("A", "A2", "")
        rec_2.U040_C020_係数 = 0
        ' The frame-1 row has a rate of 1.5, but frame 2 prints from its own row, which has no
        ' rate and a coefficient of 0, so the text stays blank.
        Dim args As Object() = {Row("A", "A1", "数量率=1.5"), rec_2, Nothing, "", "", False, False, New TemplateKomokuProperty}
        Calc(NewKansu(2), "項目計算_標準_明細数量率_枠1_枠2", args)
        Assert.Equal("", args(4))
    End Sub

    <Fact>
    Public Sub NumberTitle_BracketedSpanBeforeParentheses_CutsAtTheRealParentheses()
        Dim k = NewKansu(1)
        ' The half-width brackets ｢ ｣ enclose a "(x)" that must not be taken as the format's
        ' parentheses; the cut belongs at "(###)".
        Dim title As String = "ab｢(x)｣c(###)d"
        Dim args As Object() = {title, Calc(k, "項目計算_数値入力", {title}), "", "", ""}
        Calc(k, "項目計算_数値入力フォーマット", args)
        ' args(2) gets the text before the format, including its opening parenthesis, and args(4)
        ' gets the text after it.
        Assert.Equal("ab｢(x)｣c(", args(2))
        Assert.Equal(")d", args(4))
    End Sub

    <Fact>
    Public Sub ParentCode_Frame2_PrintsTheSecondFramesParent()
        Dim oya_1 = Row("A", "P1", "")
        ' Both parents share count No 5, so only the frame decides which one is printed.
        oya_1.U000_L002_設計書階層カウントNo = 5
        Dim oya_2 = Row("A", "P2", "")
        oya_2.U000_L002_設計書階層カウントNo = 5
        Dim args As Object() = {Row("A", "A1", ""), Row("A", "A2", ""), New List(Of Row_U000_U040) From {oya_1},
                                New List(Of Row_U000_U040) From {Row("A", "X2", ""), oya_2}, "親レコードID=0", "", ""}
        Calc(NewKansu(2), "項目計算_標準_明細親コード_枠", args)
        Assert.Equal("P2", args(6))
    End Sub

    <Fact>
    Public Sub AmountCompare_Frame2SuppliedGoodsRow_IsNotPrinted()
        Dim k = NewKansu(2)
        Dim dic = DirectCast(GetType(H2_Insatu_Kansu).GetField("_dic定数", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(k), Dictionary(Of String, Object))
        ' This constant names the aggregation class that marks supplied goods on the frame-2 side.
        dic.Add("定数_積算2支給品費", "支給品費")
        Dim rec_2 = Row("A", "A2", "")
        rec_2.U040_A040_明細ユーザー集計区分 = "支給品費"
        Dim print As Boolean = True
        ' The method is public, so it is called directly; print is passed ByRef and comes back
        ' False for the supplied-goods row.
        k.出力条件_標準_明細金額_枠1_枠2_値比較(Row("A", "A1", ""), rec_2, print, False, Nothing)
        Assert.False(print)
    End Sub

    <Fact>
    Public Sub SpStandardPrice_BelowOneYen_IsFormattedWithYen()
        ' SPT=0.5 sits in the frame-1 row, and the item name 単価 selects the unit-price title.
        Dim args As Object() = {Row("A", "A1", "SPT=0.5"), Row("A", "A2", ""), "", "", New TemplateKomokuProperty With {.項目名 = "単価"}}
        Calc(NewKansu(1), "項目計算_標準_表題SP標準単価_枠", args)
        ' A price under one yen is shown with five decimals followed by 円.
        Assert.Equal("0.50000円", args(3))
    End Sub

End Class
