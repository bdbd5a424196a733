Imports Xunit
Imports H2.Sekisan

''' <summary>
''' Part 005's COM entry class VB6_Kihon as its VB6 host calls it. VB6_Innsatu holds a window-typed field, so
''' Mono (no WPF) cannot load it and its modes have no test here.
''' </summary>
Public Class SekisanComTests

    ''' <summary>
    ''' Show_Kihon mode Progress, as the host drives the progress dialog of a long run: each 処理 becomes the
    ''' dialog's next state in its progress file (更新 with the run number and texts, 中断, 終了); an unknown
    ''' 処理 is refused.
    ''' </summary>
    <Fact>
    Public Sub ProgressModeHandsEachStateToTheDialog()
        Dim oldTemp = H2Classes.Model.Global_Variable.Temp_Path
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        Try
            H2Classes.Model.Global_Variable.Temp_Path = dir
            Dim file = IO.Path.Combine(dir, H2Classes.View.H2ProgressViewManager.ProgressFileName)
            Dim kihon As New VB6_Kihon

            Dim prm As New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "更新"}, {"実行番号", "3"}, {"text", "明細読込中"}}
            Assert.True(kihon.Show_Kihon(prm))
            Assert.Equal("実行番号=3;text=明細読込中;progress=False;", IO.File.ReadAllText(file))

            prm = New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "更新"}, {"実行番号", "4"}, {"text", "t"}, {"subtext", "s"}}
            Assert.True(kihon.Show_Kihon(prm))
            Assert.Equal("実行番号=4;text=t;subtext=s;progress=False;", IO.File.ReadAllText(file))

            Assert.True(kihon.Show_Kihon(New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "中断"}}))
            Assert.Equal("text=stop非表示;progress=False;", IO.File.ReadAllText(file))

            Assert.True(kihon.Show_Kihon(New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "終了"}}))
            Assert.Equal("text=終了;progress=False;", IO.File.ReadAllText(file))

            Assert.False(kihon.Show_Kihon(New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "未対応"}}))
            Assert.Equal("text=終了;progress=False;", IO.File.ReadAllText(file))
        Finally
            H2Classes.Model.Global_Variable.Temp_Path = oldTemp
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' The COM hand-over of Show_Kihon(Scripting.Dictionary): the host's Scripting.Dictionary becomes a
    ''' Dictionary(Of String, Object) (keys as text) for the mode, and on the way back the caller's variable gets
    ''' a new Scripting.Dictionary with every entry while the one handed in is emptied.
    ''' </summary>
    <Fact>
    Public Sub ScriptingDictionaryHandOverReturnsEveryEntry()
        Dim oldTemp = H2Classes.Model.Global_Variable.Temp_Path
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        Try
            H2Classes.Model.Global_Variable.Temp_Path = dir
            Dim sdicPrm As New Scripting.Dictionary
            sdicPrm.Add("モード", "Progress")
            sdicPrm.Add("処理", "更新")
            sdicPrm.Add("実行番号", 2)
            sdicPrm.Add(5, "数値キー")
            Dim hostRef = sdicPrm

            Assert.True(New VB6_Kihon().Show_Kihon(sdicPrm))
            Assert.Equal("実行番号=2;text=;progress=False;", IO.File.ReadAllText(IO.Path.Combine(dir, H2Classes.View.H2ProgressViewManager.ProgressFileName)))

            Assert.NotSame(hostRef, sdicPrm)
            Assert.Equal(0, hostRef.Count)
            Assert.Equal(4, sdicPrm.Count)
            Assert.Equal("数値キー", sdicPrm("5"))
            Assert.Equal("Progress", sdicPrm("モード"))
        Finally
            H2Classes.Model.Global_Variable.Temp_Path = oldTemp
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        End Try
    End Sub


    ''' <summary>
    ''' Progress 処理 自動計上開始: the dialog's sub-text carries the start line and time of the automatic posting.
    ''' </summary>
    <Fact>
    Public Sub AutoPostingStartSendsItsStartTime()
        Dim oldTemp = H2Classes.Model.Global_Variable.Temp_Path
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, "h2_sekisan_test_" & Guid.NewGuid.ToString("N"))
        Try
            H2Classes.Model.Global_Variable.Temp_Path = dir
            Assert.True(New VB6_Kihon().Show_Kihon(New Dictionary(Of String, Object) From {{"モード", "Progress"}, {"処理", "自動計上開始"}}))
            Dim text = IO.File.ReadAllText(IO.Path.Combine(dir, H2Classes.View.H2ProgressViewManager.ProgressFileName))
            Assert.StartsWith("実行番号=5;text=自動計上をしています。;subtext=", text)
            Assert.Contains("自動計上開始:", text)
        Finally
            H2Classes.Model.Global_Variable.Temp_Path = oldTemp
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        End Try
    End Sub
End Class
