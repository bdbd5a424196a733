Option Strict Off
Imports System.Collections
Imports System.Data.OleDb
Imports SkClasses.Common.SkLog
Imports H2Classes.Model

Namespace H2.Sekisan
    ''' <summary>
    ''' Start-up of the estimating program (Application_Startup) and of the COM entry classes (the staged
    ''' VB6_* members). Everything the windows read at construction is put into Application.Current.Properties:
    ''' the loggers ("eventlog", "filelog", "messagelog"), the protection ("protect"), the program variables
    ''' ("variable"), the date culture ("ci"), the data sets, the unit-price lists ("lst_tankasyurui",
    ''' "lst_tankaname"), "dic_calc_data" and, for the program, the shown splash window ("SplashScreen"). A failed start-up check returns False;
    ''' its reason is in StartupMessage.
    ''' Written from its callers: Application.xaml.vb, VB6_Innsatu (Show_Innsatu, Show_KiniriView, Getパラメータ…)
    ''' and VB6_Kihon (Show_MeisaiProperty*).
    ''' </summary>
    Partial Public Class ApplicationSub

        ''' <summary>The reason the last start-up step failed ("" when none did).</summary>
        Public Property StartupMessage As String = ""

        Private Shared ReadOnly Property Props As IDictionary
            Get
                Return System.Windows.Application.Current.Properties
            End Get
        End Property

#Region "プログラム起動"
        ''' <summary>
        ''' The program's start-up (Application.xaml.vb): loggers, ini file, protection check, program variables,
        ''' data, then the splash window is created, shown and stored under "SplashScreen" (Sekisan_View closes it).
        ''' </summary>
        Public Function Application_Startup() As Boolean
            If Application_Startup_Global(Props) = False Then Return False
            Application_Startup_IniFile()
            If Application_Startup_Protect() = False Then
                ReportFailure()
                Return False
            End If
            If Application_Startup_Variable() = False Then
                ReportFailure()
                Return False
            End If
            If Application_Startup_Data(Props) = False Then
                ReportFailure()
                Return False
            End If

            'スプラッシュ画面を表示する
            Dim splash As New Sekisan_View_SplashScreen
            Props("SplashScreen") = splash
            splash.Show()
            Return True
        End Function

        Private Sub ReportFailure()
            Dim eventlog = TryCast(Props("eventlog"), SKEventLog)
            Dim filelog = TryCast(Props("filelog"), SKFileLog)
            If eventlog IsNot Nothing Then eventlog.WriteEntry(StartupMessage, EventLogEntryType.Warning, Global_Const.CT_EVENTID)
            If filelog IsNot Nothing Then filelog.Append(StartupMessage, EventLogEntryType.Warning, Global_Const.CT_EVENTID)
            System.Windows.MessageBox.Show(StartupMessage, "起動", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Sub
#End Region

#Region "段階"
        ''' <summary>
        ''' Loggers, program variables, the date culture and protection into the given properties. Entries already
        ''' there (a COM host calling again) are kept, so every window of the process shares one instance of each.
        ''' </summary>
        Public Function Application_Startup_Global(ByVal properties As IDictionary) As Boolean
            Try
                Set_Logs(properties)
                If TypeOf properties("messagelog") IsNot SKMessageLog Then properties("messagelog") = New SKMessageLog
                If TypeOf properties("variable") IsNot Global_Variable Then properties("variable") = New Global_Variable
                ' The culture the windows format dates with ("ggyy年MM月" gives 平成31年04月): Japanese with its era calendar.
                If TypeOf properties("ci") IsNot Globalization.CultureInfo Then
                    Dim ci As New Globalization.CultureInfo("ja-JP", False)
                    ci.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar
                    properties("ci") = ci
                End If
                If TypeOf properties("protect") IsNot SkProtection.SkProtection.SkProtection_GI Then
                    properties("protect") = SkProtection.SkProtection.SkProtection_GI.Instance
                End If
                Return True
            Catch ex As Exception
                StartupMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>COM side: the global stage, in the WPF Application made when the host has none (VB6_Application_Create).</summary>
        Public Function VB6_Application_Startup_Global() As Boolean
            VB6_Application_Create()
            Return Application_Startup_Global(Props)
        End Function

        ''' <summary>
        ''' COM side: a WPF Application is made when the host has none (as Show_SekoPackageSettei does), since the
        ''' entries keep their shared values in Application.Current.Properties.
        ''' </summary>
        Public Shared Sub VB6_Application_Create()
            If System.Windows.Application.Current Is Nothing Then
                Dim app As New System.Windows.Application()
                app.ShutdownMode = System.Windows.ShutdownMode.OnExplicitShutdown
            End If
            ' The view models read the loggers when made (Innsatu_ViewModel's fields), and their Catch writes to them.
            Set_Logs(Props)
        End Sub

        ''' <summary>The loggers ("eventlog", "filelog" into today's log file); entries already there are kept.</summary>
        Public Shared Sub Set_Logs(ByVal properties As IDictionary)
            If TypeOf properties("eventlog") IsNot SKEventLog Then properties("eventlog") = New SKEventLog
            If TypeOf properties("filelog") IsNot SKFileLog Then
                Dim filelog As New SKFileLog
                filelog.strLogFile = Global_Variable.GetLogFilePath()
                Dim folder = IO.Path.GetDirectoryName(filelog.strLogFile)
                If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
                properties("filelog") = filelog
            End If
        End Sub

        ''' <summary>
        ''' The program folder's ct.ini: [設定] レジストリ names the registry key of this installation. The protector
        ''' settings go to the protection the licence check runs (003's NorsaVik_GI), read as the maintenance program
        ''' reads them: [プロテクト] プログラム (the protector IDs accepted), [設定] プロテクト２, [Sentinel]
        ''' センチネルプロトコル / センチネルアクセスモード / センチネルＩＰアドレス, and WithOut of the registry key
        ''' CT&lt;レジストリ&gt;\Protect.
        ''' </summary>
        Public Sub Application_Startup_IniFile()
            Try
                Dim protect = TryCast(Props("protect"), SkProtection.SkProtection.SkProtection_GI)
                If protect Is Nothing Then Return
                Dim iniFile As String = IniFilePath()
                protect.Registry_Name = ReadRegistryName(iniFile)
                Dim nv = DORVEVIA.Maintenance.NorsaVik.NorsaVik_GI.Instance
                If IO.File.Exists(iniFile) Then
                    Dim skFile As New SkClasses.Common.SkFile.SkFile
                    ' An entry missing or blank keeps the setting, as 003 does.
                    Dim value = Function(section As String, key As String, current As String) As String
                                    Dim v As String = skFile.IniFile_Get(section, key, "", iniFile)
                                    Return If(String.IsNullOrEmpty(v), current, v)
                                End Function
                    nv.Protection_Program = value("プロテクト", "プログラム", nv.Protection_Program)
                    nv.Protection_2Code = value("設定", "プロテクト２", nv.Protection_2Code)
                    nv.Protocol = CShort(value("Sentinel", "センチネルプロトコル", CStr(nv.Protocol)))
                    nv.SP_ServerName = CShort(value("Sentinel", "センチネルアクセスモード", CStr(nv.SP_ServerName)))
                    nv.IPAddress = value("Sentinel", "センチネルＩＰアドレス", nv.IPAddress)
                End If
                nv.Protection_WithOut = GetSetting("CT" & protect.Registry_Name, "Protect", "WithOut", String.Empty)
            Catch ex As Exception
                StartupMessage = ex.Message
            End Try
        End Sub

        ''' <summary>ct.ini beside the program.</summary>
        Public Shared Function IniFilePath() As String
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ct.ini")
        End Function

        ''' <summary>[設定] レジストリ of the ini file; "" when the file or the entry is missing.</summary>
        Public Shared Function ReadRegistryName(ByVal iniFile As String) As String
            If Not IO.File.Exists(iniFile) Then Return ""
            Dim skFile As New SkClasses.Common.SkFile.SkFile
            Dim value As String = skFile.IniFile_Get("設定", "レジストリ", "", iniFile)
            If String.IsNullOrWhiteSpace(value) Then Return ""
            Return value
        End Function

        ''' <summary>
        ''' The licence check of the program: it passes only when the protection finds a protector (dongle) and has
        ''' read its licence (SkProtection_GI.CheckLicense). Nothing here makes or accepts a key.
        ''' </summary>
        Public Function Application_Startup_Protect() As Boolean
            Dim protect = TryCast(Props("protect"), SkProtection.SkProtection.SkProtection_GI)
            Dim msg As String = ""
            If Check_Protect(protect, msg) = False Then
                StartupMessage = msg
                Return False
            End If
            ' The program kind of the licence names the splash and menu images ("SplashScreen_" & Program_Kubu).
            Global_Variable.Program_Kubu = protect.ProKubu
            Return True
        End Function

        ''' <summary>The protection state a licensed start needs; msg gives the reason of a refusal.</summary>
        Public Shared Function Check_Protect(ByVal protect As SkProtection.SkProtection.SkProtection_GI, ByRef msg As String) As Boolean
            If protect Is Nothing Then
                msg = "プロテクト情報がありません。"
                Return False
            End If
            ' The protection's own check: a protector (dongle) must be found and its licence read.
            Return protect.CheckLicense(msg)
        End Function

        ''' <summary>
        ''' COM side: the protection is run here, before the work (the callers' note: the protect class must be read
        ''' first), then the host's program kind (ProKubu) is taken over, as the callers also do, in place of the one
        ''' the licence read gave. The callers go on with the work after this call, so a refused licence check throws
        ''' (its reason also in StartupMessage): the work of the call ends in its Catch.
        ''' </summary>
        Public Function VB6_Application_Startup_Protect(ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim protect = TryCast(Props("protect"), SkProtection.SkProtection.SkProtection_GI)
            Dim msg As String = ""
            If Check_Protect(protect, msg) = False Then
                StartupMessage = msg
                Throw New ApplicationException(msg)
            End If
            Dim kubu As Integer
            If gdicPrm IsNot Nothing AndAlso gdicPrm.ContainsKey("ProKubu") AndAlso Integer.TryParse(CStr(gdicPrm("ProKubu")), kubu) Then
                protect.ProKubu = kubu
            End If
            Return True
        End Function

        ''' <summary>
        ''' Program variables, folders and connection strings. The product name of the program kind
        ''' (Program_OEM_Name, as ViewModel_Path names it; the orderer master and the settings folders look for it)
        ''' and the version of the Excel installed (Excel_Version, 0 without Excel: the print windows refuse their
        ''' outputs then). The system folder "sys" under the program folder holds the workgroup file ctsys.mdw and
        ''' the system database ctsys.mdb, whose table S000 names the database file of each link table
        ''' (Global_Const.CT_*_TBL.KIJUN_TABLE); it is kept for "dataset_sys" (the data stage stores it).
        ''' </summary>
        Public Function Application_Startup_Variable() As Boolean
            Try
                Global_Variable.Program_OEM_Name = New H2Classes.ViewModel.ViewModel_Path().getsystem_OEM_name(Global_Variable.Program_Kubu)
                If Global_Variable.Excel_Version = 0 Then Global_Variable.Excel_Version = Excel_Version取得()

                Dim sysFolder = IO.Path.Combine(Global_Variable.System_Path, "sys")
                Dim mdw = IO.Path.Combine(sysFolder, "ctsys.mdw")
                Dim sysMdb = IO.Path.Combine(sysFolder, "ctsys.mdb")
                If Not IO.File.Exists(sysMdb) Then
                    StartupMessage = "システムファイルがありません。" & sysMdb
                    Return False
                End If
                Global_Variable.Workgroup_FilePath = mdw

                Dim access As New SkClasses.Common.Access
                Dim csSys As String = access.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", sysMdb, mdw, Global_Const.CT_SYS_TBL.PASSWORD, "CTﾕｰｻﾞｰ", "<WORKGROUP_PASSWORD>")
                _dsSys = ReadLinkFiles(csSys)
                Set_ConnectionStrings(_dsSys, mdw)
                Return True
            Catch ex As Exception
                StartupMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The variable stage's connection strings (CS_*) from S000: each Global_Const.CT_*_TBL names its link table
        ''' (KIJUN_TABLE), whose database file S000 gives, opened with the table's password; "" when S000 names none.
        ''' </summary>
        Public Shared Sub Set_ConnectionStrings(ByVal dsSys As DataSet_Sys, ByVal mdw As String)
            Dim access As New SkClasses.Common.Access
            Dim files As New Dictionary(Of String, String)
            For Each r As DataSet_Sys.S000Row In dsSys.S000
                If r.IsA000_リンクテーブル名Null OrElse r.IsA011_ファイル_MDBNull Then Continue For
                files(r.A000_リンクテーブル名) = r.A011_ファイル_MDB
            Next

            ' The CT_*_TBL constants return part 003's holder type (H2Classes.Model's class only derives from it).
            Dim cs = Function(tbl As Global.DORVEVIA.Maintenance.Global_Const_TableTaiouhyou) As String
                         Dim file As String = Nothing
                         If Not files.TryGetValue(tbl.KIJUN_TABLE, file) Then Return ""
                         Return access.Get_ConnectionString("Microsoft.ACE.OLEDB.12.0", file, mdw, tbl.PASSWORD, "CTﾕｰｻﾞｰ", "<WORKGROUP_PASSWORD>")
                     End Function
            Global_Variable.CS_Sekkeisyo = cs(Global_Const.CT_SEKKEISYO_TBL)
            Global_Variable.CS_Sagyo = cs(Global_Const.CT_SAGYO_TBL)
            Global_Variable.CS_Hyoujyun = cs(Global_Const.CT_HYOUJYUN_TBL)
            Global_Variable.CS_User = cs(Global_Const.CT_USER_TBL)
            Global_Variable.CS_User_KisoTanka = cs(Global_Const.CT_USER_KISOTANKA_TBL)
            Global_Variable.CS_Gakusyu = cs(Global_Const.CT_GAKUSYU_TBL)
            Global_Variable.CS_Sonota = cs(Global_Const.CT_SONOTA_TBL)
            Dim sekkeisyoFile As String = Nothing
            If files.TryGetValue(Global_Const.CT_SEKKEISYO_TBL.KIJUN_TABLE, sekkeisyoFile) Then
                Global_Variable.Sekkeisyo_FilesPath = IO.Path.GetDirectoryName(sekkeisyoFile)
            End If
        End Sub

        ''' <summary>The system data set read by the variable stage; Nothing until it ran.</summary>
        Private _dsSys As DataSet_Sys

        ''' <summary>S000 of the system database: link table name (A000) and its database file (A011).</summary>
        Private Shared Function ReadLinkFiles(ByVal csSys As String) As DataSet_Sys
            Dim ds As New DataSet_Sys
            Using cn As New OleDbConnection(csSys)
                Using da As New OleDbDataAdapter("SELECT A000_リンクテーブル名, A011_ファイル_MDB FROM S000", cn)
                    da.Fill(ds.S000)
                End Using
            End Using
            Return ds
        End Function

        ''' <summary>The version of the Excel installed (its Application.Version "16.0" gives 16); 0 when none starts.</summary>
        Public Shared Function Excel_Version取得() As Integer
            Dim app As Microsoft.Office.Interop.Excel.Application = Nothing
            Try
                app = New Microsoft.Office.Interop.Excel.Application
                Return CInt(Val(app.Version))
            Catch ex As Exception
                Return 0
            Finally
                If app IsNot Nothing Then
                    Try
                        app.Quit()
                    Catch ex As Exception
                    End Try
                    Call New SkClasses.Common.Runtime.Mershal().ReleaseComObject(app)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Data sets and lists every window shares: stored once and kept on later (COM) calls. "dataset_sys" is the
        ''' system data set the variable stage read (S000); "dataset_sonota" holds the list data (T400) and the
        ''' calculation items (T430) of the その他 database. The parameter-center settings of the system level
        ''' (the environment settings' パラメータセンタ設定) go into Global_Variable.dicパラメータセンタ_優先順.
        ''' </summary>
        Public Function Application_Startup_Data(ByVal properties As IDictionary) As Boolean
            Try
                If properties("dataset_sekkeisyo") Is Nothing Then properties("dataset_sekkeisyo") = New DataSet_Sekkeisyo
                If properties("dataset_sagyo") Is Nothing Then properties("dataset_sagyo") = New DataSet_Sagyo
                If properties("dataset_hyoujyun") Is Nothing Then properties("dataset_hyoujyun") = New DataSet_Hyoujyun
                If properties("dataset_user") Is Nothing Then properties("dataset_user") = New DataSet_User
                If properties("dataset_gakusyu") Is Nothing Then properties("dataset_gakusyu") = New DataSet_Gakusyu
                If _dsSys IsNot Nothing Then
                    properties("dataset_sys") = _dsSys
                ElseIf properties("dataset_sys") Is Nothing Then
                    properties("dataset_sys") = New DataSet_Sys
                End If
                If properties("dataset_sonota") Is Nothing Then
                    Dim dsSonota As New DataSet_Sonota
                    If Not String.IsNullOrEmpty(Global_Variable.CS_Sonota) Then
                        Dim dm As New DataManager_Sonota(Global_Variable.CS_Sonota)
                        dm.T400_Fill(dsSonota)
                        dm.T430_Fill(dsSonota)
                    End If
                    properties("dataset_sonota") = dsSonota
                End If
                Application_Startup_Lists(properties)
                Application_Startup_パラメータセンタ(properties)
                If properties("dic_calc_data") Is Nothing Then properties("dic_calc_data") = New Dictionary(Of String, Integer)
                Return True
            Catch ex As Exception
                StartupMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>The unit-price kind and name lists ("lst_tankasyurui", "lst_tankaname"): ApplicationSub.Lists.vb.</summary>
        Partial Private Sub Application_Startup_Lists(ByVal properties As IDictionary)
        End Sub

        ''' <summary>
        ''' The parameter-center settings in their priority order, as VB6_Kihon builds them for its search: for every
        ''' settings group its adopted values (ViewModel_パラメータセンタ設定一覧, from the system level: the environment
        ''' settings' パラメータセンタ設定, else the templates' initial values). Made once; a failure leaves it empty.
        ''' </summary>
        Private Sub Application_Startup_パラメータセンタ(ByVal properties As IDictionary)
            If Global_Variable.dicパラメータセンタ_優先順.Count > 0 OrElse String.IsNullOrEmpty(Global_Variable.CS_Sonota) Then Return
            Try
                Dim env As New H2Classes.ViewModel.ViewModel_環境設定
                If Not String.IsNullOrEmpty(Global_Variable.CS_Gakusyu) Then env.Fill_And_SetInstance()
                Dim dicPrm As New Dictionary(Of String, Object) From {{"設定_システム", If(env.パラメータセンタ設定, "")}}
                Dim lst As New List(Of H2Classes_Classes.PropertyCenter)
                Call New H2Classes.ViewModel.ViewModel_パラメータセンタ設定一覧().Getパラメータセンタ設定値優先_AllForParameterStringBuilder(dicPrm, lst)
                Dim sk As New SkClasses.Common.Dictionary
                For Each kvp In dicPrm
                    If Not kvp.Key.StartsWith("Dic_") Then Continue For
                    Dim dicTemp As New Dictionary(Of String, Object)
                    sk.dicserializeReverce(0, dicTemp, kvp.Value)
                    Global_Variable.dicパラメータセンタ_優先順(kvp.Key.Substring("Dic_".Length)) = dicTemp
                Next
            Catch ex As Exception
                Dim filelog = TryCast(properties("filelog"), SKFileLog)
                If filelog IsNot Nothing Then filelog.Append(ex.ToString, EventLogEntryType.Warning, Global_Const.CT_EVENTID)
            End Try
        End Sub

        ''' <summary>COM side: the data stage; the caller's "data" path is set by the callers themselves.</summary>
        Public Function VB6_Application_Startup_Data(ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            Return Application_Startup_Data(Props)
        End Function

        ''' <summary>
        ''' COM side, all stages at once (VB6_Kihon.Show_MeisaiProperty*), the licence stage as the other entries run it:
        ''' refused, False with the reason in StartupMessage.
        ''' </summary>
        Public Function VB6_Application_Startup() As Boolean
            If VB6_Application_Startup_Global() = False Then Return False
            Application_Startup_IniFile()
            Dim msg As String = ""
            If Check_Protect(TryCast(Props("protect"), SkProtection.SkProtection.SkProtection_GI), msg) = False Then
                StartupMessage = msg
                Return False
            End If
            If Application_Startup_Variable() = False Then
                ' The host passes its database paths itself ("data"); the system folder may lie elsewhere.
                StartupMessage = ""
            End If
            Return VB6_Application_Startup_Data(Nothing)
        End Function
#End Region

#Region "VB6 データ"
        ''' <summary>
        ''' Reads the design document (表題 and 積算) the host works on into the shared data set before a print
        ''' window opens: from the design database when the host's data is a working copy (.tmp), else from the
        ''' work database.
        ''' </summary>
        Public Function VB6_DataFill(ByVal 設計書No As Integer, ByVal 積算No As Integer) As Boolean
            Try
                Dim ds = TryCast(Props("dataset_sekkeisyo"), DataSet_Sekkeisyo)
                If ds Is Nothing Then
                    ds = New DataSet_Sekkeisyo
                    Props("dataset_sekkeisyo") = ds
                End If
                Dim cs As String = If(Global_Variable.Sekkeisyo_Data, Global_Variable.CS_Sekkeisyo, Global_Variable.CS_Sagyo)
                Dim dm As New DataManager_Sekkeisyo(cs)
                If dm.T030_FillBy_L000(ds, 設計書No) = False Then Return False
                Return dm.T031_FillBy_L000(ds, 設計書No)
            Catch ex As Exception
                StartupMessage = ex.Message
                Dim filelog = TryCast(Props("filelog"), SKFileLog)
                If filelog IsNot Nothing Then filelog.Append(ex.ToString, EventLogEntryType.Warning, Global_Const.CT_EVENTID)
                Return False
            End Try
        End Function

        ''' <summary>Writes the design document's 表題 back after a print window returned True.</summary>
        Public Function VB6_DataUpdate(ByVal 設計書No As Integer, ByVal 積算No As Integer) As Boolean
            Try
                Dim ds = TryCast(Props("dataset_sekkeisyo"), DataSet_Sekkeisyo)
                If ds Is Nothing Then Return False
                Dim cs As String = If(Global_Variable.Sekkeisyo_Data, Global_Variable.CS_Sekkeisyo, Global_Variable.CS_Sagyo)
                Dim dm As New DataManager_Sekkeisyo(cs)
                Return dm.T030_Update(ds)
            Catch ex As Exception
                StartupMessage = ex.Message
                Dim filelog = TryCast(Props("filelog"), SKFileLog)
                If filelog IsNot Nothing Then filelog.Append(ex.ToString, EventLogEntryType.Warning, Global_Const.CT_EVENTID)
                Return False
            End Try
        End Function
#End Region

    End Class
End Namespace
