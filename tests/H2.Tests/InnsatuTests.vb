Imports System.Runtime.Serialization
Imports H2.Innsatu
Imports H2Classes.Model
Imports Xunit

''' <summary>
''' Printing rules of part 001 (H2.Innsatu) that need no WPF type: the Excel range and colour
''' helpers the Excel writer uses, the unit-price text of the cover sheet, and the Hiroshima
''' new-form breakdown's wording, output levels, trade names and expense templates. H2_HiroshimaUtiwake's constructor reads
''' Application.Current (WPF), so its instance is made without running the constructor.
''' </summary>
Public Class InnsatuTests

    Private Shared Function NewUtiwake(kind As 広島県内訳書種類) As H2_HiroshimaUtiwake
        ' The object is created without running its constructor, and only 帳票種類 is set, so only
        ' kind-dependent members can be exercised.
        Dim u = DirectCast(FormatterServices.GetUninitializedObject(GetType(H2_HiroshimaUtiwake)), H2_HiroshimaUtiwake)
        u.帳票種類 = kind
        Return u
    End Function

    <Fact>
    Public Sub HiroshimaForm_ItemNamesFollowTheFormKind()
        Dim shokusai = NewUtiwake(広島県内訳書種類.植栽管理業務)
        ' The planting-management form renames 工事名 to 業務名 and swaps the workbook file name as
        ' well.
        Assert.Equal("業務名", shokusai.Get項目名表示値("工事名"))
        Assert.Equal("業務費内訳書.xlsx", shokusai.Get項目名表示値("工事費内訳書.xlsx"))
        Assert.Equal("工事名", NewUtiwake(広島県内訳書種類.福山市土木).Get項目名表示値("工事名"))
    End Sub

    <Fact>
    Public Sub HiroshimaForm_OutputLevel_SplitsDirectAndExpenseSides()
        Dim u = NewUtiwake(広島県内訳書種類.土木)
        ' The value 104 yields "1" on the direct side and "4" on the expense side.
        u.Default帳票出力レベル = 104
        Assert.Equal("1", u.Get帳票出力レベル表示(False))
        Assert.Equal("4", u.Get帳票出力レベル表示(True))
        u.Default帳票出力レベル = 3
        ' With a single-digit level, both sides show the same digit.
        Assert.Equal("3", u.Get帳票出力レベル表示(False))
        Assert.Equal("3", u.Get帳票出力レベル表示(True))
    End Sub

    <Fact>
    Public Sub ExcelRange_FromOneBasedIndices()
        Assert.Equal("A1:C3", GetExcelRangeStringFromIndex(1, 1, 3, 3))
        ' Indices are one-based, so column 26 is Z and column 28 is AB.
        Assert.Equal("Z10:AB12", GetExcelRangeStringFromIndex(10, 26, 12, 28))
        ' Column 703 is the first three-letter column.
        Assert.Equal("AAA1", ExcelColumnName(703) & "1")
        ' A row index of 0 gives an empty range rather than an error.
        Assert.Equal("", GetExcelRangeStringFromIndex(0, 1, 3, 3))
    End Sub

    <Fact>
    Public Sub ExcelColour_RgbTextIsRead_OtherTextIsNot()
        Dim r, g, b As Integer
        ' Spaces after the commas are accepted; the three values come back through the ByRef
        ' arguments.
        Assert.True(RGB_変数変換("RGB(255, 0, 128)", r, g, b))
        Assert.Equal({255, 0, 128}, {r, g, b})
        Assert.False(RGB_変数変換("16744448", r, g, b))
        ' A component above 255 makes the text unreadable as a colour.
        Assert.False(RGB_変数変換("RGB(256,0,0)", r, g, b))
    End Sub

    <Fact>
    Public Sub CoverUnitPriceSlots_TableAndNameAreCollected()
        Dim kinds As String = "", names As String = ""
        ' Each call appends one table kind and one name, joined with "、".
        get単価詳細設定文字("基礎単価:労務単価R06", kinds, names)
        get単価詳細設定文字("", kinds, names)
        ' An empty entry or an entry with three parts adds nothing to either list.
        get単価詳細設定文字("壊れた:値:です", kinds, names)
        get単価詳細設定文字("損料単価:損料R06", kinds, names)
        Assert.Equal("基礎単価、損料単価", kinds)
        Assert.Equal("労務単価R06、損料R06", names)
    End Sub

    <Fact>
    Public Sub HiroshimaForm_OldTradeName_FindsTheRenamedLabourRow()
        Dim u = NewUtiwake(広島県内訳書種類.土木)
        u.T114労務費 = New List(Of Row_T114) From {
            New Row_T114 With {.A004_基礎単価標準ID = "R001", .A011_名称 = "交通誘導警備員A", .M900_M_予備1 = "", .A015_キーワード = ""}}
        Dim name As String = ""
        ' Looking up the old name still finds the renamed row and returns the row's current name.
        Assert.True(u.Get労務職種名称("交通誘導員A", name))
        Assert.Equal("交通誘導警備員A", name)
    End Sub

    <Fact>
    Public Sub HiroshimaForm_FukuyamaCivilTemplate_RecordsAreSeparateAndWellFormed()
        ' The template is one string whose records are separated by "[改行]" and whose fields are
        ' semicolon-separated key=value pairs.
        Dim recs = Split(NewUtiwake(広島県内訳書種類.福山市土木).Get帳票Template経費情報_福山市_土木(), "[改行]")
        Assert.Contains(recs, Function(r) r.StartsWith("項目名=合算工事合計;"))
        Assert.Contains(recs, Function(r) r.StartsWith("項目名=諸経費対象外積上;") AndAlso r.Contains(";単位編集=-;"))
    End Sub

    <Fact>
    Public Sub HiroshimaForm_BuildingCommissionTemplate_BusinessPriceIsOneRecord()
        Dim recs = Split(NewUtiwake(広島県内訳書種類.業務委託建築営繕).Get帳票Template経費情報_業務委託建築(), "[改行]")
        ' The business-price entry must be a single record that ends with its output order of 51,
        ' rather than being split across records.
        Assert.Contains(recs, Function(r) r.StartsWith("項目名=業務価格;") AndAlso r.EndsWith(";出力順=51"))
    End Sub

End Class
