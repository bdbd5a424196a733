Imports System.Data
Imports System.Reflection
Imports System.Runtime.Serialization
Imports FarPoint.Win.Spread
Imports H2.Innsatu
Imports H2Classes.Model
Imports Xunit

''' <summary>
''' The Excel/PDF/printer writer of part 001 (h2_innsatu_ExecelOutPut): its page build (dispPage_All) gives every
''' output sheet the print settings of the pattern through Innsatu_ViewModel.Excel_Printer_余白_高速化. The form
''' itself cannot be loaded under Mono (its fields are WPF types), so the settings rule is run on a sheet directly.
''' Innsatu_ViewModel's field initializers read Application.Current (WPF), so it is made without its constructor. Also
''' the name of the written file, which report each work book handed to the page build belongs to, and two rules of
''' the same view model: removing a template's definitions and the 規格 text put before a disposal item.
''' </summary>
Public Class InnsatuWriterTests

    ''' <summary>
    ''' GetUninitializedObject leaves every field at its default (Nothing, 0, False), so the tests
    ''' below only call members that do not rely on fields set by initializers, or they set the
    ''' field themselves.
    ''' </summary>
    Private Shared Function NewViewModel() As Innsatu_ViewModel
        Return DirectCast(FormatterServices.GetUninitializedObject(GetType(Innsatu_ViewModel)), Innsatu_ViewModel)
    End Function

    <Fact>
    Public Sub OutputFileName_IsTheItemValueOfTheConstructionName()
        Dim vm = DirectCast(FormatterServices.GetUninitializedObject(GetType(H2_Insatu_ViewModel)), H2_Insatu_ViewModel)
        ' The file name takes only the 項目値= part of this semicolon-separated item text, "県道改良工事".
        Dim dic基本項目 As New Dictionary(Of String, String) From {{"工事名1", "項目値=県道改良工事;属性=文字;タイプ=テキスト"}}
        Dim lst As New List(Of TemplateProperty) From {New TemplateProperty With {.テンプレート名 = "内訳書"}}
        ' Index -1 gives the construction name alone; index 0 appends "_" and the テンプレート名 of
        ' lst(0); without a 工事名1 entry the pattern ID "P01" is used instead.
        Assert.Equal("県道改良工事", vm.get_SeikaFileNameString(-1, lst, dic基本項目, "P01"))
        Assert.Equal("県道改良工事_内訳書", vm.get_SeikaFileNameString(0, lst, dic基本項目, "P01"))
        Assert.Equal("P01", vm.get_SeikaFileNameString(-1, lst, New Dictionary(Of String, String), "P01"))
    End Sub

    <Fact>
    Public Sub PrintSettings_PositiveMarginsZoomAndOneBasedRangeAreApplied()
        Dim sheet As New SheetView("内訳書")
        sheet.PrintInfo.Margin.Bottom = 5
        sheet.PrintInfo.Margin.Left = 6
        sheet.PrintInfo.Orientation = PrintOrientation.Landscape
        ' 上 12 and 右 8 are applied, while 下 "0" and 左 "abc" leave the sheet's 5 and 6 as they
        ' were; 縮小率 90 becomes ZoomFactor 0.9.
        Dim dic定数 As New Dictionary(Of String, Object) From {
            {"プリンター_余白上", "12"}, {"プリンター_余白下", "0"}, {"プリンター_余白左", "abc"}, {"プリンター_余白右", "8"}, {"プリンター_縮小率", "90"}}

        ' The four numbers are 1-based column then row bounds: 1..12 becomes columns 0..11 and
        ' 1..40 becomes rows 0..39. False keeps the sheet's Landscape orientation.
        Assert.True(NewViewModel().Excel_Printer_余白_高速化(dic定数, sheet, False, 1, 12, 1, 40))

        Dim p As PrintInfo = sheet.PrintInfo
        Assert.Equal({12, 5, 6, 8}, {p.Margin.Top, p.Margin.Bottom, p.Margin.Left, p.Margin.Right})
        Assert.Equal(0.9F, p.ZoomFactor, 3)
        Assert.Equal(FarPoint.Win.Spread.PrintType.CellRange, p.PrintType)
        Assert.Equal({0, 11, 0, 39}, {p.ColStart, p.ColEnd, p.RowStart, p.RowEnd})
        Assert.Equal(PrintOrientation.Landscape, p.Orientation)
    End Sub

    <Fact>
    Public Sub PrintSettings_TwoPagesPerSheet_PrintPortrait_AndAZoomOutOfRangeKeepsTheSheets()
        Dim sheet As New SheetView("内訳書")
        sheet.PrintInfo.ZoomFactor = 0.8F
        sheet.PrintInfo.Orientation = PrintOrientation.Landscape
        Dim dic定数 As New Dictionary(Of String, Object) From {{"プリンター_縮小率", "500"}}

        ' True forces Portrait. 縮小率 500 is not applied, so the earlier 0.8 stays.
        Assert.True(NewViewModel().Excel_Printer_余白_高速化(dic定数, sheet, True, 1, 5, 1, 10))

        Assert.Equal(0.8F, sheet.PrintInfo.ZoomFactor, 3)
        Assert.Equal(PrintOrientation.Portrait, sheet.PrintInfo.Orientation)
    End Sub

    <Fact>
    Public Sub WorkBooks_CoverBookByPatternName_TemplateBookByPatternIDAndSizeDigit()
        Dim vm = DirectCast(FormatterServices.GetUninitializedObject(GetType(H2_Insatu_ViewModel)), H2_Insatu_ViewModel)
        Dim lst As New List(Of TemplateProperty) From {New TemplateProperty With {.テンプレートID = "T1"}, New TemplateProperty With {.テンプレートID = "T10"}}
        Dim dic帳票 As New Dictionary(Of String, Object) From {{"P01", New Dictionary(Of String, Object) From {{"パターン名", "県道改良"}}}}
        ' Cover books (True) are matched by pattern name plus template ID. T10 resolves to index 1
        ' even though T1 is its prefix, and a trailing "_3" still resolves to T1.
        Assert.Equal(1, vm.TemplateNoOfFile("/w/県道改良_T10成果.xls", True, "P01", dic帳票, lst))
        Assert.Equal(0, vm.TemplateNoOfFile("/w/県道改良_T1成果_3.xls", True, "P01", dic帳票, lst))
        ' A cover book named by pattern ID instead of pattern name matches no template.
        Assert.Equal(-1, vm.TemplateNoOfFile("/w/P01_T1成果.xls", True, "P01", dic帳票, lst))
        ' Template books (False) drop one digit after the ID, so T10 is template T1 (0) and T100
        ' is T10 (1).
        Assert.Equal(0, vm.TemplateNoOfFile("/w/P01_T10.xls", False, "P01", dic帳票, lst))
        Assert.Equal(1, vm.TemplateNoOfFile("/w/P01_T100.xls", False, "P01", dic帳票, lst))
    End Sub

    <Fact>
    Public Sub DeleteTeigi_MarksEveryMatchingUserTemplateRowDeleted()
        Dim ds As New DataSet_User
        For i As Integer = 1 To 2
            Dim r = ds.T282.NewT282Row()
            r.T282_L000_テンプレートID = "2" : r.T282_M010_パターンID = "P1" : r.T282_A003_テンプレートコード = "T1"
            ds.T282.AddT282Row(r)
        Next
        ' AcceptChanges makes the rows Unchanged, so Delete marks them Deleted; a row still in the
        ' Added state would be removed from the table instead.
        ds.AcceptChanges()
        Dim vm = NewViewModel()
        ' The uninitialized view model has no DataSet, so the private field is set directly.
        GetType(Innsatu_ViewModel).GetField("_dsUser", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(vm, ds)
        Dim delete = GetType(Innsatu_ViewModel).GetMethod("Delete_Teigi", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Template ID 2 is passed as an integer and matches the string "2" stored in both rows.
        Assert.True(CBool(delete.Invoke(vm, New Object() {"ユーザー", 2, "P1", "T1"})))
        Assert.All(ds.T282.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal(DataRowState.Deleted, r.RowState))
    End Sub

    <Fact>
    Public Sub KikakuFront_DisposalListStartingWithTheFee_GetsTheDisposalText()
        Dim front = GetType(Innsatu_ViewModel).GetMethod("Get_KikakuFront", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim dic As New Dictionary(Of String, Object) From {{"規格_処分費", "処分費=【処分】"}}
        ' The text after "=" in 規格_処分費 is returned when the second list item starts with 処分費; the
        ' next line shows that a leading ";" is accepted too.
        Assert.Equal("【処分】", front.Invoke(NewViewModel(), New Object() {dic, New String() {"", "処分費;場外", "", ""}, "A", CShort(0)}))
        Assert.Equal("【処分】", front.Invoke(NewViewModel(), New Object() {dic, New String() {"", ";処分費;場外", "", ""}, "A", CShort(0)}))
    End Sub

End Class
