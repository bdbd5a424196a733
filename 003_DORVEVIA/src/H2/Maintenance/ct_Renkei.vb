' Links the maintenance side to the main program in four ways: it maps the protection code ProKubu
' to a display name and icon, decides whether a maintenance download is due, and starts the
' downloader. A lock row in the database is read by Maintenance_Lock_Check and set or cleared by
' Maintenance_Lock and Maintenance_Unlock; it can stop both the check and the launch. The
' downloader is started only while the main program's executable is not running. Registry and
' data-folder helpers copy settings over from a previously installed system's name to the current
' one, and shared members keep a check counter under the per-user mainte key.
Option Explicit On

Imports System.IO

Namespace H2.Maintenance
Public Class ct_Renkei
    ''' <summary>
    ''' Used to test whether the main program's executable is already running before a status is
    ''' reported or a process is started.
    ''' </summary>
    Private SkProcess As New SkClasses.Common.Diagnostics.Process

    ''' <summary>
    ''' Captured once when the type is first used, so it is Nothing if no Application exists at that
    ''' moment. The shared counter helpers check for that before logging.
    ''' </summary>
    Private Shared App_Properties As Application = CType(Application.Current, Application)
    ''' <summary>
    ''' Lets only one caller at a time within this process run the read-then-write in
    ''' IncrementCheckCount.
    ''' </summary>
    Private Shared _LockObj As Object = New Object()

    ''' <summary>
    ''' システムの名称を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function system_name() As String
        ' An exception while reading the protection settings is logged as a warning and yields an
        ' empty name, which then shows as a blank in messages such as the one in
        ' Maintenance_Execute.
        Try
            Return getsystem_OEM_name(App_Properties.Protect.ProKubu)

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' システムの名称を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function system_OEM_name() As String
        ' Gives the same result as system_name. It is the name used to build the machine-wide
        ' registry key and the data folder path below.
        Try
            Return getsystem_OEM_name(App_Properties.Protect.ProKubu)

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Codes 11 and 12 share the name of code 0. Any unlisted code falls back to a generic name,
    ''' including 1, 4 and 8, which getProgram_Kubu_From_ProjectID can produce.
    ''' </summary>
    Public Function getsystem_OEM_name(ProKubu As Integer) As String
        Select Case ProKubu
            Case 0 ' 土木マスター７
                Return "土木マスター７"
            Case 13 ' 土木マスター８
                Return "土木マスター８"
            Case 17 ' 土木マスター１０
                Return "土木マスター１０"
            Case 11, 12 ' 土木マスター７ＧＩ　マルチ・水専用
                Return "土木マスター７"
            Case 14 '  建築マスター
                Return "建築マスター"
            Case 3 '  ピラミッド
                Return "ピラミッド"
            Case 6 '  土木積算ＣＯＲＥ
                Return "土木積算ＣＯＲＥ"
            Case 7 '  土木マスター５ＣＥＡＤ　広島市レンタル版
                Return "土木マスター５ＣＥＡＤ　広島市レンタル版"
            Case 9 '  ピラミッドＮＥＯ
                Return "ピラミッドＮＥＯ"
            Case 10 '  IPH積算システム
                Return "IPH積算システム"
            Case 15 '  ピラミッドＩＩ
                Return "ピラミッドⅡ"
            Case 16 '  土木マスター８　業務委託版
                Return "土木マスター８ 業務委託版"
            Case 19 ' 土木マスター１１
                Return "土木マスター１１"
            Case Else
                Return "積算システム"
        End Select

    End Function

    ''' <summary>
    ''' An exact match on the stored project ID picks the code. An unknown or empty ID gives 0, the
    ''' same as "CT"; for example "EH" gives 3, which getsystem_OEM_name turns into that system's
    ''' name.
    ''' </summary>
    Public Function getProgram_Kubu_From_ProjectID(projectID As String) As Integer

        Select Case projectID
            Case "CT"
                Return 0
            Case "DQ"
                Return 1
            Case "EH"
                Return 3 ' ピラミッド
            Case "DQ1"
                Return 4
            Case "F9"
                Return 6
            Case "F9-01"
                Return 7
            Case "F9-02"
                Return 8
        End Select
        Return 0

    End Function

    ''' <summary>
    ''' システムのアイコンを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function system_ico() As System.Drawing.Icon
        Try
            ' Code 15 reuses the icon of code 9. Every unlisted code, including 11, 12 and 13,
            ' gets the icon for code 0.
            Select Case App_Properties.Protect.ProKubu
                Case 0 ' 土木マスター７
                    Return My.Resources._1000
                Case 3 '  ピラミッド
                    Return My.Resources._1003
                Case 6 '  土木積算ＣＯＲＥ
                    Return My.Resources._1006
                Case 7 '  土木マスター５ＣＥＡＤ　広島市レンタル版
                    Return My.Resources._1007
                Case 9 '  ピラミッドＮＥＯ
                    Return My.Resources._1009
                Case 10 '  IPH積算システム
                    Return My.Resources._1010
                Case 14 '  建築マスター
                    Return My.Resources._1014
                Case 15 '  ピラミッドＩＩ
                    Return My.Resources._1009
                Case 16 '  土木マスター８　業務委託版
                    Return My.Resources._1016
                Case 17 ' 土木マスター１０
                    Return My.Resources._1017
                Case 19 ' 土木マスター１１
                    Return My.Resources._1019
                Case Else
                    Return My.Resources._1000
            End Select

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            ' After logging, Nothing is returned, so callers must allow for a missing icon.
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' ct_Maintenance実行チェック
    ''' </summary>
    Friend Function Maintenance_Execute_Check(ByRef MaintenanceTaisyou As List(Of H2_ListAccdb_Data)) As String

        ' Computed outside the Try, this is the folder of the running assembly, where the main
        ' program's executable is looked for.
        Dim SystemCtPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        Try
            ' Maintenance_Lock中なら停止
            Dim strLockName As String = ""

            ' A lock held under the name "Download" does not stop the check, so the update status
            ' is still reported while that lock exists. A lock under any other name returns the
            ' lock status string.
            If Maintenance_Lock_Check(strLockName) = True AndAlso strLockName <> "Download" Then
                Return "Maintenance_Lock中"
            End If
            ' listAccdb（更新 or 初）の確認
            Dim obj_H2_ListAccdb As New H2_ListAccdb
            '更新分チェック
            obj_H2_ListAccdb.checkUpdate(MaintenanceTaisyou)

            ' listAccdb（更新 or 初）ありなら
            If MaintenanceTaisyou.Count > 0 Then

                ' Reached only when the list, as it stands after checkUpdate, holds at least one
                ' entry. A list that is still Nothing throws at Count and ends in the catch, which
                ' leads to an empty result.
                Dim systemExePath As String

                ' Codes 6 and 19 use IH.Sekisan.exe from the assembly folder, and every other code
                ' uses project_id plus ".exe" there; project_id "CT" gives folder\CT.exe.
                ' Maintenance_Execute and kidoMemory pick the path the same way.
                Select Case App_Properties.Protect.ProKubu
                    Case 6, 19
                        systemExePath = Path.Combine(SystemCtPath, "IH.Sekisan.exe")
                    Case Else
                        systemExePath = SystemCtPath & "\" & App_Properties.Protect.project_id & ".exe"
                End Select

                ' Whether the program is running only decides which of the two update-present
                ' strings comes back; nothing is started here.
                If SkProcess.During_execution(systemExePath) = True Then

                    Return "listAccdb更新有り_ct.exe実行中"

                Else
                    Return "listAccdb更新有り_ct.exe実行中でない"

                End If
            Else
                Return "listAccdb更新無し"
            End If

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        ' Reached only after an exception, since every path in the Try returns. An empty string
        ' therefore means the check failed.
        Return ""

    End Function

    ''' <summary>
    ''' ct_Maintenanceの実行 
    ''' </summary>
    Friend Function Maintenance_Execute() As Boolean
        Try
            Dim SystemCtPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            Dim systemExePath As String

            Select Case App_Properties.Protect.ProKubu
                Case 6, 19
                    systemExePath = Path.Combine(SystemCtPath, "IH.Sekisan.exe")
                Case Else
                    systemExePath = SystemCtPath & "\" & App_Properties.Protect.project_id & ".exe"
            End Select

            ' Launching is refused while the main program runs; the user is told to close it and
            ' False is returned.
            If SkProcess.During_execution(systemExePath) = False Then ' システムが起動中でなければ

                Dim strLockName As String = Nothing
                ' A lock of any name makes the method return True without writing the flag or
                ' starting anything, unlike the check method, which lets a "Download" lock pass.
                If Maintenance_Lock_Check(strLockName) = True Then
                    Return True
                End If

                ' The flag "0200" is written under the per-user mainte key before the downloader
                ' is started, so it is already present when that process begins.
                My.MyWpfExtension.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & App_Properties.Protect.project_id & App_Properties.Protect.Registry_Name & "\" &
                                                           "mainte", "mainte.flg", "0200")

                ' The dload folder is taken from the parent of the assembly folder: an assembly in
                ' C:\App\bin gives C:\App\dload\. That path is passed after "-2 " to the
                ' executable named project_id plus "d.exe".
                Dim downloaderExePath As String = Path.GetDirectoryName(SystemCtPath) & "\dload\"
                Process.Start(SystemCtPath & "\" & App_Properties.Protect.project_id & "d.exe", "-2 " & downloaderExePath)
                ' True means the downloader was started, not that it finished, because
                ' Process.Start does not wait.
                Return True

            Else
                Beep()
                MessageBox.Show(system_name() & "が起動しています。" & system_name() & "を終了してから実行してください。", "確認", MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        ' False covers both the running-program refusal and any exception.
        Return False
    End Function

    ''' <summary>
    ''' ct_Maintenance実行停止チェック
    ''' </summary>
    Friend Function Maintenance_Lock_Check(Optional ByRef strLockName As String = Nothing) As Boolean

        ' Only the first row filled by FillByMaintenanceLock is read. No rows or a DBNull lock
        ' column both mean unlocked with an empty name, and any non-null value, even an empty
        ' string, counts as locked.
        Try
            Dim dtM010 As New DataSetSys
            Dim tbAdapM010 As New DataSetSysTableAdapters.LockTableAdapter
            tbAdapM010.FillByMaintenanceLock(dtM010.Lock)

            If dtM010.Lock.Rows.Count > 0 Then
                If IsDBNull(dtM010.Lock.Rows(0).Item(dtM010.Lock.M010Column)) Then
                    strLockName = ""
                    Return False
                Else
                    strLockName = CStr(dtM010.Lock.Rows(0).Item(dtM010.Lock.M010Column))
                    Return True
                End If
            Else
                strLockName = ""
                Return False
            End If
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            ' On error strLockName keeps whatever the caller passed in, and False reports
            ' unlocked.
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Maintenance_Lock
    ''' </summary>
    Friend Function Maintenance_Lock() As Boolean
        Try
            Dim ret As Integer
            Dim dsSys As New DataSetSysTableAdapters.LockTableAdapter

            ' True only when the update touched at least one row; zero affected rows gives False
            ' without an exception.
            ret = dsSys.UpdateQueryMaintenanceLock
            Return ret > 0

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Maintenance_Unlock
    ''' </summary>
    Friend Function Maintenance_Unlock() As Boolean

        Try
            Dim ret As Integer
            Dim dsSys As New DataSetSysTableAdapters.LockTableAdapter

            ' Same rule as Maintenance_Lock: True only if at least one row was changed, False on
            ' zero rows or on any logged exception.
            ret = dsSys.UpdateQueryMaintenanceUnlock()
            Return ret > 0

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try

    End Function

    Public Function CreateRegKey(Registry_Name As String) As Object
        Return Nothing
    End Function

    Public Function getRegKey() As String
        Dim regKey As String

        Try
            ' Path.Combine keeps the base's trailing backslash, giving the machine-wide key named
            ' by the current system name plus Registry_Name. This key is both where old settings
            ' are copied to and where the download mode value is read; a missing value reads as an
            ' empty string.
            regKey = Path.Combine("HKEY_LOCAL_MACHINE\SOFTWARE\CalvaNor\", system_OEM_name() & App_Properties.Protect.Registry_Name)
            ' Codes 0, 3 and 7, and any unlisted code, skip the copy. Only 6, 13, 14, 16, 17 and
            ' 19 copy settings, and only when their own key does not exist yet.
            Select Case App_Properties.Protect.ProKubu
                Case 0
                Case 3
                Case 6, 13, 14, 19, 16, 17 ' 土木積算ＣＯＲＥ
                    Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\CalvaNor\" & system_OEM_name() & App_Properties.Protect.Registry_Name)
                    If key Is Nothing Then
                        ' The previous system is found from the per-user setup values: OLDID
                        ' first, then ID, then "CT". With neither value set, the settings come
                        ' from the key named for code 0's system.
                        Dim OLDID As String = My.MyWpfExtension.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & App_Properties.Protect.project_id & App_Properties.Protect.Registry_Name & "\setup", "OLDID", "")
                        If String.IsNullOrEmpty(OLDID) Then
                            OLDID = My.MyWpfExtension.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & App_Properties.Protect.project_id & App_Properties.Protect.Registry_Name & "\setup", "ID", "")
                            If String.IsNullOrEmpty(OLDID) Then
                                OLDID = "CT"
                            End If
                        End If
                        ' For example OLDID "EH" gives code 3, and the old key is named from that
                        ' system's name plus Registry_Name.
                        Dim intKubu As Integer = getProgram_Kubu_From_ProjectID(OLDID)
                        Dim oldsys As String = getsystem_OEM_name(intKubu)

                        'O.土木積算ＣＯＲＥ用キー  →　N.土木マスター８用キー
                        'P.土木マスター８用プロキーをコピー登録する　（If Pならば実行）
                        Dim key0 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\CalvaNor\" & oldsys & App_Properties.Protect.Registry_Name)
                        ' If the old key is also absent nothing is copied, the new key stays
                        ' missing, and the mode read at the end finds nothing.
                        If Not key0 Is Nothing Then
                            Dim vanLst As String() = key0.GetValueNames() ' バリュー　リストの取得
                            For Each vn As String In vanLst
                                ' Each named value is read from the old key and written under the
                                ' new one, which SetValue creates when needed. Only values
                                ' directly under the old key are copied, not its subkeys.
                                My.MyWpfExtension.Computer.Registry.SetValue(regKey, vn, My.MyWpfExtension.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\CalvaNor\" & oldsys & App_Properties.Protect.Registry_Name, vn, ""))
                            Next
                            key0.Close()
                        End If
                    Else
                        key.Close()
                    End If
                Case 7
            End Select

            ' レジストリダウンロードモードを取得
            Return My.MyWpfExtension.Computer.Registry.GetValue(regKey, "ダウンロードモード", "")

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
            ' Any exception, including one from the copy writes above, makes the method report
            ' "ftp" instead of the stored mode.
            Return "ftp"
        End Try

    End Function

    Public Function SetRegKey(ByVal downLoadMode As String) As Boolean
        Dim regKey As String
        ' Writes the given mode under the same machine-wide key that getRegKey reads, then logs a
        ' fixed message and returns True. Exceptions are not caught here, so a failed write
        ' reaches the caller.
        regKey = Path.Combine("HKEY_LOCAL_MACHINE\SOFTWARE\CalvaNor\", system_OEM_name() & App_Properties.Protect.Registry_Name)
        My.MyWpfExtension.Computer.Registry.SetValue(regKey, "ダウンロードモード", downLoadMode)
        App_Properties.myEventlog.WriteEntry("ダウンロードモードをhttpへ切り替え", EventLogEntryType.Warning)
        App_Properties.myLogFile.Append("ダウンロードモードをhttpへ切り替え", EventLogEntryType.Warning)
        Return True
    End Function

    Public Function getOEM_Registry_Name_Folder() As String

        Dim _registry_name_folder As String = ""

        Try
            ' 2017/01/18 標準 : 新規登録に OEM 製品名作成によるもの。
            _registry_name_folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor",
                                                 system_OEM_name() & App_Properties.Protect.Registry_Name)
            ' Does for the per-system data folder under the common application data directory what
            ' getRegKey does for the registry. For codes 6, 13, 14, 16, 17 and 19, a missing
            ' folder is filled by copying the previous system's folder, found through the same
            ' OLDID, ID and "CT" fallback.
            Select Case App_Properties.Protect.ProKubu
                Case 0
                Case 3
                Case 6, 13, 14, 19, 16, 17 ' 土木積算ＣＯＲＥ
                    If My.MyWpfExtension.Computer.FileSystem.DirectoryExists(_registry_name_folder) = False Then

                        Dim OLDID As String = My.MyWpfExtension.Computer.Registry.GetValue(
                            "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & App_Properties.Protect.project_id & App_Properties.Protect.Registry_Name & "\setup", "OLDID", "")
                        If String.IsNullOrEmpty(OLDID) Then
                            OLDID = My.MyWpfExtension.Computer.Registry.GetValue(
                                "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & App_Properties.Protect.project_id & App_Properties.Protect.Registry_Name & "\setup", "ID", "")
                            If String.IsNullOrEmpty(OLDID) Then
                                OLDID = "CT"
                            End If
                        End If
                        Dim intKubu As Integer = getProgram_Kubu_From_ProjectID(OLDID)
                        Dim oldsys As String = getsystem_OEM_name(intKubu)
                        ' Copy errors only show an error dialog and a user cancel is ignored, so
                        ' the folder may be absent or partial afterwards, yet its path is still
                        ' returned.
                        Dim old_registry_name_folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CalvaNor",
                                                                              oldsys & App_Properties.Protect.Registry_Name)
                        ' フォルダ コピー
                        My.MyWpfExtension.Computer.FileSystem.CopyDirectory(old_registry_name_folder, _registry_name_folder, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)
                    End If

                Case 7
            End Select

        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        ' The path is returned whether or not the folder exists; an exception before it is built
        ' leaves it empty.
        Return _registry_name_folder

    End Function


    ''' <summary>
    ''' Only codes 6 and 19 do any work; every other code returns True at once. True is returned on
    ''' every path, including a running program or an exception, so the result says nothing about
    ''' success.
    ''' </summary>
    Friend Function kidoMemory() As Boolean

        Try
            Dim SystemCtPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            Dim systemExePath As String

            Select Case App_Properties.Protect.ProKubu
                Case 6, 19
                    systemExePath = Path.Combine(SystemCtPath, "IH.Sekisan.exe")
                Case Else
                    Return True
            End Select

            If SkProcess.During_execution(systemExePath) = False Then ' システムが起動中でなければ

                Dim procStartInfo As ProcessStartInfo = New ProcessStartInfo()
                procStartInfo.FileName = systemExePath
                ' The main program is started minimized with the single argument "kidomemory" and
                ' is not waited for.
                procStartInfo.Arguments = "kidomemory"
                procStartInfo.WindowStyle = ProcessWindowStyle.Minimized
                Process.Start(procStartInfo)
                Return True

            End If
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' An empty string when no WPF Application exists. The counter helpers take that to mean there
    ''' is nowhere to store the value and do nothing.
    ''' </summary>
    Public Shared ReadOnly Property MainteRegistryKey As String
        Get
            If IsNothing(Application.Current) Then
                Return ""
            End If

            Dim app As Application = CType(Application.Current, Application)
            Return "HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & app.Protect.project_id & app.Protect.Registry_Name & "\mainte"
        End Get
    End Property
    ''' <summary>
    ''' An explicit regKey overrides the default mainte key; with neither available the write is
    ''' skipped silently. A failure is logged only when the shared application reference exists.
    ''' </summary>
    Public Shared Sub SetCheckCount(ByVal value As String, Optional ByVal regKey As String = "")
        Try
            Dim key As String = regKey
            If String.IsNullOrEmpty(regKey) Then
                key = MainteRegistryKey
            End If
            If String.IsNullOrEmpty(key) Then
                Return
            End If
            My.MyWpfExtension.Computer.Registry.SetValue(key, "Mainte.CheckCount", value)
        Catch ex As Exception
            If Not IsNothing(App_Properties) Then
                App_Properties.myLogFile.Append(
                    String.Format("レジストリ:{0}の設定に失敗しました。\n{1}", "Mainte.CheckCount", ex.Message),
                    EventLogEntryType.Error, 1)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored text, "0" when the value is missing, and "" when there is no application
    ''' or reading fails. IncrementCheckCount relies on "" failing to parse.
    ''' </summary>
    Public Shared Function GetCheckCount() As String
        Dim ret As String = ""
        Try
            Dim key As String = MainteRegistryKey
            If String.IsNullOrEmpty(key) Then
                Return ret
            End If
            ret = My.MyWpfExtension.Computer.Registry.GetValue(key, "Mainte.CheckCount", "0")
        Catch ex As Exception
            If Not IsNothing(App_Properties) Then
                App_Properties.myLogFile.Append(
                    String.Format("レジストリ:{0}の取得に失敗しました。\n{1}", "Mainte.CheckCount", ex.Message),
                    EventLogEntryType.Error, 1)
            End If
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Reads, parses and writes back one more while holding _LockObj: "7" becomes "8", a missing
    ''' value becomes "1", and empty or non-numeric text leaves the registry untouched. The lock
    ''' covers only callers in this process, and a stored Integer.MaxValue makes the addition throw.
    ''' </summary>
    Public Shared Sub IncrementCheckCount()
        SyncLock _LockObj
            Dim intValue As Integer
            If Not Integer.TryParse(GetCheckCount(), intValue) Then
                Return
            End If
            SetCheckCount((intValue + 1).ToString())
        End SyncLock
    End Sub
End Class
End Namespace
