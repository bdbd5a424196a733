Imports System.Collections
Imports Xunit
Imports H2.Sekisan

''' <summary>
''' Part 005 (H2.Sekisan): the start chain's stages that need no WPF type (ApplicationSub). The COM entry
''' classes' tests are in SekisanComTests.
''' </summary>
Public Class SekisanTests

    ''' <summary>
    ''' The start chain as Application_Startup runs it, up to the first check that fails here: the global stage
    ''' stores the protection, the licence check on that stored protection refuses, having looked for every
    ''' protector part 003 accepts (the SuperPro key first; the device stand-ins find none), and the variable stage
    ''' refuses too when the program's system folder has no ctsys.mdb, having set what needs no database: the
    ''' product name of the program kind (the orderer master looks for it) and the Excel version (the print windows
    ''' refuse their outputs at 0).
    ''' </summary>
    <Fact>
    Public Sub StartChainRefusesWithoutLicenceAndWithoutSystemFiles()
        Dim props As New Hashtable
        Dim app As New ApplicationSub
        Assert.True(app.Application_Startup_Global(props))

        Dim msg As String = Nothing
        Assert.False(ApplicationSub.Check_Protect(TryCast(props("protect"), SkProtection.SkProtection.SkProtection_GI), msg))
        Assert.Contains("プロテクタ", msg)
        Assert.Contains("SuperPro", msg)

        Dim oldPath = H2Classes.Model.Global_Variable.System_Path
        Dim oldKubu = H2Classes.Model.Global_Variable.Program_Kubu, oldExcel = H2Classes.Model.Global_Variable.Excel_Version
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            H2Classes.Model.Global_Variable.System_Path = dir
            H2Classes.Model.Global_Variable.Program_Kubu = 14
            H2Classes.Model.Global_Variable.Excel_Version = 0
            Assert.False(app.Application_Startup_Variable())
            Assert.Contains("ctsys.mdb", app.StartupMessage)
            Assert.Equal("建築マスター", H2Classes.Model.Global_Variable.Program_OEM_Name)
            Assert.Equal(16, H2Classes.Model.Global_Variable.Excel_Version)
        Finally
            H2Classes.Model.Global_Variable.System_Path = oldPath
            H2Classes.Model.Global_Variable.Program_Kubu = oldKubu
            H2Classes.Model.Global_Variable.Excel_Version = oldExcel
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The variable stage's connection strings from a made-up S000 (the system database's link tables): each
    ''' CS_* gets the database file S000 names for its table, and the design database's folder is kept.
    ''' </summary>
    <Fact>
    Public Sub VariableStageSetsEveryConnectionFromS000()
        Dim gv = GetType(H2Classes.Model.Global_Variable)
        Dim names = {"CS_Sekkeisyo", "CS_Sagyo", "CS_Hyoujyun", "CS_User", "CS_User_KisoTanka", "CS_Gakusyu", "CS_Sonota", "Sekkeisyo_FilesPath"}
        Dim tables = {"T030", "\LINK", "T154", "T254", "T210", "T330", "T400"}
        Dim old = names.Select(Function(n) gv.GetProperty(n).GetValue(Nothing)).ToArray
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "ct_data")
        Try
            Dim ds As New H2Classes.Model.DataSet_Sys
            For Each t In tables
                Dim r = ds.S000.NewS000Row
                r.A000_リンクテーブル名 = t
                r.A011_ファイル_MDB = IO.Path.Combine(dir, t.Trim("\"c) & ".mdb")
                ds.S000.AddS000Row(r)
            Next
            ApplicationSub.Set_ConnectionStrings(ds, "ctsys.mdw")
            For i = 0 To tables.Length - 1
                Assert.Contains(IO.Path.Combine(dir, tables(i).Trim("\"c) & ".mdb"), CStr(gv.GetProperty(names(i)).GetValue(Nothing)))
            Next
            Assert.Equal(dir, H2Classes.Model.Global_Variable.Sekkeisyo_FilesPath)
        Finally
            For i = 0 To names.Length - 1
                gv.GetProperty(names(i)).SetValue(Nothing, old(i))
            Next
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
    End Sub

End Class
