Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Threading
Imports DORVEVIA.Maintenance
Imports DORVEVIA.Maintenance.Net

Namespace H2.Maintenance
    ''' <summary>
    ''' Main window of the maintenance program (StartupUri). It checks the list database for
    ''' updates on start and then every My.Settings.タイマー間隔 seconds (ct_Renkei
    ''' .Maintenance_Execute_Check) and shows the pending files; while the estimating program
    ''' runs it pops up ExTaskbarNotifier. ダウンロード fetches the server's file list
    ''' (Get_DownLoadFileList_forClient), after the protection file (H2_ProtectFile.Create), and downloads it with progress (Net.DownLoad), recording
    ''' each file in the list database (H2_ListAccdb.Update). 更新実行 hands over to the updater
    ''' (ct_Renkei.Maintenance_Execute). In the mode CD作成 it shows the startup-CD settings
    ''' (JDFSetteiView) only.
    ''' </summary>
    Partial Public Class H2_DownLoad
        Inherits Window

        ''' <summary>
        ''' Number of parallel connections each DownLoad instance is created with.
        ''' </summary>
        Private Const ConnectionCount As Integer = 3

        Private ReadOnly renkei As New ct_Renkei
        Private ReadOnly listAccdb As New H2_ListAccdb
        Private WithEvents timer As New DispatcherTimer
        ''' <summary>
        ''' A new DownLoad is created on each download click, and WithEvents moves the handlers to
        ''' the new instance.
        ''' </summary>
        Private WithEvents dl As DownLoad
        Private WithEvents notifier As ExTaskbarNotifier
        ''' <summary>
        ''' Files that failed in the current run. It is cleared at each start and written to the
        ''' list database by DownLoadFinished.
        ''' </summary>
        Private ReadOnly errorList As New List(Of DownLoadData)

        Private ReadOnly Property App_Properties As Application
            Get
                ' Gives access to the project's own Application members: Protect, RunMode and
                ' myLogFile.
                Return CType(System.Windows.Application.Current, Application)
            End Get
        End Property

        ''' <summary>Folder name of the download list (%ProgramData%\CalvaNor\&lt;OEM&gt;&lt;Registry_Name&gt;).</summary>
        Private ReadOnly Property productName As String
            Get
                ' This name is the key under which checkTotalBytesToReceive and saveDownLoadList
                ' keep the download list.
                Return renkei.system_OEM_name() & App_Properties.Protect.Registry_Name
            End Get
        End Property

        ''' <summary>The dload folder beside the program folder.</summary>
        Private ReadOnly Property dloadFolder As String
            Get
                ' The directory is taken twice. Example: C:\App\bin\H2.exe gives C:\App\bin, then
                ' C:\App, so the result is C:\App\dload.
                Return Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)), "dload")
            End Get
        End Property

        Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
            Title = renkei.system_name() & " " & Title
            ' CD mode returns before CheckUpdate and timer.Start, so no update checks ever run in
            ' it.
            If App_Properties.RunMode = RunModes.CDCreate Then
                Dim view As New JDFSetteiView With {.Owner = Me}
                view.ShowDialog()
                Close()
                Return
            End If
            CheckUpdate()
            ' Math.Max keeps a setting of 0 or below from producing a zero interval. Example:
            ' タイマー間隔 = 0 gives a tick every 1 second.
            timer.Interval = TimeSpan.FromSeconds(Math.Max(1, My.Settings.タイマー間隔))
            timer.Start()
        End Sub

        Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
            ' Only a running download skips the check; files left after 中断 stay pending (activeDownloadExist) but run no more.
            If dl IsNot Nothing AndAlso dl.IsBusy Then Return
            CheckUpdate()
        End Sub

        ''' <summary>Lists the pending updates and enables 更新実行 when the updater may run.</summary>
        Private Sub CheckUpdate()
            Dim lst As New List(Of H2_ListAccdb_Data)
            Dim status As String = renkei.Maintenance_Execute_Check(lst)
            ListView_Update.ItemsSource = lst
            ' Only the status saying the estimating program is not running enables 更新実行. Every
            ' other status disables it, including an unknown one.
            Button_Execute.IsEnabled = (status = "listAccdb更新有り_ct.exe実行中でない")
            Select Case status
                Case "Maintenance_Lock中"
                    TextBlock_Status.Text = "メンテナンス中です。"
                Case "listAccdb更新有り_ct.exe実行中"
                    TextBlock_Status.Text = "更新データがあります。" & renkei.system_name() & "を終了してから更新を実行してください。"
                    ShowNotifier(TextBlock_Status.Text)
                Case "listAccdb更新有り_ct.exe実行中でない"
                    TextBlock_Status.Text = "更新データがあります。"
                    ShowNotifier(TextBlock_Status.Text)
                Case "listAccdb更新無し"
                    TextBlock_Status.Text = "更新データはありません。"
                ' Any status string not matched above, including failures inside
                ' Maintenance_Execute_Check, lands here.
                Case Else
                    TextBlock_Status.Text = "更新の確認に失敗しました。"
            End Select
        End Sub

        Private Sub ShowNotifier(ByVal message As String)
            ' The popup is shown only while the window is inactive. The single notifier instance
            ' is created once and reused.
            If IsActive Then Return
            If notifier Is Nothing Then notifier = New ExTaskbarNotifier
            notifier.TextBlock1.Text = message
            notifier.Show()
        End Sub

        ''' <summary>
        ''' Clicking the popup restores and focuses this window.
        ''' </summary>
        Private Sub notifier_TaskbarNotifier_MouseUp() Handles notifier.TaskbarNotifier_MouseUp
            If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal
            Activate()
        End Sub

        Private Sub Button_Check_Click(sender As Object, e As RoutedEventArgs)
            CheckUpdate()
        End Sub

        ''' <summary>The server's file list for this protector as download entries.</summary>
        Private Function GetDownLoadList() As List(Of DownLoadData)
            Dim list As New List(Of DownLoadData)
            Dim client As New DORVEVIA.Maintenance.H2Cloud_ServiceReference.Service1Client("BasicHttpBinding_IService1", My.Settings.H2Cloudサーバー)
            Try
                ' Protection_Code is a Long. CInt throws OverflowException beyond the Integer
                ' range, and that exception reaches the click handler's Catch.
                Dim files = client.Get_DownLoadFileList_forClient(CInt(App_Properties.Protect.Protection_Code))
                Dim ss As New SkClasses.Common.SkStringMath.SkStringData
                For Each f In files
                    Dim uri As String = f.RootUrl.TrimEnd("/"c) & "/" & f.DownLoadFilePath.TrimStart("/"c)
                    list.Add(New DownLoadData With {
                        .uri = uri,
                        .destPath = Path.Combine(dloadFolder, f.ClientPath),
                        .version = ss.PrmGet(uri, "ver", "@"),
                        .TotalBytesToReceive = If(f.DownLoadFileSize, 0),
                        .ListTaisyo = f.ListTaisyo})
                Next
                client.Close()
            Catch
                ' On any failure the channel is aborted instead of closed. The exception is
                ' rethrown so Button_DownLoad_Click logs it and shows it.
                client.Abort()
                Throw
            End Try
            Return list
        End Function

        Private Sub Button_DownLoad_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' The rights of this protector are fetched again with the data (protection file).
                Call New H2_ProtectFile().Create(CStr(App_Properties.Protect.Protection_Code))
                Dim list = GetDownLoadList()
                dl = New DownLoad(ConnectionCount)
                errorList.Clear()
                ' When nothing is left to receive, the list is still saved and the status
                ' refreshed. No maintenance lock is taken on this path.
                If dl.checkTotalBytesToReceive(list, productName, "") = 0 Then
                    dl.saveDownLoadList(productName, "")
                    TextBlock_Status.Text = "ダウンロードするファイルはありません。"
                    CheckUpdate()
                    Return
                End If
                ' The lock is released by DownLoadFinished, by Button_Cancel_Click and by
                ' Window_Closing while busy.
                renkei.Maintenance_Lock()
                dl.StartTime = Now
                ProgressBar_DownLoad.Value = 0
                Button_DownLoad.IsEnabled = False
                Button_Execute.IsEnabled = False
                Button_Cancel.IsEnabled = True
                TextBlock_Status.Text = "ダウンロード中です。"
                dl.downloadParallelFile()
            Catch ex As Exception
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 4)
                TextBlock_Status.Text = "ダウンロードできません。" & ex.Message
            End Try
        End Sub

        Private Sub dl__ProgressChanged(sender As Object, param As Object, ProgressPercentage As Integer, YosokuZanTime As Double) Handles dl._ProgressChanged
            ' The bar uses the list's overall percentage, which includes resumed bytes, not the
            ' per-event ProgressPercentage argument.
            ProgressBar_DownLoad.Value = dl._DownLoadList_ProgressPercentage_ResumeInclude
            TextBlock_Progress.Text = String.Format("{0:0.0}%  残り約{1}", dl._DownLoadList_ProgressPercentage_ResumeInclude, DORVEVIA.Maintenance.stringConverter.convNumericToTime(dl._DownLoadList_YosokuTime))
        End Sub

        Private Sub dl__OpenReadCompleted(sender As Object, param As Object, flgError As Boolean) Handles dl._OpenReadCompleted
            ' A param that is not DownLoadData is not recorded, but it still triggers the
            ' completion check below.
            Dim data = TryCast(param, DownLoadData)
            If data IsNot Nothing Then
                If flgError Then
                    errorList.Add(data)
                Else
                    listAccdb.Update(data)
                End If
            End If
            ' Each completion checks whether any download is still active. The last one to finish
            ' runs DownLoadFinished once.
            If Not dl.activeDownloadExist Then DownLoadFinished()
        End Sub

        Private Sub DownLoadFinished()
            ' Saving the list first keeps its record of what was received before the status is
            ' refreshed.
            dl.saveDownLoadList(productName, "")
            If errorList.Count > 0 Then listAccdb.Update_ErrorData(errorList)
            renkei.Maintenance_Unlock()
            Button_DownLoad.IsEnabled = True
            Button_Cancel.IsEnabled = False
            CheckUpdate()
        End Sub

        Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
            If dl Is Nothing Then Return
            dl.cancelDownload()
            ' The list is saved after cancelling, so the files left unreceived stay pending.
            dl.saveDownLoadList(productName, "")
            renkei.Maintenance_Unlock()
            Button_DownLoad.IsEnabled = True
            Button_Cancel.IsEnabled = False
            TextBlock_Status.Text = "ダウンロードを中断しました。"
        End Sub

        Private Sub Button_Execute_Click(sender As Object, e As RoutedEventArgs)
            ' The window closes only when the updater was handed over successfully.
            If renkei.Maintenance_Execute() Then Close()
        End Sub

        Private Sub Button_Close_Click(sender As Object, e As RoutedEventArgs)
            Close()
        End Sub

        Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
            timer.Stop()
            ' Closing during a download cancels it, saves the list and releases the maintenance
            ' lock, so the lock is not left held.
            If dl IsNot Nothing AndAlso dl.IsBusy Then
                dl.cancelDownload()
                dl.saveDownLoadList(productName, "")
                renkei.Maintenance_Unlock()
            End If
            If notifier IsNot Nothing Then notifier.Close()
        End Sub
    End Class
End Namespace
