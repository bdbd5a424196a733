Imports System.IO
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports Xunit

''' <summary>
''' Rules of the maker's libraries (SkClasses, H2Classes' shared core) that the parts rest on and that need no
''' WPF type: parameter strings, rounding, text forms, XML, the file log.
''' </summary>
Public Class LibraryTests

    ''' <summary>
    ''' Test helpers are held in fields. xUnit builds a new LibraryTests instance for each test, so
    ''' no state carries over between tests through these fields.
    ''' </summary>
    Private ReadOnly sd As New SkStringData
    Private ReadOnly sm As New SkStringMath

#Region "パラメータ文字列"

    <Fact>
    Public Sub PrmGet_ReadsValueByTrimmedKey_AndGivesEmptyForMissingKey()
        ' The key " 名称編集 " has spaces around it, and the lookup without spaces still finds it, so
        ' PrmGet trims stored keys. A key that is absent, or a Nothing parameter string, gives ""
        ' rather than throwing.
        Dim prm = "項目名=直接工事費計;出力=False; 名称編集 =直接工事費;数量編集=-"
        Assert.Equal("False", sd.PrmGet(prm, "出力"))
        Assert.Equal("直接工事費", sd.PrmGet(prm, "名称編集"))
        Assert.Equal("", sd.PrmGet(prm, "単位編集"))
        Assert.Equal("", sd.PrmGet(Nothing, "出力"))
    End Sub

    <Fact>
    Public Sub PrmGet_UsesTheGivenDelimiter_AndKeepsEqualsInValue()
        ' The delimiter can be several characters. "値=A=B" reads back as "A=B", so only the first
        ' "=" of a pair splits key from value.
        Dim line = "Row=3[;]値=A=B[;]Col=7"
        Assert.Equal("3", sd.PrmGet(line, "Row", "[;]"))
        Assert.Equal("A=B", sd.PrmGet(line, "値", "[;]"))
    End Sub

    <Fact>
    Public Sub PrmSet_ReplacesInPlace_AppendsNew_AndRoundTripsThroughPrmGet()
        ' PrmSet keeps the pair order: an existing key has its value replaced where it stands, and
        ' a new key is added at the end after the delimiter.
        Dim prm = "項目名=経費;出力=False;出力順=0"
        prm = sd.PrmSet(prm, "出力=True")
        Assert.Equal("項目名=経費;出力=True;出力順=0", prm)
        ' An empty value is still written as "代理店=", and PrmGet reads it back as "", the same
        ' answer as for a missing key.
        prm = sd.PrmSet(prm, "代理店=")
        Assert.Equal("項目名=経費;出力=True;出力順=0;代理店=", prm)
        Assert.Equal("", sd.PrmGet(prm, "代理店"))
        ' On an empty string PrmSet gives a single pair that PrmGet can read. With "," as the
        ' delimiter, the space inside "x y" is kept as it is.
        Assert.Equal("x", sd.PrmGet(sd.PrmSet("", "a=x"), "a"))
        Assert.Equal("a=0,b=x y", sd.PrmSet("a=0", "b=x y", ","))
    End Sub

    <Fact>
    Public Sub KeywordHenkan_KeepsSeparatorsOutOfParameterValues()
        ' The text holds "=", ";" and a line break. The encoded key must contain neither "=" nor
        ' ";", so it can be stored as a PrmSet value and decoded back to the same text.
        Dim text = "A=1;B" & vbCrLf & "C"
        Dim key = sd.KeywordHenkanToKey(text)
        Assert.DoesNotContain("=", key)
        Assert.DoesNotContain(";", key)
        Assert.Equal(text, sd.KeywordHenkanToWord(key))
        Assert.Equal(text, sd.KeywordHenkanToWord(sd.PrmGet(sd.PrmSet("", "式=" & key), "式")))
    End Sub

    <Fact>
    Public Sub ParameterCenter_ReadsAttributes_OnlyWithinTheRecordsPeriod()
        ' There are two records split by "|". The first runs from 2019/04/01 to 2020/03/31. The
        ' second starts 2020/04/01 and has an empty end date.
        Dim records = "単価表[コード]B3K1[開始年月日]2019/04/01[終了年月日]2020/03/31[設定値]1|単価表[コード]B3K2[開始年月日]2020/04/01[終了年月日][設定値]2"
        ' The attribute names come from the bracketed tags of the records, in the order they
        ' appear.
        Dim names = sd.ParameterCenter属性名配列(records)
        Assert.Equal(New String() {"コード", "開始年月日", "終了年月日", "設定値"}, names)
        ' The date 2021/05/01 is after the first record's end, and the second record has no end
        ' date. So only the second record yields a value, giving {"2"}.
        Dim found = records.Split("|"c).Select(Function(r) sd.ParameterCenter値取出("2021/05/01", r, names, "設定値")).Where(Function(v) v <> "").ToList
        Assert.Equal(New String() {"2"}, found)
        ' With an empty date the value is read without any period check, so the first record gives
        ' its code.
        Assert.Equal("B3K1", sd.ParameterCenter値取出("", records.Split("|"c)(0), names, "コード"))
        ' This overload takes the whole record text and a table name, and here returns the first
        ' record's value "1". An attribute that no record has gives "".
        Assert.Equal("1", sd.ParameterCenter値取出(records, "単価表", "設定値"))
        Assert.Equal("", sd.ParameterCenter値取出(records, "端数処理"))
    End Sub

