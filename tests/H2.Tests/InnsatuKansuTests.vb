Imports H2.Innsatu
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules of the printing item calculations (H2_Insatu_Kansu) that need no WPF type: the parts-row key of
''' 項目計算_標準_部材集計_sub, and the two text helpers its pieces call (小数桁合わせ, 取り消し).
''' </summary>
Public Class InnsatuKansuTests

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
        T042(ds, 7, 1, 3, Nothing, 1D)
        T042(ds, 7, 1, 3, "鉄筋", 2D)
        T042(ds, 7, 2, 3, "型枠", 3D)
        T042(ds, 7, 1, 3, "型枠", 4D)
        Dim key As New H2_Insatu_Kansu.設計書と変数で部材取得キー With {.設計書No = 7, .変数名 = "型枠", .積算ID = 1, .階層ID = 3}
        Dim hits = ds.T042.Where(AddressOf key.キー_設計書と変数名で部材_積算ID_階層ID_Selector).ToList()
        Assert.Single(hits)
        Assert.Equal(4D, hits(0).C010_金額)
        key.階層ID = 4
        Assert.Null(ds.T042.Where(AddressOf key.キー_設計書と変数名で部材_積算ID_階層ID_Selector).FirstOrDefault())
    End Sub

    <Fact>
    Public Sub DecimalAlignment_PadsDecimalsSoPointsLineUp()
        Dim sm As New SkStringMath
        ' 数量 layout (15, 12, 3) after the caller's LTrim.
        Assert.Equal("12.5  ", LTrim(sm.SyosyKetaHyoji("12.5", 15, 12, 3)))
        Assert.Equal("12    ", LTrim(sm.SyosyKetaHyoji("12", 15, 12, 3)))
        Assert.Equal(15, sm.SyosyKetaHyoji("12", 15, 12, 3).Length)
        Assert.Equal("1.23456", LTrim(sm.SyosyKetaHyoji("1.23456", 15, 12, 3)))
        Assert.Equal("-", sm.SyosyKetaHyoji("-", 15, 12, 3))
    End Sub

    <Fact>
    Public Sub FormulaCancel_RemovesMarkerThroughEndMark()
        Dim sd As New SkStringData
        Assert.Equal("A*B", sd.取り消し("A*B補正係数1.2_", "補正係数", "_"))
        Assert.Equal("ab", sd.取り消し("a「x」b", "「", "」"))
        Assert.Equal("a", sd.取り消し("a\rest", "\", ";"))
        Assert.Equal("plain", sd.取り消し("plain", "「", "」"))
    End Sub

End Class
