Imports System.IO
Imports System.Net
Imports System.Threading
Imports Xunit
Imports DORVEVIA.Maintenance
Imports DORVEVIA.Maintenance.NorsaVik
Imports DORVEVIA.Maintenance.Net
Imports DORVEVIA.Maintenance.H2Cloud_ServiceReference

    ''' <summary>Part 003: licence check without a dongle, protection file, resumable download.</summary>
    <Collection("NorsaVik")>
    Public Class MaintenanceMasterTests

        ' ---- 003: licence check ----

        <Fact>
        Public Sub HardCheck_WithoutDongle_Refuses()
            ' Every test here uses the same Instance, and the collection attribute runs them one
            ' at a time. So any property a test changes must be put back.
            Dim p = NorsaVik_GI.Instance
            Dim msg As String = ""
            ' With no protector attached, Hard_Check returns False, leaves Protection_Type at None
            ' and explains itself in msg.
            Assert.False(p.Hard_Check(msg))
            Assert.Equal(H2.Maintenance.LicenseType.None, p.Protection_Type)
            Assert.Contains("プロテクタが見つかりません", msg)
        End Sub

        <Fact>
        Public Sub CheckLicense_ProtectorNotInProgramList_Refuses()
            Dim p = NorsaVik_GI.Instance
            Dim msg As String = ""
            ' The code 1234 is not in the comma list "6656,7000", so CheckLicense refuses it.
            p.Protection_Program = "6656,7000"
            p.Protection_Code = 1234
            Try
                Assert.False(p.CheckLicense(msg, "True"))
                Assert.Contains("プロテクタIDが異なる", msg)
            Finally
                ' This is reset in Finally so the shared instance does not carry the list into
                ' later tests.
                p.Protection_Program = ""
            End Try
        End Sub

        ' ---- 003: protection file ----

        Private Shared Function WriteProtectionFile(dir As String, code As Long) As NorsaVik_GI
            ' The helper sets the shared instance's folder and key, then builds p.Pro from three
            ' tables that each hold 6656 in L000.
            Dim p = NorsaVik_GI.Instance
            p.Protection_FilePath = dir
            p.Encryption_key0 = "1F"
            Dim msg As String = ""
            Dim t000 As New List(Of T000) From {New T000 With {.L000 = 6656, .L001 = 77, .A000 = "テスト利用者", .N000 = 13, .I000 = 6, .I001 = 2 Or 4}}
            Dim t010 As New List(Of T010) From {New T010 With {.L000 = 6656, .L010 = 2024, .L011 = 4, .A010 = "土木"}}
            Dim t020 As New List(Of T020) From {New T020 With {.L000 = 6656, .L010 = 2024, .L011 = 4, .L012 = 1, .L013 = 13, .L014 = 1}}
            ' msg is passed as the assertion message, so a failing Set_Structure shows its own
            ' reason.
            Assert.True(p.Set_Structure(t000, t010, t020, msg), msg)
            ' The name is the project id, "p" and the code as six digits. For code 6656 it ends
            ' "p006656.dat".
            Dim fileName = dir & "\" & p.project_id & "p" & code.ToString("000000") & ".dat"
            ' FreeFile picks an unused file number for the VB runtime's FileOpen, FilePut and
            ' FileClose, which write p.Pro as binary.
            Dim n = FreeFile()
            FileOpen(n, fileName, OpenMode.Binary, OpenAccess.Write)
            FilePut(n, p.Pro)
            FileClose(n)
            Return p
        End Function

        <Fact>
        Public Sub ProtectionFile_WrittenFromTables_IsReadBack()
            Dim dir = Path.Combine(Path.GetTempPath(), "h34pf" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(dir)
            Dim p = WriteProtectionFile(dir, 6656)
            p.Protection_Code = 6656
            ' User_Name is cleared first, so the next assertion proves File_Get set it from the
            ' file.
            p.User_Name = ""
            Dim msg As String = ""
            Assert.True(p.File_Get(msg), msg)
            Assert.Equal("テスト利用者", p.User_Name)
            Assert.Equal(77, p.User_Code)
            ' I000 was 6 and I001 was 2 Or 4, which is 6. Reading gives ProKubu 6, ProYomi 1,
            ' ProDobokuTanka 1 and ProSekou 0.
            Assert.Equal(6, p.ProKubu)
            Assert.Equal(1, p.ProYomi)
            Assert.Equal(1, p.ProDobokuTanka)
            Assert.Equal(0, p.ProSekou)
            ' The year 2024 and month 4 of the T010 row come back as "202404".
            Assert.Equal("202404", p.BukaNen(0))
            Assert.Equal("土木", p.BukaKou(0))
        End Sub

        <Fact>
        Public Sub ProtectionFile_OfAnotherProtector_IsRefused()
            Dim dir = Path.Combine(Path.GetTempPath(), "h34pf" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(dir)
            ' The file is named with 6657 but its records hold 6656. File_Get finds the file, then
            ' refuses it because the content does not match.
            Dim p = WriteProtectionFile(dir, 6657)  ' the record holds 6656
            p.Protection_Code = 6657
            Dim msg As String = ""
            Assert.False(p.File_Get(msg))
            Assert.Contains("違います", msg)
        End Sub

        ' ---- 003: download from a local server ----

        ''' <summary>Serves files from memory on 127.0.0.1, with byte ranges (206) when asked.</summary>
        Private Class LocalFileServer
            Implements IDisposable
            ''' <summary>
            ''' Files maps a path without its leading "/" to the bytes sent. RangeRequests records
            ''' each "name:Range" header for the asserts.
            ''' </summary>
            Private ReadOnly _listener As New HttpListener
            Public ReadOnly Files As New Dictionary(Of String, Byte())
            Public ReadOnly RangeRequests As New List(Of String)
            Public ReadOnly Prefix As String

            Public Sub New()
                ' Next excludes its upper bound, so the port is between 20000 and 39999.
                ' HttpListener prefixes must end in "/".
                Dim port = New Random().Next(20000, 40000)
                Prefix = "http://127.0.0.1:" & port & "/"
                _listener.Prefixes.Add(Prefix)
                _listener.Start()
                ' The thread is a background thread, so a listener that was never closed cannot
                ' keep the test process alive.
                Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
                t.Start()
            End Sub

            ''' <summary>
            ''' GetContext throws once Dispose closes the listener, and that Catch ends the loop.
            ''' </summary>
            Private Sub Serve()
                While _listener.IsListening
                    Dim ctx As HttpListenerContext
                    Try
                        ctx = _listener.GetContext()
                    Catch
                        Return
                    End Try
                    Try
                        ' For example "/f2.bin" becomes "f2.bin". A name not in Files gets 404
                        ' with an empty body.
                        Dim name = ctx.Request.Url.AbsolutePath.TrimStart("/"c)
                        Dim data As Byte() = Nothing
                        If Not Files.TryGetValue(name, data) Then
                            ctx.Response.StatusCode = 404
                        Else
                            Dim start As Integer = 0
                            Dim range = ctx.Request.Headers("Range")
                            If Not String.IsNullOrEmpty(range) Then
                                ' The list is written under a lock because this runs on the server
                                ' thread while the test thread reads it.
                                SyncLock RangeRequests
                                    RangeRequests.Add(name & ":" & range)
                                End SyncLock
                                ' Only the start offset is used, so "bytes=50000-" gives 50000.
                                ' The reply is 206 with Content-Range "bytes 50000-{len-1}/{len}".
                                start = Integer.Parse(range.Replace("bytes=", "").Split("-"c)(0))
                                ctx.Response.StatusCode = 206
                                ctx.Response.AddHeader("Content-Range", String.Format("bytes {0}-{1}/{2}", start, data.Length - 1, data.Length))
                            End If
                            ' The length is set before the body is written and counts only the
                            ' bytes from start on.
                            ctx.Response.ContentLength64 = data.Length - start
                            ctx.Response.OutputStream.Write(data, start, data.Length - start)
                        End If
                        ' Close sends the response. Any error is swallowed so that one broken
                        ' connection cannot stop the loop.
                        ctx.Response.Close()
                    Catch
                    End Try
                End While
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                _listener.Close()
            End Sub
        End Class

        <Fact>
        Public Sub DownLoad_SeveralFiles_OneResumedAfterCut_LandWhole()
            ' The context is cleared so completion callbacks do not wait on this thread, which
            ' only sleeps or blocks.
            SynchronizationContext.SetSynchronizationContext(Nothing)
            Dim dir = Path.Combine(Path.GetTempPath(), "h34dl" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(dir)
            Using server As New LocalFileServer
                Dim rnd As New Random(1)
                Dim list As New List(Of DownLoadData)
                For i = 1 To 3
                    ' Random(1) is seeded, so the data repeats on every run. The sizes are 201000,
                    ' 202000 and 203000 bytes.
                    Dim data(200000 + i * 1000 - 1) As Byte
                    rnd.NextBytes(data)
                    server.Files("f" & i & ".bin") = data
                    list.Add(New DownLoadData With {.uri = server.Prefix & "f" & i & ".bin", .destPath = Path.Combine(dir, "sub", "f" & i & ".bin"), .TotalBytesToReceive = data.Length})
                Next
                ' f2 was cut after 50000 bytes.
                Directory.CreateDirectory(Path.Combine(dir, "sub"))
                ' The first 50000 bytes of f2 stand on disk. With BytesReceivedResumeOnly at
                ' 50000, DownLoad must ask for the rest with a Range header.
                File.WriteAllBytes(list(1).destPath, server.Files("f2.bin").Take(50000).ToArray)
                list(1).BytesReceivedResumeOnly = 50000

                Dim dl As New DownLoad(2)
                dl._DownLoadList = list
                dl.StartTime = Now
                dl.downloadParallelFile()
                ' The loop polls every 100 ms for up to 60 seconds. The assertion after it catches
                ' a timeout.
                Dim until = DateTime.Now.AddSeconds(60)
                While dl.activeDownloadExist AndAlso DateTime.Now < until
                    Thread.Sleep(100)
                End While

                Assert.False(dl.activeDownloadExist)
                For i = 1 To 3
                    Assert.False(list(i - 1).flgError)
                    ' f2 is only equal if the fetched bytes were appended after the 50000 kept on
                    ' disk.
                    Assert.Equal(server.Files("f" & i & ".bin"), File.ReadAllBytes(list(i - 1).destPath))
                Next
                ' The recorded request proves the resume asked from byte 50000 on, rather than
                ' fetching the whole file.
                Assert.Contains("f2.bin:bytes=50000-", server.RangeRequests)
            End Using
        End Sub

        <Fact>
        Public Sub DownLoad_FileThatCannotBeFetched_EndsAsError_AndTheDownloadFinishes()
            SynchronizationContext.SetSynchronizationContext(Nothing)
            Dim dir = Path.Combine(Path.GetTempPath(), "h34dl" & Guid.NewGuid.ToString("N"))
            ' The product name is unique because the list state is saved under it in common
            ' application data, and that folder is deleted at the end.
            Dim product = "h34test" & Guid.NewGuid.ToString("N")
            Using server As New LocalFileServer
                server.Files("ok.bin") = New Byte(999) {}
                ' gone.bin is not served (404); with one connection the next file waits on its end.
                Dim list As New List(Of DownLoadData) From {
                    New DownLoadData With {.uri = server.Prefix & "gone.bin", .destPath = Path.Combine(dir, "gone.bin"), .TotalBytesToReceive = 1000},
                    New DownLoadData With {.uri = server.Prefix & "ok.bin", .destPath = Path.Combine(dir, "ok.bin"), .TotalBytesToReceive = 1000}}
                Dim dl As New DownLoad(1)
                ' Both files still have to be fetched, so the count is 2.
                Assert.Equal(2, dl.checkTotalBytesToReceive(list, product, ""))
                ' As H2_DownLoad: each file's end is reported; no active file left means the download is finished.
                Dim ended As New List(Of String)
                Dim finished As New ManualResetEventSlim
                ' Each file's end is recorded as "name:flgError". The event is set only once no
                ' download is left active.
                AddHandler dl._OpenReadCompleted, Sub(s, param, flgError)
                                                      ended.Add(Path.GetFileName(DirectCast(param, DownLoadData).destPath) & ":" & flgError)
                                                      If Not dl.activeDownloadExist Then finished.Set()
                                                  End Sub
                dl.downloadParallelFile()

                Assert.True(finished.Wait(30000))
                ' The 404 on gone.bin ends it as an error, and ok.bin still follows and completes.
                ' With one connection they end in list order.
                Assert.Equal({"gone.bin:True", "ok.bin:False"}, ended.ToArray)
                Assert.True(list(0).flgError)
                ' The file arrives whole at 1000 bytes.
                Assert.Equal(1000, New FileInfo(list(1).destPath).Length)
            End Using
            Directory.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor", product), True)
        End Sub

        <Fact>
        Public Sub DownloadFile_Cancelled_ThenResumed_LandsWhole()
            SynchronizationContext.SetSynchronizationContext(Nothing)
            Dim dest = Path.Combine(Path.GetTempPath(), "h34dl" & Guid.NewGuid.ToString("N") & ".bin")
            Using server As New LocalFileServer
                ' The file is 3,000,000 bytes, large enough that the first progress event comes
                ' while bytes are still arriving.
                Dim data(3000000 - 1) As Byte
                Call New Random(2).NextBytes(data)
                server.Files("big.bin") = data
                Dim done As New ManualResetEventSlim
                Dim last As FileDownloadCompletedEventArgs = Nothing
                Dim wc As New DownloadFileAsyncExtended
                AddHandler wc.DownloadCompleted, Sub(s, e)
                                                      last = e
                                                      done.Set()
                                                  End Sub
                ' Only the first progress event with bytes cancels. Later events, including those
                ' of the resume, are let through.
                Dim cutOnce As Boolean = True
                AddHandler wc.DownloadProgressChanged, Sub(s, e)
                                                            If cutOnce AndAlso e.BytesReceived > 0 Then
                                                                cutOnce = False
                                                                wc.CancelAsync()
                                                            End If
                                                        End Sub
                ' The user token must come back in the completion arguments.
                wc.DowloadFileAsync(server.Prefix & "big.bin", dest, "token", False)
                Assert.True(done.Wait(30000))
                Assert.True(last.Cancelled)
                Assert.Equal("token", last.userToken)
                ' A partial file shorter than the data proves the cancel landed mid-transfer.
                Dim cut = New FileInfo(dest).Length
                Assert.True(cut < data.Length)

                ' The event is reset before resuming, so the wait sees only the resume's
                ' completion.
                done.Reset()
                wc.ResumeAsync()
                Assert.True(done.Wait(30000))
                Assert.False(last.Cancelled)
                Assert.Null(last.ErrorMessage)
                ' The whole file matches only if the resume continued from the partial file's
                ' length.
                Assert.Equal(data, File.ReadAllBytes(dest))
            End Using
        End Sub

        <Fact>
        Public Sub DownLoadList_SavedThenChecked_KeepsDoneFilesAndResumesCutOnes()
            Dim dir = Path.Combine(Path.GetTempPath(), "h34xml" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(dir)
            Dim product = "h34test" & Guid.NewGuid.ToString("N")
            ' done.bin is whole at 1000 bytes, while cut.bin has 400 of its 1000.
            File.WriteAllBytes(Path.Combine(dir, "done.bin"), New Byte(999) {})
            File.WriteAllBytes(Path.Combine(dir, "cut.bin"), New Byte(399) {})
            ' make gives fresh entries on each call, so each DownLoad works on its own objects.
            ' These URIs are never fetched here.
            Dim make = Function() New List(Of DownLoadData) From {
                New DownLoadData With {.uri = "http://127.0.0.1/done.bin", .destPath = Path.Combine(dir, "done.bin"), .version = "2024010101", .TotalBytesToReceive = 1000},
                New DownLoadData With {.uri = "http://127.0.0.1/cut.bin", .destPath = Path.Combine(dir, "cut.bin"), .version = "2024010101", .TotalBytesToReceive = 1000}}
            Dim first As New DownLoad(1)
            first._DownLoadList = make()
            Assert.True(first.saveDownLoadList(product, ""))

            Dim second As New DownLoad(1)
            Dim list = make()
            ' Against the saved list, done.bin has the same version and full length, so it moves
            ' to the complete list. cut.bin stays, to resume from its 400 bytes.
            Assert.Equal(1, second.checkTotalBytesToReceive(list, product, ""))
            Assert.Equal("cut.bin", Path.GetFileName(second._DownLoadList.Single.destPath))
            Assert.Equal(400, second._DownLoadList.Single.BytesReceivedResumeOnly)
            Assert.True(second._DownLoadList_Complete.Single.flgComplate)

            ' A file of another version is fetched again from the start.
            Dim third As New DownLoad(1)
            Dim other = make()
            ' A changed version makes done.bin count again, so both files are due.
            other(0).version = "2024020101"
            Assert.Equal(2, third.checkTotalBytesToReceive(other, product, ""))
            ' This removes the saved list state written under the product name.
            Directory.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor", product), True)
        End Sub

        ' 004's rules (validators, copy/paste/link) sit on GrapeCity grid and WPF window types,
        ' which do not load under Mono (TypeLoadException on PresentationFramework), so they have no test here.

        ' ---- 003: settings text and disc settings ----

        ''' <summary>
        ''' JSON settings (as dicserialize level 0 writes them) with a number before the wanted section:
        ''' DicReverse still merges that section into the given dictionary.
        ''' </summary>
        <Fact>
        Public Sub DicReverse_JsonWithNumberBesideSection_MergesSection()
            ' This is the Maintenance project's own Dictionary helper, not the generic type.
            Dim fc As New DORVEVIA.Maintenance.Dictionary
            Dim dic As New Dictionary(Of String, Object) From {{"既存", "x"}}
            ' After the merge, dic holds "列"="A" beside the earlier "既存"="x". The number "版" ahead
            ' of the section neither stops the read nor drops existing keys.
            Assert.True(fc.DicReverse("定義", "{""版"": 2, ""定義"": {""列"": ""A""}}", dic))
            Assert.Equal("A", dic("列"))
            Assert.Equal("x", dic("既存"))
        End Sub

        ''' <summary>A DVD written at 2.4 (an entry of the speed list) keeps 2.4, not 2.</summary>
        <Fact>
        Public Sub JDFdata_DvdSpeed24_IsKept()
            Dim d As New JDFdata
            d.DISC_TYPE = "DVD"
            d.WRITING_SPEED = 2.4D
            ' The Decimal literal is exact, so equality shows the property kept 2.4 rather than
            ' cutting it to 2.
            Assert.Equal(2.4D, d.WRITING_SPEED)
        End Sub
    End Class