#End Region

#Region "Dictionary"

    <Fact>
    Public Sub ValueGet_GivesDefaultForMissingKeyAndForNothing()
        ' The name is written in full to tell this helper class apart from the generic
        ' Dictionary(Of ,) used beside it.
        Dim fc As New SkClasses.Common.Dictionary
        ' "空" is present but holds Nothing. ValueGet gives the default for it just as it does for
        ' the missing "ProMode".
        Dim dic As New Dictionary(Of String, Object) From {{"ProKubu", 13}, {"空", Nothing}}
        Assert.Equal(13, fc.ValueGet(dic, "ProKubu", 0))
        Assert.Equal(2, fc.ValueGet(dic, "ProMode", 2))
        Assert.Equal("", fc.ValueGet(dic, "空", ""))
    End Sub

    <Fact>
    Public Sub ValueSet_AddsOrReplaces_ButRefusesAnotherTypeInTypedDictionary()
        Dim fc As New SkClasses.Common.Dictionary
        Dim dic As New Dictionary(Of String, Object)
        ' The string "false" is written first and then the Boolean True under the same key. The
        ' second call replaces the value, so the stored value is the Boolean, not text.
        fc.ValueSet(dic, "公土研", "false")
        fc.ValueSet(dic, "公土研", True)
        Assert.Equal(True, dic("公土研"))
        ' In a Decimal-typed dictionary an Integer 2 is refused with an exception, while 2.5D
        ' replaces 1.5D.
        Dim dec As New Dictionary(Of String, Decimal) From {{"率", 1.5D}}
        Assert.ThrowsAny(Of Exception)(Sub() fc.ValueSet(dec, "率", 2))
        fc.ValueSet(dec, "率", 2.5D)
        Assert.Equal(2.5D, dec("率"))
    End Sub

    <Fact>
    Public Sub Dicserialize_RoundTripsNestedSettings_InBothTextForms()
        Dim fc As New SkClasses.Common.Dictionary
        Dim dic As New Dictionary(Of String, Object) From {
            {"歩掛年月", "2021/04/01"},
            {"直工機能設定", New Dictionary(Of String, Object) From {{"明細種類リスト", "A,B"}, {"複数設計書自動表示", "する"}}}}
        ' Both text forms, levels -1 and 0, must read back through dicserializeReverce at level 0
        ' into a dictionary equal to the source.
        For Each level In {-1, 0}
            Dim text As String = ""
            Assert.True(fc.dicserialize(level, dic, text))
            Dim back As New Dictionary(Of String, Object)
            Assert.True(fc.dicserializeReverce(0, back, text))
            Assert.True(fc.DicCompare(dic, back))
            Dim msg As String = ""
            ' valueGet2 walks a comma path, section then key. Get_dicserializeValue reads the same
            ' value straight from the text without building a dictionary.
            Assert.Equal("する", fc.valueGet2(back, "直工機能設定,複数設計書自動表示", msg))
            Assert.Equal("する", New SkStringData().Get_dicserializeValue(text, "直工機能設定", "複数設計書自動表示"))
        Next
        Dim err As String = ""
        ' An unknown key on the path gives "" and fills the ByRef message, so callers must check
        ' the message to tell a miss from an empty value.
        Assert.Equal("", fc.valueGet2(dic, "直工機能設定,無い", err))
        Assert.NotEqual("", err)
    End Sub

