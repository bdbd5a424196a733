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
    ''' stores the protection, the licence check on that stored protection refuses (the dongle stand-in finds no
    ''' protector) as it does without any protection, and the variable stage refuses too when the program's
    ''' system folder has no ctsys.mdb, having set what needs no database: the product name of the program kind
    ''' (the orderer master looks for it) and the Excel version (the print windows refuse their outputs at 0).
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
        ' The program reads the ct.ini beside it, whatever the current folder.
        Assert.Equal(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ct.ini"), ApplicationSub.IniFilePath)
    End Sub

    ''' <summary>
    ''' The licence as the protection reads it: the protection file part 003 writes (NorsaVik_GI.Set_Structure and
    ''' FilePut of its record) gives the user, the program kind and the rights; a file of another serial is refused;
    ''' and without a protector the licence check still refuses, whatever the file holds.
    ''' </summary>
    <Fact>
    Public Sub LicenceFileGivesTheRightsButWithoutProtectorTheCheckRefuses()
        Dim protect = SkProtection.SkProtection.SkProtection_GI.Instance
        Dim writer = DORVEVIA.Maintenance.NorsaVik.NorsaVik_GI.Instance
        Dim oldFolder = protect.Protection_FilePath, oldKey = writer.Encryption_key0
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Try
            Dim msg As String = ""
            writer.Encryption_key0 = "1F"
            Assert.True(writer.Set_Structure(
                New List(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.T000) From {New DORVEVIA.Maintenance.H2Cloud_ServiceReference.T000 With {.L000 = 1234, .L001 = 56, .A000 = "テスト建設", .N000 = 1, .I000 = 13, .I001 = 2 Or 512}},
                New List(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.T010) From {New DORVEVIA.Maintenance.H2Cloud_ServiceReference.T010 With {.L010 = 2019, .L011 = 4, .A010 = "土木"}},
                New List(Of DORVEVIA.Maintenance.H2Cloud_ServiceReference.T020) From {New DORVEVIA.Maintenance.H2Cloud_ServiceReference.T020 With {.L010 = 2019, .L011 = 4, .L012 = 0, .L013 = 34, .L014 = 1}}, msg), msg)
            Dim n = FreeFile()
            FileOpen(n, IO.Path.Combine(dir, "ctp001234.dat"), OpenMode.Binary, OpenAccess.Write)
            FilePut(n, writer.Pro)
            FileClose(n)

            protect.Protection_FilePath = dir
            protect.Protection_Code = 1234
            protect.Encryption_key0 = "1F"
            Assert.True(protect.File_Get(msg), msg)
            Assert.Equal("テスト建設", protect.User_Name)
            Assert.Equal(56, protect.User_Code)
            Assert.Equal(13, protect.ProKubu)
            Assert.Equal(1, protect.ProYomi)
            Assert.Equal(1, protect.ProKihon)
            Assert.Equal(0, protect.ProDobokuTanka)
            Assert.Equal({"201904"}, protect.BukaNen)
            Assert.Equal({"2019040034001"}, protect.KisoTan)

            IO.File.Move(IO.Path.Combine(dir, "ctp001234.dat"), IO.Path.Combine(dir, "ctp001235.dat"))
            protect.Protection_Code = 1235
            Assert.False(protect.File_Get(msg))
            Assert.Contains("違います", msg)

            Assert.False(protect.CheckLicense(msg))
            Assert.Contains("プロテクタ", msg)
        Finally
            protect.Protection_FilePath = oldFolder
            protect.Protection_Code = 0
            protect.Encryption_key0 = ""
            protect.User_Name = ""
            protect.User_Code = 0
            protect.ProKubu = 0
            protect.ProYomi = 0
            protect.ProKihon = 0
            protect.BukaNen = New String() {}
            protect.BukaKou = New String() {}
            protect.KisoTan = New String() {}
            writer.Encryption_key0 = oldKey
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
