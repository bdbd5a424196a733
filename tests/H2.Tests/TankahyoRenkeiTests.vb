Imports System.Reflection
Imports System.Runtime.Serialization
Imports H2.Tankahyo
Imports Xunit

''' <summary>
''' Part 007 (H2.Tankahyo): the modes of H2_SP_Yobidashi.Renkei that open no window and the rules the modes rest on:
''' condition matching (H2_SP_JyokenJIdo), fraction rules of the parameter center (H2_SP_Keisan) and the party-specific
''' base prices (H2_SP_HacyusyabetuData). Renkei itself, and the constructors of these classes, first read
''' Application.Current.Properties (WPF, absent under Mono): a mode is entered at the method Renkei's dispatch calls for
''' it, and an instance is made without its constructor, holding the loggers Renkei puts into those properties.
''' </summary>
Public Class TankahyoRenkeiTests

    Private Shared Function Make(Of T)() As T
        Dim o As Object = FormatterServices.GetUninitializedObject(GetType(T))
        For Each f In GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            If f.FieldType Is GetType(SkClasses.Common.SkStringMath.SkStringData) Then f.SetValue(o, New SkClasses.Common.SkStringMath.SkStringData)
            If f.FieldType Is GetType(SkClasses.Common.SkLog.SKEventLog) Then f.SetValue(o, New SkClasses.Common.SkLog.SKEventLog)
            If f.FieldType Is GetType(SkClasses.Common.SkLog.SKFileLog) Then f.SetValue(o, New SkClasses.Common.SkLog.SKFileLog With {.strLogFile = IO.Path.Combine(IO.Path.GetTempPath(), "h2tankahyo_test.log")})
        Next
        Return DirectCast(o, T)
    End Function

    ''' <summary>The method Renkei calls for a mode (H2_SP_Yobidashi.Renkei.vb), with the caller's dictionary.</summary>
    Private Shared Function Mode(ByVal method As String, ParamArray args() As Object) As Object
        Dim m = GetType(H2_SP_Yobidashi).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic)
        Return m.Invoke(Make(Of H2_SP_Yobidashi)(), args)
    End Function

    <Fact>
    Public Sub Renkei_Tanka_GivesTheBaseUnitPriceCodesOfTheAppliedMaster()
        Dim codes = Function(master As String) As String()
                        Dim args() As Object = {New Dictionary(Of String, Object) From {{"適用基準単価", master}}, ""}
                        Mode("基礎単価コード取得", args)
                        Return Split(CStr(args(1)), vbCr)
                    End Function
        Assert.Equal({"D099000000141000000000", "D081013100000000000000"}, codes("岡山県"))
        Assert.Equal(7, codes("佐賀県").Length)
        Assert.Equal("D0999924K0163000000000", codes("川崎市").Last)
        ' An EH master longer than "EH" gets the 公土研 codes; "EH" alone adds none.
        Assert.Equal(codes("公土研_標準"), codes("EH東京都"))
        Assert.Equal(4, codes("EH東京都").Length)
        Assert.Equal(2, codes("EH").Length)
    End Sub

    <Fact>
    Public Sub Renkei_PackageCsvModes_ConvertOnlyTheOtherForm_AndSelectionConditionAlwaysPasses()
        Dim line As String = String.Join(vbTab, {"B3K00011-422510-00", "1", "歩車道境界ブロック", "", "", "", "", "ブロック種類", "A種"})
        Dim dic As New Dictionary(Of String, Object) From {{"施工P_非正規化CSV", line}}
        Assert.True(CBool(Mode("施工P_正規化CSV", dic)))
        Dim strNormal As String = CStr(dic("施工P_正規化CSV"))
        Assert.NotEqual("", New SkClasses.Common.SkStringMath.SkStringData().PrmGet(strNormal, "鏡"))
        Dim j = New H2Classes.Model.H2_SP_Models().Get_SP_keisu(line)
        Assert.Equal(j.C_code, New SkClasses.Common.SkStringMath.SkStringData().PrmGet(strNormal, "鏡").Split({"[タブ]"}, StringSplitOptions.None)(0))
        ' And back: the normalised form gives the 物調 line of the same condition.
        Dim back As New Dictionary(Of String, Object) From {{"施工P_正規化CSV", strNormal}}
        Assert.True(CBool(Mode("施工P_非正規化CSV", back)))
        Dim j2 = New H2Classes.Model.H2_SP_Models().Get_SP_keisu(CStr(back("施工P_非正規化CSV")))
        Assert.Equal({j.C_code, j.J1_name, j.J1_data}, {j2.C_code, j2.J1_name, j2.J1_data})
        ' Each mode hands the form it does not convert back as it came.
        Dim same As New Dictionary(Of String, Object) From {{"施工P_非正規化CSV", strNormal}}
        Mode("施工P_正規化CSV", same)
        Assert.Equal(strNormal, same("施工P_正規化CSV"))
        same = New Dictionary(Of String, Object) From {{"施工P_正規化CSV", line}}
        Mode("施工P_非正規化CSV", same)
        Assert.Equal(line, same("施工P_非正規化CSV"))

        Dim sel As New Dictionary(Of String, Object)
        Assert.True(CBool(Mode("選択条件", sel)))
        Assert.Equal("True", sel("チェック結果"))
    End Sub

    <Fact>
    Public Sub Renkei_AutoPostingJudgement_ReadsTheChoicesWithTheirNotesInTheirPlaces()
        ' A 神奈川県 condition whose third line (after a blank one) is the initial value for the orderer: the rule takes
        ' the choice at that line's place and answers with the choice's original list name, a note of the choice.
        Dim dicNet As New Dictionary(Of String, Object) From {
            {"条件_発注者", "神奈川県"}, {"条件タイトル", "施工区分"}, {"条件番号", "0"},
            {"条件項目リスト", "リスト名=人力施工" & "[改行]" & "[改行]" & "リスト名=機械施工[タブ]M900=自動確定初期値=神奈川県"}}
        Assert.True(CBool(Mode("自動積上_積上単価表_判定", dicNet)))
        Assert.Equal("機械施工", dicNet("strJyokenti"))
    End Sub

    ' ---- Condition matching: H2_SP_JyokenJIdo ----

    Private Shared Function Hantei(ByVal orderer As String, ByVal title As String, ByVal strPdf As String, ByVal strM900 As String,
                                   Optional ByVal dic設定 As Dictionary(Of String, Object) = Nothing) As String
        Return Make(Of H2_SP_JyokenJIdo)().GetHacyuJyokenValue(orderer, "", strPdf, strM900, New List(Of ListClass), 0, 0, title,
                                                               If(dic設定, New Dictionary(Of String, Object)), New List(Of Jyoken_Meisai))
    End Function

    <Fact>
    Public Sub ConditionMatching_NightWorkOfHiroshima_FromTheOrderDocument()
        ' Not named by the order document: no night work.
        Assert.Equal("なし", Hantei("広島県", "夜間割増", "施工箇所 市道[改行]規格 A種", ""))
        ' The document's remark decides before its condition lines.
        Assert.Equal("あり", Hantei("広島県", "夜間割増", "夜間割増 なし", "PDF備考=夜間割増あり"))
        ' No title, or an orderer without rules: nothing is matched.
        Assert.Equal("", Hantei("広島県", "", "", ""))
        Assert.Equal("", Hantei("大分県", "夜間割増", "", ""))
    End Sub

    <Fact>
    Public Sub ConditionMatching_TokyoTakesTheInitialValueOfTheSettings()
        Dim dic設定 As New Dictionary(Of String, Object) From {{"施工時間帯初期値", "昼間"}}
        Assert.Equal("昼間", Hantei("東京都_その他", "施工時間帯", "", "", dic設定))
        Assert.Equal("", Hantei("東京都_その他", "施工時間帯", "", ""))
    End Sub

    <Fact>
    Public Sub PackageStandardData_IsReadFromTheProgramFolder()
        Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(H2_SP_JyokenJIdo).Assembly.Location), "施工パッケージ明細.csv")
        Dim skfile As New SkClasses.Common.SkFile.SkFile
        skfile.Textfile_Output(path, "K001" & New String(","c, 20) & vbCrLf)
        Try
            Dim dic As New Dictionary(Of String, String)
            Assert.True(Make(Of H2_SP_JyokenJIdo)().Yomikomi_SekoPKijyun(dic))
            Assert.True(dic.ContainsKey("K001"))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ConditionMatching_NumericComparison_TakesTheSegmentOfTheOrderer()
        ' The first segment says 5 or less; the orderer's own segment says 10 or more, which 12 meets.
        Dim rec As New ListClass(0, "B", "A 5以下[:]広島県=10以上")
        Assert.Equal("B", Make(Of H2_SP_JyokenJIdo)().数値比較による判定("", "12", "12", "12", "施工幅", rec, Nothing, "広島県"))
    End Sub

    ' ---- Fractions of the parameter center: H2_SP_Keisan ----

    <Fact>
    Public Sub Fractions_TheRuleOfTheCodeAndCostingDate_RoundsTheValue()
        Dim k = Make(Of H2_SP_Keisan)()
        Dim rules As String = "端数処理[コード][開始年月日]2019/10/01[終了年月日][設定値]有効3桁四捨五入[備考]|" &
                              "端数処理[コード]D0100[開始年月日][終了年月日][設定値]小数第3位切り捨て[備考]"
        Dim at = Function(d As String) New Dictionary(Of String, Object) From {{"歩掛年月", d}, {"施工Ｐ_明細_単価_端数処理", rules}}
        ' The code's own rule wins over the rule for every code.
        Assert.Equal(1.23D, k.CalHasuSyoriFromParameterCenter(at("2020/05/01"), "施工Ｐ_明細_単価_端数処理", "D0100", 1.23456D))
        Assert.Equal(123D, k.CalHasuSyoriFromParameterCenter(at("2020/05/01"), "施工Ｐ_明細_単価_端数処理", "D0200", 123.456D))
        ' Outside the rule's period, before the rules apply at all (2018/10/01), or without rules: unchanged.
        Assert.Equal(123.456D, k.CalHasuSyoriFromParameterCenter(at("2019/05/01"), "施工Ｐ_明細_単価_端数処理", "D0200", 123.456D))
        Assert.Equal(1.23456D, k.CalHasuSyoriFromParameterCenter(at("2018/04/01"), "施工Ｐ_明細_単価_端数処理", "D0100", 1.23456D))
        Assert.Equal(1.23456D, k.CalHasuSyoriFromParameterCenter(at("2020/05/01"), "施工Ｐ_賃料_明細_単価_端数処理", "D0100", 1.23456D))
        ' Full-width digits name the same place; 処理しない keeps the value.
        Dim one = New Dictionary(Of String, Object) From {{"歩掛年月", "2020/05/01"}, {"K", "端数処理[コード][開始年月日][終了年月日][設定値]小数第１位切り上げ[備考]"}}
        Assert.Equal(13D, k.CalHasuSyoriFromParameterCenter(one, "K", "D0100", 12.01D))
        one("K") = "端数処理[コード][開始年月日][終了年月日][設定値]処理しない[備考]"
        Assert.Equal(12.01D, k.CalHasuSyoriFromParameterCenter(one, "K", "D0100", 12.01D))
    End Sub

    ' ---- Party-specific data: H2_SP_HacyusyabetuData ----

    <Fact>
    Public Sub PartyData_HierarchyName_AndTheStandardReplacementRow()
        Dim h = Make(Of H2_SP_HacyusyabetuData)()
        ' The first listed name found in the text wins.
        Assert.Equal("神奈川県", h.get_階層発注者名("神奈川県 横浜市役所 道路局"))
        Assert.Equal("横浜市役所", h.get_階層発注者名("横浜市役所"))
        Assert.Equal("", h.get_階層発注者名("大分県"))
        Assert.Equal("", h.get_階層発注者名(""))

        Dim strData As String = "x"
        Assert.True(h.追加データ置換_標準(strData, New Dictionary(Of String, Object) From {{"鉄筋工補正自動設定機能使用フラグ", "する"}}))
        Assert.Equal(vbCrLf & "B0K00231-810010-00[,]t[,]D096050510000000000000[,]t[,]鉄筋工", strData)
        Assert.True(h.追加データ置換_標準(strData, New Dictionary(Of String, Object) From {{"鉄筋工補正自動設定機能使用フラグ", "しない"}}))
        Assert.Equal("", strData)
        Assert.False(h.追加データ置換_標準(strData, New Dictionary(Of String, Object)))
    End Sub

    ' ---- Party-specific data: H2_SP_HacyusyabetuData (extra replacement rows) ----

    <Fact>
    Public Sub PartyData_ExtraRows_ARepeatedKeyWithSpacesTakesTheLaterYear_AndTheRowsAfterItStay()
        Dim h = Make(Of H2_SP_HacyusyabetuData)()
        Dim m = GetType(H2_SP_HacyusyabetuData).GetMethod("Data_追加データ置換", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim strData As String = " K1 [,]x[,]H27" & vbCrLf & " K1 [,]y[,]H28" & vbCrLf & "K2[,]z[,]H27"
        Dim args() As Object = {strData, New Dictionary(Of String, String), New Dictionary(Of String, String)}
        Assert.True(CBool(m.Invoke(h, args)))
        Dim dic = DirectCast(args(2), Dictionary(Of String, String))
        Assert.Equal(";A001=H0 H28", dic("K1"))
        Assert.Equal(";A001=H0 H27", dic("K2"))
        Assert.Equal(3, DirectCast(args(1), Dictionary(Of String, String)).Count)
    End Sub

    ' ---- Condition matching: H2_SP_JyokenJIdo.条件比較専用のキーワード置換 ----

    <Fact>
    Public Sub ConditionMatching_ScaleNames_AShortNameKeepsItsValue_AndATrailing未Becomes未満()
        Dim j = Make(Of H2_SP_JyokenJIdo)()
        ' A one-character 施工規模 name is kept, not lost to an empty value.
        Assert.Equal("上", j.条件比較専用のキーワード置換("施工規模", "上"))
        ' Short 施工規模 names still get the bare 上 / 未 completed; 施工内容 names need more than three characters.
        Assert.Equal("５ｔ未満", j.条件比較専用のキーワード置換("施工規模", "５ｔ未"))
        Assert.Equal("５ｔ以上", j.条件比較専用のキーワード置換("施工規模", "５ｔ上"))
        Assert.Equal("路上", j.条件比較専用のキーワード置換("施工内容", "路上"))
    End Sub

    ' ---- Numbers taken out of a detail's name and spec by a template: H2_SP_Yobidashi.GetSutiFromString ----

    <Fact>
    Public Sub NumberFromText_TheAsteriskStandsForAnyText_AndTheRestOfTheTemplateIsLiteral()
        Dim suti = Function(value As String, template As String) CStr(Mode("GetSutiFromString", value, template))
        Assert.Equal("1,200.5", suti("L = 1,200.5m", "L=#m"))
        ' "＊" is any text before "L=".
        Assert.Equal("12.5", suti("鋼管 全長L=12.5m", "＊L=#m"))
        ' Brackets are the brackets of the name, not a group of a pattern.
        Assert.Equal("150", suti("鋼管(150)", "(#)"))
    End Sub

    ' ---- The conversion of the condition matching data for the AI (H2_SP_Yobidashi.KeywordItchiYokohama.vb) ----

    <Fact>
    Public Sub AiDataConversion_ASourceFileEndingWithALineBreak_IsConvertedWhole()
        Dim sjis = Text.Encoding.GetEncoding("shift_jis")
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2_ai_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim head() As String = Enumerable.Range(0, 14).Select(Function(i) "c" & i).ToArray
            head(2) = "条件タイトル" : head(3) = "条件項目リスト" : head(4) = "PDF条件_work" : head(5) = "PDF条件項目値" : head(13) = "判定"
            Dim row() As String = Enumerable.Range(0, 14).Select(Function(i) "").ToArray
            row(2) = "施工区分" : row(3) = "人力" : row(4) = "施工 人力" : row(5) = "人力" : row(13) = "正"
            Dim src As String = IO.Path.Combine(dir, "条件突合.txt")
            Dim dst As String = IO.Path.Combine(dir, "DeepMatcherJP.csv")
            IO.File.WriteAllText(src, String.Join(vbTab, head) & vbCrLf & String.Join(vbTab, row) & vbCrLf, sjis)
            ' The form with the two paths (the other form, without any, converts every file of a folder and ends the program).
            Dim convert = GetType(H2_SP_Yobidashi).GetMethod("AI用データ変換", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                                              Nothing, {GetType(String), GetType(String)}, Nothing)
            Assert.True(CBool(convert.Invoke(Make(Of H2_SP_Yobidashi)(), New Object() {src, dst})))
            Assert.Contains("1,1,施工区分,人力,施工 人力,人力", IO.File.ReadAllText(dst, sjis))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ' ---- Tokyo condition names (東京都_条件対応表): H2_ViewModelClass.SekoPJyokenMei ----

    <Fact>
    Public Sub TokyoConditionNames_AnEntryOfAnotherGroupWithTheSameName_DoesNotStopTheRename()
        ' Group A's row 01 renames the choice "人力"; group B also has an entry named "人力", which is not A's.
        Dim tbl As New Dictionary(Of String, Object) From {
            {"A", "施工方法[,][,]"}, {"A01", "人力施工[,][,]1_人力"}, {"B", "施工時間帯[,][,]"}, {"B01", "人力[,][,]1_昼間"}}
        Dim settings = DirectCast(GetType(H2_SP_Yobidashi).GetField("gdic設定", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Dictionary(Of String, Object))
        settings("東京都_条件対応表") = tbl
        Try
            Dim args() As Object = {"A", "人力", New List(Of Jyoken_Meisai)}
            Dim name = GetType(H2_ViewModelClass).GetMethod("get_JyokenList_名称_sub", BindingFlags.Instance Or BindingFlags.NonPublic)
            Assert.Equal("01:人力施工", CStr(name.Invoke(Make(Of H2_ViewModelClass)(), args)))
        Finally
            settings.Remove("東京都_条件対応表")
        End Try
    End Sub

    ' ---- Display texts of the condition list: H2_ViewModelClass.get_JyokenList_sub_MakeDisp ----

    <Fact>
    Public Sub ConditionList_TwoKeysWithTheSameDisplayText_BothKeepTheText()
        Dim vm = Make(Of H2_ViewModelClass)()
        Dim dic As New Dictionary(Of String, String)
        Dim n As Integer = 0
        ' A key with the leading "×" and one without show the same text; neither is blank.
        Assert.Equal("A", vm.get_JyokenList_sub_MakeDisp("×A[,]x", dic, n))
        Assert.Equal("A", vm.get_JyokenList_sub_MakeDisp("A[,]x", dic, n))
    End Sub

    ''' <summary>Runs body with shared fields of H2_SP_Yobidashi (Friend) set to the given values, then puts them back.</summary>
    Private Shared Sub WithShared(ByVal values As Dictionary(Of String, Object), ByVal body As Action)
        Dim saved As New Dictionary(Of FieldInfo, Object)
        For Each kvp In values
            Dim f = GetType(H2_SP_Yobidashi).GetField(kvp.Key, BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            saved(f) = f.GetValue(Nothing)
            f.SetValue(Nothing, kvp.Value)
        Next
        Try
            body()
        Finally
            For Each kvp In saved
                kvp.Key.SetValue(Nothing, kvp.Value)
            Next
        End Try
    End Sub

    ' ---- The registered prices of a unit-price list: H2_ViewModelClass.登録単価_神奈川県県土整備局 ----

    <Fact>
    Public Sub RegisteredPrices_AnEntryWithAnEmptyText_TheListIsStillReturned()
        Dim plain As New ListClass(0, "b", "")
        Dim lst As New List(Of ListClass) From {New ListClass(0, "a", "●【12】砂"), plain}
        WithShared(New Dictionary(Of String, Object) From {{"gstr条件_発注者", ""}, {"gblnEH公土研", False}},
                      Sub()
                          Dim result = Make(Of H2_ViewModelClass)().登録単価_神奈川県県土整備局("選択列", lst, New List(Of Tankahyou_Meisai), "砂の一覧", "", New Dictionary(Of String, Object))
                          Assert.NotNull(result)
                          Assert.Contains(plain, result)
                      End Sub)
    End Sub

    <Fact>
    Public Sub RegisteredPrices_ACodeBracketLeftOpen_TheListIsStillReturned()
        ' The detail's code 12 starts the check of the registered entries; "●【34 砕石" has no closing bracket.
        Dim plain As New ListClass(0, "c", "砂利")
        Dim lst As New List(Of ListClass) From {New ListClass(0, "a", "●【12】砂"), New ListClass(0, "b", "●【34 砕石"), plain}
        Dim dic設定 As New Dictionary(Of String, Object) From {
            {"DicPdf明細一覧", New Dictionary(Of String, Object) From {{"明細_1", New Dictionary(Of String, Object) From {{"標準コード", "D1"}, {"コード", "12"}}}}}}
        WithShared(New Dictionary(Of String, Object) From {{"gstr条件_発注者", ""}, {"gblnEH公土研", False},
                                                              {"gdicT040", New Dictionary(Of String, String) From {{"T040_0", ""}}}},
                      Sub()
                          Dim result = Make(Of H2_ViewModelClass)().登録単価_神奈川県県土整備局("選択列", lst, New List(Of Tankahyou_Meisai) From {New Tankahyou_Meisai With {.M900 = ""}}, "砂の一覧", "", dic設定)
                          Assert.NotNull(result)
                          Assert.Contains(plain, result)
                      End Sub)
    End Sub

    ' ---- The corrections shown for the details: H2_ViewModelClass.hosei_Hantei ----

    <Fact>
    Public Sub Corrections_公土研_ADetailOutsideTheChoicesIsKeptForItsNightSurcharge()
        ' Detail A1 takes the night surcharge, B1 only the mountain one; no choice of 一覧_選択 names either.
        Dim dic設定 As New Dictionary(Of String, Object) From {
            {"生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ", "しない"}, {"夜間割増自動設定機能使用フラグ", "1"}, {"小型車割増自動設定機能使用フラグ", "0"},
            {"冬季割増自動設定機能使用フラグ", "0"}, {"山岳割増自動設定機能使用フラグ", "0"}, {"タイヤ損耗費自動設定機能使用フラグ", "0"},
            {"賃料補正自動設定機能使用フラグ", "0"}, {"賃料長期補正自動設定機能使用フラグ", "0"}, {"損率補正自動設定機能使用フラグorg", "しない"},
            {"施工量補正自動設定機能使用フラグ", ""}, {"鉄筋工補正自動設定機能使用フラグ", "しない"}, {"豪雪補正自動設定機能使用フラグ", "しない"},
            {"１日未満補正自動設定機能使用フラグ", "しない"}, {"条件指定による明細自動置換機能使用フラグ", "0"}, {"条件自動設定機能使用フラグ", "0"},
            {"適用基準単価", ""}}
        Dim detail = Function(kubun As String, code As String) New Tankahyou_Meisai With {.A001 = "D0 " & code, .M900 = "SPKubun=" & kubun & ";SPKijyun_Code=" & code}
        Dim t040 As New Dictionary(Of String, String) From {
            {"T040_1", "M900=SPKubun=A1;SPKijyun_Code=K1;夜間割増=あり"}, {"T040_2", "M900=SPKubun=B1;SPKijyun_Code=K2;山岳割増=あり"}}
        WithShared(New Dictionary(Of String, Object) From {{"gblnEH公土研", True}, {"gdicT040", t040}},
                      Sub()
                          Dim result = Make(Of H2_ViewModelClass)().hosei_Hantei(New List(Of Jyoken_Meisai), New List(Of Tankahyou_Meisai) From {detail("A1", "K1"), detail("B1", "K2")}, dic設定, "")
                          Assert.Equal("夜間割増", result.Trim)
                      End Sub)
    End Sub

    ' ---- The detail row of a kind: H2_ViewModelClass.getTankahyoMeisai_SPKubun ----

    <Fact>
    Public Sub DetailRowOfAKind_NoRowOfThatKind_GivesMinusOne()
        Dim rows As New List(Of Tankahyou_Meisai) From {New Tankahyou_Meisai With {.M900 = "SPkubun=Z1;SPKijyun_Code=K1"}}
        Assert.Equal(-1, Make(Of H2_ViewModelClass)().getTankahyoMeisai_SPKubun(rows, "K1", "", "", ""))
    End Sub

    ' ---- Condition names with numeric items: H2_ViewModelClass.条件選択名数値項目編集 ----

    <Fact>
    Public Sub ConditionName_TwoThicknessLabels_TheTextAfterTheSecondStays()
        Dim vm = Make(Of H2_ViewModelClass)()
        ' Only the first label's 国 is renamed; the second label and what follows it are kept.
        Assert.Equal("A[厚み補正  基準計算厚10][厚み補正 国20]B", vm.条件選択名数値項目編集("A[厚み補正国10][厚み補正国20]B"))
    End Sub

    ' ---- The user base prices of the base-price window in maintenance mode: ViewModel_SP_KijunTanka ----

    <Fact>
    Public Sub UserBasePrices_RowsHiddenByANameSearch_AreStillSaved()
        Dim vm = Make(Of ViewModel_SP_KijunTanka)()
        Dim row = Function(code As String, name As String) New Model_SP_KijunTanka With {.コード = code, .基準コード = "K" & code, .名称規格 = name, .基準単価編集 = 100D}
        GetType(ViewModel_SP_KijunTanka).GetField("_lst_SP_KijunTankaData", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(vm, New List(Of Model_SP_KijunTanka) From {row("1", "砂"), row("2", "砕石")})
        Assert.Equal(2, vm.SP_KijunTankaCollection.Count)
        Assert.True(vm.検索_名称規格("砂"))
        Assert.Equal(1, vm.SP_KijunTankaCollection.Count)
        Dim strData As String = ""
        Assert.True(vm.Get_SP_UserKijunTankaData保守(strData))
        Assert.Equal({"1", "2"}, Split(strData, vbNewLine).Select(Function(s) Split(s, "[,]")(0)).ToArray)
    End Sub
End Class