#End Region

#Region "文字列"

    <Fact>
    Public Sub MojiSeiri_Itigenka_単位_MakesUnitsHalfWidth()
        ' Both the full-width "ｍ２" and the single-character cubic-metre sign become plain
        ' half-width text.
        Assert.Equal("m2", sd.MojiSeiri_Itigenka_単位("ｍ２"))
        Assert.Equal("m3", sd.MojiSeiri_Itigenka_単位("㎥"))
    End Sub

    <Fact>
    Public Sub ファイル名禁則文字処理_ReplacesCharactersWindowsForbids()
        Dim name = sd.ファイル名禁則文字処理("見積/A:B*?.xlsx")
        ' GetInvalidFileNameChars differs by platform, so the characters Windows forbids are added
        ' by hand. None of them may remain, and the extension must survive.
        Assert.Equal(-1, name.IndexOfAny(Path.GetInvalidFileNameChars.Concat({"/"c, ":"c, "*"c, "?"c}).ToArray))
        Assert.EndsWith(".xlsx", name)
    End Sub

    <Fact>
    Public Sub StrSuti_PadsAndFormatsNumbers()
        ' The format string goes to .NET formatting: "D2" pads 7 to "07". Text input such as
        ' "1234.6" is turned into a number first, and "{0:N0}" rounds it to "1,235".
        Assert.Equal("07", sm.StrSuti("D2", 7))
        Assert.Equal("000000000012", sm.StrSuti("D12", "12"))
        Assert.Equal("1,235", sm.StrSuti("{0:N0}", "1234.6"))
    End Sub

#End Region

#Region "端数処理"

    ''' <summary>
    ''' A negative digit count rounds left of the point: -3 on 123456 gives 123000, and 切り上げ at -2
    ''' lifts 101 to 200. 切り上げ moves -1.1 away from zero to -2.
    ''' </summary>
    <Theory>
    <InlineData("四捨五入", 0, "2.5", "3")>
    <InlineData("切り捨て", -3, "123456", "123000")>
    <InlineData("切り上げ", -2, "101", "200")>
    <InlineData("切り上げ", 0, "-1.1", "-2")>
    <InlineData("処理しない", 0, "1.234", "1.234")>
    Public Sub HasuSyori_RoundsToDigitsByMethod(method As String, digits As Integer, value As String, expected As String)
        ' Both values are parsed with the invariant culture, so "." is the decimal point on any
        ' machine.
        Assert.Equal(Decimal.Parse(expected, Globalization.CultureInfo.InvariantCulture),
                     sm.HasuSyori(method, digits, Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)))
    End Sub

    <Fact>
    Public Sub HasuSyori_WithMode_RoundsToSignificantDigits()
        ' With the mode argument the digit count means significant digits: 123.5 cut to 3 gives
        ' 123, and 12350 rounded to 3 gives 12400. CalcYukoketa skips leading and trailing zeros,
        ' so "12300" and "0.0125" each count 3.
        Assert.Equal(123D, sm.HasuSyori("", "切り捨て", 3, 123.5D))
        Assert.Equal(12400D, sm.HasuSyori("", "四捨五入", 3, 12350D))
        Assert.Equal(3, sm.CalcYukoketa("12300"))
        Assert.Equal(3, sm.CalcYukoketa("0.0125"))
    End Sub

    <Fact>
    Public Sub Cal_ComputesOnTextsAndJisRoundsHalfToEven()
        ' Adding the texts gives exactly "0.3". JIS rounding takes a half to the even neighbour
        ' (2.5 to 2, 3.5 to 4), and dividing by "0" gives "0" rather than an error.
        Assert.Equal("0.3", sm.cal_足算("0.1", "0.2", 31))
        Assert.Equal("2", sm.cal_端数処理("JIS四捨五入", "2.5", 0))
        Assert.Equal("4", sm.cal_端数処理("JIS四捨五入", "3.5", 0))
        Assert.Equal("0", sm.cal_除算("1", "0", 31))
    End Sub

