' Runs the WPF application's startup. It takes a run mode and a password from the command line and
' publishes the shared protection, event log and log file objects in Application.Properties. It
' then loads protection settings from an INI file beside the executable and uses a named mutex to
' allow one instance per registry name. Next it initialises protection and builds the database
' connection strings, then reconciles the downloaded XML data files. Registry_Name must be read
' from the INI file before the mutex name is built. Exit, unhandled-exception and process-exit
' handlers reset the startup check count unless the mode is CD作成.
Imports System.IO
Imports System.Threading
Imports DORVEVIA.Maintenance.NorsaVik
Imports SkClasses.Common.SkSecurity
Imports SkClasses.Common.SkLog
Imports DORVEVIA.Maintenance.h2Log
Imports H2.Maintenance

Namespace H2.Maintenance
''' <summary>
''' Values compared against the first command-line argument held in RunMode.
''' </summary>
Module RunModes
    Public startup As String = "startup"
    Public CDCreate As String = "CD作成"
End Module

Partial Public Class Application

    ''' <summary>
    ''' Held from startup until Application_Exit releases it; it is set to Nothing on every path
    ''' that shuts down early.
    ''' </summary>
    Dim appMutex As Mutex '多重起動防止用

    Public Protect As NorsaVik_GI = NorsaVik_GI.Instance 'プロテクト
    Public myEventlog As New SKEventLog 'イベントログ
    Public myLogFile As New h2LogFile 'ログファイル
    ''' <summary>
    ''' Empty when no arguments were given, which is the only case where a startup failure shows a
    ''' message box; after startup it is cleared to "" unless it is CD作成.
    ''' </summary>
    Friend RunMode As String = ""
    Friend RunPassword As String = ""
    ''' <summary>
    ''' Shared so the exit and exception handlers can pass the key captured at the end of startup to
    ''' SetCheckCount.
    ''' </summary>
    Private Shared _MainteRegistoryKey As String = ""

    ''' <summary>
    ''' Registers OnProcessExit so the check count is also reset when the process ends without a
    ''' normal WPF exit.
    ''' </summary>
    Sub New()
        ' アプリケーションが終了した場合に呼び出される
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf OnProcessExit
    End Sub

    Private Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs) Handles Me.Startup

        Try
            ' Forces software rendering for every window in the process.
            System.Windows.Media.RenderOptions.ProcessRenderMode = System.Windows.Interop.RenderMode.SoftwareOnly

            'コマンドライン引数を取得する
            If e.Args.Length > 0 Then
                RunMode = e.Args(0)
                If e.Args.Length > 1 Then
                    RunPassword = e.Args(1)
                End If
            End If

            ' Later code can fetch these same instances by key from
            ' Application.Current.Properties.
            System.Windows.Application.Current.Properties("Protect") = Protect 'プロテクト
            System.Windows.Application.Current.Properties("myEventlog") = myEventlog 'イベントログ
            System.Windows.Application.Current.Properties("myLogFile") = myLogFile 'ログファイル

            Dim CurrentDirectory As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

            ' The log goes into a dload folder under the parent of the executable's folder, in a
            ' file named with the date as yyMMdd followed by Download.log.
            Dim DataDirectory As String = System.IO.Path.GetDirectoryName(CurrentDirectory)
            myLogFile.strLogFile = IO.Path.Combine(DataDirectory, "dload") & "\" & System.DateTime.Now.ToString("yyMMdd") & "Download.log"

            'プロテクト追加情報(IDKey,パスワード)
            Protect.Registry_Name = ""


            'プロテクト追加情報
            Dim inpfilename As String = CurrentDirectory & "\" & Protect.project_id & ".ini"

            ' The INI file is named after project_id. Each setting overrides the protection object
            ' only when its value is non-empty, so missing keys keep the defaults.
            If File.Exists(inpfilename) Then
                'HC暗号を外して設定ファイルから読み込む
                Dim IniFile As New SkClasses.Common.SkFile.SkFile
                Dim addinfo As String = Nothing
                addinfo = IniFile.IniFile_Get("プロテクト", "プログラム", "", inpfilename)
                If addinfo.Length > 0 Then
                    Protect.Protection_Program = addinfo
                End If
                addinfo = IniFile.IniFile_Get("設定", "レジストリ", "", inpfilename)
                If addinfo.Length > 0 Then
                    Protect.Registry_Name = addinfo
                End If
                addinfo = IniFile.IniFile_Get("設定", "プロテクト２", "", inpfilename)
                If addinfo.Length > 0 Then
                    Protect.Protection_2Code = addinfo
                End If
                addinfo = IniFile.IniFile_Get("設定", "プロテクトチェック", "", inpfilename)
                addinfo = IniFile.IniFile_Get("Sentinel", "センチネルプロトコル", "", inpfilename)
                If addinfo.Length > 0 Then
                    ' CShort throws on a non-numeric value, which lands in the outer Catch and
                    ' shuts the application down.
                    Protect.Protocol = CShort(addinfo)
                End If
                addinfo = IniFile.IniFile_Get("Sentinel", "センチネルアクセスモード", "", inpfilename)
                If addinfo.Length > 0 Then
                    Protect.SP_ServerName = CShort(addinfo)
                End If
                addinfo = IniFile.IniFile_Get("Sentinel", "センチネルＩＰアドレス", "", inpfilename)
                If addinfo.Length > 0 Then
                    Protect.IPAddress = addinfo
                End If
            End If

            '多重起動時の処理を行う
            'Mutexの名前を決める
            Protect.Protection_WithOut = GetSetting("CT" & Protect.Registry_Name, "Protect", "WithOut", String.Empty)
            ' Because the name includes Registry_Name, instances configured with different
            ' registry names do not block each other.
            appMutex = New Mutex(False, "H2.Maintenance" & Protect.Registry_Name)

            'すでに起動していると判断する
            If appMutex.WaitOne(0, False) = False Then

                ' WaitOne(0) returns at once, and False means another process owns the mutex. End
                ' below terminates the process immediately after Shutdown is requested.
                myEventlog.WriteEntry("多重起動はできません。", EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myLogFile.Append("多重起動はできません。", EventLogEntryType.Warning, 1)
                appMutex.Close()
                appMutex = Nothing
                System.Windows.Application.Current.Shutdown()
                End
            End If

            Dim Message As String = Nothing
            Protect.Protection_FilePath = CurrentDirectory
            Dim ProtectFile As New H2_ProtectFile
            ' Returns True on success; on failure Message carries the text that is logged and
            ' shown.
            If ProtectFile.Protect_InitaInitialize(Message) = True Then

                ' Only ProKubu 19 is remapped: other values below 0 or above 18 pass through the
                ' inner If unchanged.
                Select Case Protect.ProKubu
                    Case Is < 0, Is > 18
                        If Protect.ProKubu = 19 Then
                            ' Val reads the leading number of the WMI version string, so
                            ' "6.1.7601" gives 6.1 and the remap runs, while "10.0.19045" gives 10
                            ' and ProKubu stays 19.
                            If Val(GetOS()) < 10 Then '10以降のWinOSは指定なし
                                ' Example: a stored setup ID of "GM" sets ProKubu to 9, and an
                                ' unrecognised ID falls to 17.
                                Select Case GetSetting(Protect.project_id & CStr(Protect.Protection_Version), "setup", "ID", "")
                                    Case "CT"
                                        Protect.ProKubu = 0
                                    Case "DQ"
                                        Protect.ProKubu = 1
                                    Case "EH"
                                        Protect.ProKubu = 3
                                    Case "DQ1"
                                        Protect.ProKubu = 4
                                    Case "F9"
                                        Protect.ProKubu = 6
                                    Case "F9-01"
                                        Protect.ProKubu = 7
                                    Case "GM"
                                        Protect.ProKubu = 9
                                    Case "GR"
                                        Protect.ProKubu = 10
                                    Case "H2"
                                        Protect.ProKubu = 13
                                    Case "HR"
                                        Protect.ProKubu = 14
                                    Case "HU"
                                        Protect.ProKubu = 15
                                    Case "HW"
                                        Protect.ProKubu = 16
                                    Case "HY"
                                        Protect.ProKubu = 17
                                    Case "IG"
                                        Protect.ProKubu = 18
                                    Case Else
                                        '基本はWinNT版(HY)で動作
                                        Protect.ProKubu = 17
                                End Select
                            Else
                                '無いはず
                            End If
                        End If
                End Select

                Dim fName As String = AppDomain.CurrentDomain.FriendlyName
                myLogFile.Append(String.Format("{0} プロテクションタイプ={1}, プロテクトID={2}", fName, Protect.Protection_Type, Protect.Protection_Code), EventLogEntryType.Information, 0)

                'IDkeyを書き込む(バックアップでの使用)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & Protect.project_id & Protect.Registry_Name & "\mainte", "dload", "1")

                'DB接続文字列設定
                Dim simple3Des As New SkSimple3Des(Protect.project_id & Protect.Encryption_key0 & Protect.Encryption_key1 & Protect.Encryption_key2)
                Dim oleDBcsb As New OleDb.OleDbConnectionStringBuilder
                ' Starts from the saved connection string and overrides the data source,
                ' credentials and Jet system database, then writes the result back to the
                ' settings.
                oleDBcsb.ConnectionString = My.Settings.ctsysConnectionString
                oleDBcsb.DataSource = CurrentDirectory & "\" & Protect.project_id & "sys.mdb"
                oleDBcsb.Item("User ID") = simple3Des.DecryptData("")
                oleDBcsb.Item("Password") = simple3Des.DecryptData("ENCRYPTED_DB_PASSWORD")
                oleDBcsb.Item("Jet OLEDB:System database") = CurrentDirectory & "\" & Protect.project_id & "sys.mdw"
                oleDBcsb.Item("Jet OLEDB:Database Password") = simple3Des.DecryptData("")

                My.Settings.ctsysConnectionString = oleDBcsb.ConnectionString

                ' CD作成 mode only closes when its last window closes; every other mode makes sure
                ' the list database exists and stores its connection string.
                If RunMode = RunModes.CDCreate Then
                    'スタートアップ情報作成のみ
                    System.Windows.Application.Current.ShutdownMode = System.Windows.ShutdownMode.OnLastWindowClose
                Else
                    Dim listAccdb As New H2_ListAccdb
                    listAccdb.FileExist()
                    My.Settings.ListAccdbConnectionString = listAccdb.ConnectionString_create("")
                End If

                ' Saves both connection strings for later runs.
                My.Settings.Save()
            Else
                ' エラー
                myEventlog.WriteEntry(Message, EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
                myLogFile.Append(Message, EventLogEntryType.Warning, 2)
                If RunMode = "" Then
                    Beep()
                    System.Windows.MessageBox.Show(Message, My.Application.Info.Description, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
                End If
                ' Shutdown does not return from this method, so the steps after this If still run.
                appMutex.Close()
                appMutex = Nothing
                System.Windows.Application.Current.Shutdown()

            End If

            Dim renkei As New ct_Renkei
            ' Memory is initialised only in startup mode; the next If then clears startup to "",
            ' so later code treats it like a normal run.
            If RunMode = RunModes.startup Then
                renkei.kidoMemory() 'メモリを初期化する
            End If

            If RunMode <> RunModes.CDCreate Then
                RunMode = ""
            End If

            Dim appDataFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' The data folder is CommonApplicationData\CalvaNor\<OEM name><Registry_Name>.
            Dim folderPath As String = System.IO.Path.Combine(appDataFolder, "CalvaNor", renkei.system_OEM_name() & Protect.Registry_Name)

            Dim xmlFilePath As String = System.IO.Path.Combine(folderPath, "DownLoadData.xml")
            Dim xmlFilePath1 As String = System.IO.Path.Combine(folderPath, "DownLoadData1.xml")
            'ダウンロードデータの更新
            If System.IO.File.Exists(xmlFilePath1) Then
                If System.IO.File.Exists(xmlFilePath) Then
                    '両方が存在
                    If System.IO.File.GetLastWriteTime(xmlFilePath) > System.IO.File.GetLastWriteTime(xmlFilePath1) Then
                        My.Computer.FileSystem.DeleteFile(xmlFilePath1)
                    Else
                        My.Computer.FileSystem.DeleteFile(xmlFilePath)
                        My.Computer.FileSystem.RenameFile(xmlFilePath1, "DownLoadData.xml")
                    End If
                Else
                    'ファイル１のみが存在
                    My.Computer.FileSystem.RenameFile(xmlFilePath1, "DownLoadData.xml")
                End If
            End If

            ' Captured for the handlers that run after startup, which pass it to SetCheckCount.
            _MainteRegistoryKey = ct_Renkei.MainteRegistryKey

            'スタートアップCDは作成中はCDKEY削除されないよう環境変数をクリアしない
            '削除すると外部から管理されており、C2Maintetanceが立ち上がっていないことで起動チェックがかからない
            If RunMode <> RunModes.CDCreate Then
                ' 起動カウントをクリアする
                ct_Renkei.SetCheckCount("0", "")
            End If


        Catch ex As Exception

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myLogFile.Append(ex.Message, EventLogEntryType.Warning, 3)
            Beep()
            System.Windows.MessageBox.Show(ex.Message, "確認", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)

            ' appMutex is still Nothing if the failure came before it was created, or if it was
            ' already closed on a failure path.
            If appMutex IsNot Nothing Then
                appMutex.Close()
                appMutex = Nothing
            End If
            System.Windows.Application.Current.Shutdown()
        End Try

    End Sub

    ''' <summary>
    ''' Releases the mutex only when this instance still holds it. The Finally block resets the
    ''' check count even if the release throws.
    ''' </summary>
    Private Sub Application_Exit(ByVal sender As Object, ByVal e As System.Windows.ExitEventArgs) Handles MyBase.Exit

        Try

            If appMutex IsNot Nothing Then
                appMutex.ReleaseMutex()
                appMutex.Close()
                System.Windows.Application.Current.Shutdown()
            End If

        Catch ex As Exception

        Finally
            'スタートアップCDは作成中はCDKEY削除されないよう環境変数をクリアしない
            If RunMode <> RunModes.CDCreate Then
                ' 起動カウントをクリアする
                ct_Renkei.SetCheckCount("0", "")
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Handled is not set, so the exception still ends the application after the check count is
    ''' reset with the captured key.
    ''' </summary>
    Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles MyBase.DispatcherUnhandledException
        'スタートアップCDは作成中はCDKEY削除されないよう環境変数をクリアしない
        If RunMode <> RunModes.CDCreate Then
            ' 起動カウントをクリアする
            ct_Renkei.SetCheckCount("0", _MainteRegistoryKey)
        End If

    End Sub

    Private Sub OnProcessExit(ByVal sender As Object, ByVal e As EventArgs)
        ' 例外が発生した場合の処理を記述
        'スタートアップCDは作成中はCDKEY削除されないよう環境変数をクリアしない
        If RunMode <> RunModes.CDCreate Then
            ' 起動カウントをクリアする
            ct_Renkei.SetCheckCount("0", _MainteRegistoryKey)
        End If
    End Sub

    ''' <summary>
    ''' Reads Win32_OperatingSystem.Version through late-bound WMI; if several objects are returned,
    ''' the last one wins.
    ''' </summary>
    Private Function GetOS() As String

        ' Errors are skipped, so a WMI failure returns whatever strOSname holds at that point,
        ' possibly Nothing.
        On Error Resume Next
        Dim objWMIService As Object
        Dim objColItems As Object
        Dim objOS As Object
        Dim strComputer As String
        Dim strOSname As String

        strComputer = "."
        objWMIService = GetObject("winmgmts:" & _
          "\\" & strComputer & "\root\cimv2")
        objColItems = objWMIService.InstancesOf("Win32_OperatingSystem")

        For Each objOS In objColItems
            strOSname = objOS.version
        Next

        objWMIService = Nothing
        objColItems = Nothing
        objOS = Nothing

        Return (strOSname)

        '識別のための例を次に挙げます。

        'XP Pro 5.1
        'XP 5.1
        'XP Media Center Edition 2005 5.1
        'XP Tablet Edition 2005 5.1
        'XP x64 5.2
        'Windows Server 2003 5.2
        'Windows Home Server 5.2 
        'Vista 6.0
        'Server 2008 6.0
    End Function

End Class
End Namespace
