Imports System.Collections
Imports Xunit
Imports H2.Sekisan

''' <summary>
''' Part 005 (H2.Sekisan): the start chain's stages that need no WPF type (ApplicationSub) and the dictionary
''' hand-over the COM entry classes (VB6_Innsatu / VB6_Kihon) make with their VB6 host.
''' </summary>
Public Class SekisanTests

    ''' <summary>
    ''' The start chain as Application_Startup runs it, up to the first check that fails here: the global stage
    ''' stores the protection, the licence check on that stored protection refuses (the dongle stand-in finds no
    ''' protector) as it does without any protection, and the variable stage refuses too when the program's
    ''' system folder has no ctsys.mdb.
    ''' </summary>
    <Fact>
    Public Sub StartChainRefusesWithoutLicenceAndWithoutSystemFiles()
        Dim props As New Hashtable
        Dim app As New ApplicationSub
        Assert.True(app.Application_Startup_Global(props))

        Dim msg As String = Nothing
        Assert.False(ApplicationSub.Check_Protect(TryCast(props("protect"), SkProtection.SkProtection.SkProtection_GI), msg))
        Assert.Contains("プロテクタ", msg)
        Assert.False(ApplicationSub.Check_Protect(Nothing, msg))

        Dim oldPath = H2Classes.Model.Global_Variable.System_Path
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            H2Classes.Model.Global_Variable.System_Path = dir
            Assert.False(app.Application_Startup_Variable())
            Assert.Contains("ctsys.mdb", app.StartupMessage)
        Finally
            H2Classes.Model.Global_Variable.System_Path = oldPath
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>ct.ini beside the program names the registry key: [設定] レジストリ, "" when missing or blank.</summary>
    <Fact>
    Public Sub IniFileNamesTheRegistryKey()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N") & ".ini")
        Try
            Assert.Equal("", ApplicationSub.ReadRegistryName(file))
            Dim sjis = Text.Encoding.GetEncoding("shift_jis")
            IO.File.WriteAllText(file, "[他]" & vbCrLf & "レジストリ=違う" & vbCrLf & "[設定]" & vbCrLf & "レジストリ = H2Test" & vbCrLf, sjis)
            Assert.Equal("H2Test", ApplicationSub.ReadRegistryName(file))
            IO.File.WriteAllText(file, "[設定]" & vbCrLf & "レジストリ=   " & vbCrLf, sjis)
            Assert.Equal("", ApplicationSub.ReadRegistryName(file))
        Finally
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
        Assert.Equal("ct.ini", IO.Path.GetFileName(ApplicationSub.IniFilePath))
    End Sub

    ''' <summary>
    ''' The COM hand-over of Show_Innsatu(Scripting.Dictionary) / Show_Kihon(Scripting.Dictionary): the host's
    ''' Scripting.Dictionary becomes a Dictionary(Of String, Object) (keys as text), the mode writes its results
    ''' into it, and on the way back the caller's variable gets a new Scripting.Dictionary with every entry while
    ''' the old one is emptied.
    ''' </summary>
    <Fact>
    Public Sub ScriptingDictionaryRoundTripCarriesResultsBack()
        Dim skDic As New SkClasses.Common.Dictionary
        Dim sdicPrm As New Scripting.Dictionary
        sdicPrm.Add("モード", "コードのソート")
        sdicPrm.Add("ProKubu", 13)
        sdicPrm.Add(5, "数値キー")
        Dim hostRef = sdicPrm

        Dim dicPrm As Dictionary(Of String, Object) = skDic.ConvertFromScriptingDictionary(sdicPrm)
        Assert.Equal("コードのソート", skDic.ValueGet(dicPrm, "モード", ""))
        Assert.Equal(13, dicPrm("ProKubu"))
        Assert.Equal("数値キー", dicPrm("5"))

        ' the mode's result goes into the dictionary
        skDic.ValueSet(dicPrm, "innsaturesult", "OK")

        ' Finally block of Show_Innsatu(Scripting.Dictionary)
        With sdicPrm
            sdicPrm = skDic.ConvertToScriptingDictionary(dicPrm)
            .RemoveAll()
        End With

        Assert.Equal(0, hostRef.Count)
        Assert.Equal(4, sdicPrm.Count)
        Assert.Equal("OK", sdicPrm("innsaturesult"))
        Assert.Equal("コードのソート", sdicPrm("モード"))
    End Sub

    ''' <summary>
    ''' Show_Kihon mode IN_JidouPrmHosyu hands the design's parameter text ("引渡変数") to the automatic parameter
    ''' maintenance and takes the text back: each key once with its first value, entries without a key dropped;
    ''' a text without entries is refused and left as it was.
    ''' </summary>
    <Fact>
    Public Sub JidouPrmHosyuRewritesTheParameterText()
        Dim d As String = SkClasses.Common.SkStringMath.SkStringData.DefaultDelimita
        Dim strText As String = "A=1" & d & "B=2" & d & "A=3" & d & "=x" & d & "ohne"
        Assert.True(New IN_JidouPrmHosyu.H2_IN_ViewModel().kaishi(strText))
        Dim entries = SkClasses.Common.SkStringMath.SkStringData.PrmToDictionary(strText)
        Assert.Equal({"A", "B"}, entries.Keys.ToArray)
        Assert.Equal("1", entries("A"))
        Assert.Equal("2", entries("B"))

        Dim empty As String = "ohne"
        Assert.False(New IN_JidouPrmHosyu.H2_IN_ViewModel().kaishi(empty))
        Assert.Equal("ohne", empty)
        Assert.False(New IN_JidouPrmHosyu.H2_IN_ViewModel().kaishi(""))
    End Sub

End Class