#End Region

#Region "XML・ログ・その他"

    Public Class XmlRow
        Public Property 名称 As String
        Public Property 値 As Decimal
    End Class

    <Fact>
    Public Sub SkXmlSerializer_WriteThenRead_GivesTheSameList_AndRefusesBrokenText()
        Dim xs As New SkClasses.Common.Xml.SkXmlSerializer("", "", "")
        Dim text As String = ""
        ' Write serializes the list into the ByRef text. The negative Decimal checks that the sign
        ' and the type survive the trip.
        Assert.True(xs.Write(text, New List(Of XmlRow) From {New XmlRow With {.名称 = "基礎", .値 = 1.5D}, New XmlRow With {.名称 = "損料", .値 = -2D}}))
        Dim back As New List(Of XmlRow)
        Assert.True(xs.Read(text, back))
        Assert.Equal({"基礎", "損料"}, back.Select(Function(r) r.名称).ToArray)
        Assert.Equal(-2D, back(1).値)
        ' A broken text makes Read return False. The list still holds the two rows from the
        ' earlier read, so a failed Read neither clears it nor adds to it.
        Assert.False(xs.Read("<ArrayOfXmlRow><", back))
        Assert.Equal(2, back.Count)
    End Sub

    <Fact>
    Public Sub SKFileLog_AppendsLinesWithCallerAndMessage_MakingTheFolder()
        ' The folder has a unique name and the log sits two levels below it, so Append has to
        ' create the missing folders itself.
        Dim dir = Path.Combine(Path.GetTempPath, "hk_log_" & Guid.NewGuid.ToString("N"))
        Dim log As New SkClasses.Common.SkLog.SKFileLog With {.strLogFile = Path.Combine(dir, "sub", "t.log")}
        Try
            ' The line ends with the entry type, the number, the calling method's name and the
            ' message. So Append finds its caller without being told.
            Assert.True(log.Append("一行目", EventLogEntryType.Warning, 2))
            Assert.True(log.Append("二行目"))
            Dim lines = File.ReadAllLines(log.strLogFile, Text.Encoding.UTF8)
            Assert.Equal(2, lines.Length)
            Assert.EndsWith(",Warning,2,SKFileLog_AppendsLinesWithCallerAndMessage_MakingTheFolder,一行目", lines(0))
            ' A log whose strLogFile was never set refuses to append and returns False.
            Assert.False(New SkClasses.Common.SkLog.SKFileLog().Append("no file set"))
        Finally
            ' The folder is removed in Finally, so it goes even when an assertion fails.
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub SkSecurity_FukugoUndoesAngoka_OnlyWithTheSameKey()
        Dim ss As New SkClasses.Common.SkSecurity.SkSecurity
        Dim ango As String = Nothing
        Dim bytes As Byte() = Nothing
        ' Angoka fills the encrypted text and bytes through ByRef arguments, and Fukugo with the
        ' same key and IV restores the original.
        Assert.True(ss.Angoka("パスワード", ango, bytes, SkClasses.Common.SkSecurity.SkSecurity.SecurityKey0, SkClasses.Common.SkSecurity.SkSecurity.SecurityIV0))
        Assert.NotEqual("パスワード", ango)
        Dim plain As String = Nothing
        Assert.True(ss.Fukugo(plain, ango, "", SkClasses.Common.SkSecurity.SkSecurity.SecurityKey0, SkClasses.Common.SkSecurity.SkSecurity.SecurityIV0))
        Assert.Equal("パスワード", plain)
        ' With another key, Fukugo either fails, so the If gives Nothing, or yields other text.
        ' Either way the result must not equal the original.
        Assert.NotEqual("パスワード", If(ss.Fukugo(plain, ango, "", "other", SkClasses.Common.SkSecurity.SkSecurity.SecurityIV0), plain, Nothing))
    End Sub

    <Fact>
    Public Sub SkExcel_ConvertsColumnsBothWays()
        Dim x As New SkExcel
        ' Columns count from 1: 28 is 26 letters plus two, so "AB". 16384 is "XFD".
        Assert.Equal("A", x.ExcelColNotoChr(1))
        Assert.Equal("AB", x.ExcelColNotoChr(28))
        Assert.Equal("XFD", x.ExcelColNotoChr(16384))
        Dim c As Integer, r As Integer
        ' "$" signs are ignored, and column and row come back through ByRef: 28 and 40.
        Assert.True(x.ExcelColRowBunkatu("$AB$40", c, r))
        Assert.Equal(28, c)
        Assert.Equal(40, r)
    End Sub

    <Fact>
    Public Sub SkFile_IniFile_Get_ReadsKeyOfSection_WithDefault()
        Dim f = Path.GetTempFileName
        Try
            ' The file is written in Shift_JIS. The value is quoted and has spaces around "=", and
            ' the same key also sits in another section.
            File.WriteAllText(f, "[設定]" & vbCrLf & "レジストリ = ""H2""" & vbCrLf & "[Sentinel]" & vbCrLf & "レジストリ=X", Text.Encoding.GetEncoding("shift_jis"))
            Dim sf As New SkClasses.Common.SkFile.SkFile
            ' The quotes and spaces are stripped, only the named section is read, and a missing
            ' key gives the given default.
            Assert.Equal("H2", sf.IniFile_Get("設定", "レジストリ", "", f))
            Assert.Equal("none", sf.IniFile_Get("設定", "プロテクト２", "none", f))
        Finally
            File.Delete(f)
        End Try
    End Sub

    <Fact>
    Public Sub Access_ConnectionString_NamesWorkgroupAndDatabasePassword()
        Dim cs = New Access().Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", "C:\d\a.mdb", "C:\d\a.mdw", "dbpw", "user", "pw")
        ' The string is parsed back into keys, so the checks do not depend on key order or
        ' quoting.
        Dim b As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = cs}
        Assert.Equal("Microsoft.ACE.OLEDB.12.0", CStr(b("Provider")))
        Assert.Equal("C:\d\a.mdb", CStr(b("Data Source")))
        Assert.Equal("C:\d\a.mdw", CStr(b("Jet OLEDB:System database")))
        Assert.Equal("dbpw", CStr(b("Jet OLEDB:Database Password")))
        Assert.Equal("user", CStr(b("User ID")))
    End Sub

    <Fact>
    Public Sub 週休補正係数Dictionary_KeepsOnlyCoefficientKeys()
        ' Only the 週休補正係数_ keys are kept, in their order, with their values left as text.
        Dim d = Global.DORVEVIA.Maintenance.週休補正.Generate週休補正係数Dictionary("週休補正区分=4週8休;階層=土木;週休補正係数_労務=1.05;週休補正係数_機械=1.04")
        Assert.Equal({"週休補正係数_労務", "週休補正係数_機械"}, d.Keys.ToArray)
        Assert.Equal("1.04", d("週休補正係数_機械"))
    End Sub

#End Region

End Class
