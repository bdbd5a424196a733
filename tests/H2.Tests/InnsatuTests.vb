Imports H2.Innsatu
Imports Xunit

''' <summary>
''' Printing rules of part 001 (H2.Innsatu) that need no WPF type: the Excel range and colour
''' helpers the Excel writer uses, the unit-price text of the cover sheet and the comparison marker.
''' </summary>
Public Class InnsatuTests

    <Fact>
    Public Sub ExcelRange_FromOneBasedIndices()
        Assert.Equal("A1:C3", GetExcelRangeStringFromIndex(1, 1, 3, 3))
        Assert.Equal("Z10:AB12", GetExcelRangeStringFromIndex(10, 26, 12, 28))
        Assert.Equal("AAA1", ExcelColumnName(703) & "1")
        Assert.Equal("", GetExcelRangeStringFromIndex(0, 1, 3, 3))
    End Sub

    <Fact>
    Public Sub ExcelColour_RgbTextIsRead_OtherTextIsNot()
        Dim r, g, b As Integer
        Assert.True(RGB_変数変換("RGB(255, 0, 128)", r, g, b))
        Assert.Equal({255, 0, 128}, {r, g, b})
        Assert.False(RGB_変数変換("16744448", r, g, b))
        Assert.False(RGB_変数変換("RGB(256,0,0)", r, g, b))
    End Sub

    <Fact>
    Public Sub CoverUnitPriceSlots_TableAndNameAreCollected()
        Dim kinds As String = "", names As String = ""
        get単価詳細設定文字("基礎単価:労務単価R06", kinds, names)
        get単価詳細設定文字("", kinds, names)
        get単価詳細設定文字("壊れた:値:です", kinds, names)
        get単価詳細設定文字("損料単価:損料R06", kinds, names)
        Assert.Equal("基礎単価、損料単価", kinds)
        Assert.Equal("労務単価R06、損料R06", names)
    End Sub

End Class
