Imports System.Windows
Imports System.Reflection
Imports System.IO
Imports SkClasses.Common.SkLog
Imports SkClasses.Common
''' <summary>
''' Owns the shared event and file loggers and the startup results. Application_Startup fills
''' Registry_Name and IsStartupComplete, and both it and the constructor point the file log at the
''' same folder.
''' </summary>
Class GI_App
    '-----------------------------------
    '   変数定義
    '-----------------------------------
    Public myEventlog As New SKEventLog  'システムイベントログクラス
    Public myFileLog As New SKFileLog   'ファイルログクラス

    'レジストリ名称
    Public Registry_Name As String
    ''' <summary>
    ''' Stays False until Application_Startup reaches its end without an exception.
    ''' </summary>
    Public IsStartupComplete As Boolean
    Public Programkubun As Integer      'プログラム区分(1:自社,2:建設会社)


    '-----------------------------------
    '   クラス初期化
    '-----------------------------------
    Public Sub New()
        ' The log path is the user temp folder, a fixed subfolder, then the assembly name, then
        ' the date as six digits (yyMMdd) followed by the assembly name. For assembly App this
        ' gives ...\App\<yyMMdd>App.log, so a new file starts each day.
        Try
            '作業ディレクトリの設定 フルパスにする
            Dim strProgramName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName) = False Then
                My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName)
            End If
            myFileLog.strLogFile = System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName & "\" & DateTime.Now().ToString("yyMMdd") & strProgramName & ".log"
        Catch ex As Exception
            ' If the folder can't be created, the error goes to both logs and construction still
            ' completes.
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, LogStatus.ErrOccurEvent, Nothing, Nothing, Nothing)
            myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, LogStatus.ErrOccurEvent)
        End Try

    End Sub
    Public Sub Application_Startup(sender As Object, e As Object)
        Try
            ' Repeats the constructor's folder and log-path setup, so the file name uses the date
            ' at startup rather than at construction.
            Dim strProgramName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            If System.IO.Directory.Exists(System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName) = False Then
                My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName)
            End If
            myFileLog.strLogFile = System.IO.Path.GetTempPath() & "CalvaNor\" & strProgramName & "\" & DateTime.Now().ToString("yyMMdd") & strProgramName & ".log"

            'レジストリの取得
            Dim strIni As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "ct.ini")
            ' ct.ini must sit beside the executing assembly. If it is absent, or section 設定 key
            ' レジストリ is blank or whitespace, Registry_Name becomes an empty string rather than
            ' Nothing.
            If System.IO.File.Exists(strIni) = True Then
                Dim skiniSys As New SkClasses.Common.SkFile.SkFile
                Dim strReg As String = ""
                '該当キーのデータ読み出し
                strReg = skiniSys.IniFile_Get("設定", "レジストリ", "", strIni)
                If String.IsNullOrWhiteSpace(strReg) = True Then
                    Me.Registry_Name = ""
                Else
                    Me.Registry_Name = strReg
                End If
            Else
                Me.Registry_Name = ""
            End If

            '起動成功
            Me.IsStartupComplete = True
        Catch ex As Exception
            ' Any failure, including an unreadable ini, leaves IsStartupComplete False and is only
            ' logged, not rethrown.
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, LogStatus.ErrOccurEvent, Nothing, Nothing, Nothing)
            myFileLog.Append(ex.ToString(), EventLogEntryType.Warning, LogStatus.ErrOccurEvent)
        End Try
    End Sub


End Class
