' Checks the protector license at startup and builds the per-protector permission file from cloud
' data. Protect_InitaInitialize runs a hard check, then branches on Protection_Type; it may swap
' Protection_Code for the number in Protection_2Code and calls File_Check, which looks for the
' stored .dat file named from that code. Create drives the build: it sets intProtection_Code and
' downloads twice through Download, which validates the reply and hands the rows to Set_Structure,
' and AddNew_File then writes them. Only when both downloads match is the result copied to the
' main file, under a database lock. intProtection_Code is state shared by these methods, so Create
' must set it before the filtering runs.
Imports SkClasses.Common.SkStringMath
Imports DORVEVIA.Maintenance.NorsaVik.NorsaVik
Imports System.ComponentModel


Namespace DORVEVIA.Maintenance
Public Class H2_ProtectFile
    ''' <summary>
    ''' Holds the running WPF application as H2.Maintenance.Application; every method reaches the
    ''' shared Protect object and both loggers through it, so this class only works inside that
    ''' application.
    ''' </summary>
    Private App_Properties As H2.Maintenance.Application = System.Windows.Application.Current()
    ''' <summary>
    ''' Protector number set by Create from its argument; Set_Structure filters rows by it and
    ''' AddNew_File logs it, and it stays 0 until Create runs.
    ''' </summary>
    Private intProtection_Code As Integer = 0
    ''' <summary>
    ''' プロテクトファイルチェック、サーバーチェック
    ''' </summary>
    ''' <param name="strMessage"></param>
    ''' <returns></returns>
    Friend Function Protect_InitaInitialize(ByRef strMessage As String) As Boolean
        ' Returns True only when every check in the chosen branch passes; on False, strMessage
        ' carries the reason from the failing call, and in the Catch an exception's text replaces
        ' it.
        Try
            'ハードチェック:全タイプ
            If App_Properties.Protect.Hard_Check(strMessage) Then
                ' Clears whatever Hard_Check left in the message so the later steps start from an
                ' empty string.
                strMessage = ""
            Else
                Return False
            End If
            'タイプ別に
            Select Case App_Properties.Protect.Protection_Type
                ' These two cases are empty, so for those types the hard check above is the whole
                ' test.
                Case LicenseType.Hasp4
                Case LicenseType.Pasori
                Case LicenseType.Superpro
                    'Ver=1:基本情報
                    If App_Properties.Protect.Superpro_Get(0, strMessage, 0) = False Then
                        App_Properties.Protect.Superpro_ReleaseLicense()
                        Return False
                    End If
                    ''WithOut にチェック
                    Dim num As Integer
                    ' Protection_2Code decides the path: a number means a second protector code,
                    ' while anything else, including empty, falls to the WithOut handling below.
                    Dim b = Integer.TryParse(App_Properties.Protect.Protection_2Code, num)

                    If b = True Then
                        'プロテクタ番号が取れた
                        App_Properties.Protect.Protection_Work = App_Properties.Protect.Protection_Code
                        App_Properties.Protect.Protection_Code = num
                        ' A missing or unreadable file is not fatal here; the message is cleared
                        ' so the following calls do not inherit it.
                        If File_Check(strMessage) = False Then
                            strMessage = ""
                            'ファイルが無ければユーザー=PROid
                            App_Properties.Protect.User_Code = App_Properties.Protect.Protection_Work
                        End If
                        'ライセンス情報取得:スーパープロ内部情報
                        If App_Properties.Protect.Superpro_Get(1, strMessage, 0) = False Then
                            App_Properties.Protect.Superpro_ReleaseLicense()
                            Return False
                        End If
                        'ライセンスチェック
                        If App_Properties.Protect.Superpro_Get(5, strMessage, 0) = False Then
                            App_Properties.Protect.Superpro_ReleaseLicense()
                            Return False
                        End If
                    Else
                        'プロテクタ番号が取れない
                        If App_Properties.Protect.Protection_WithOut.Length > 0 Then
                            If App_Properties.Protect.Protection_WithOut = EH(5, 66, App_Properties.Protect.Protection_Code.ToString) Then
                                'サーバータイプへ
                                App_Properties.Protect.SP_ServerName = 3
                                App_Properties.Protect.Protection_Type = LicenseType.Server
                                'サーバーライセンス情報取得
                                If App_Properties.Protect.Server_Get(0, strMessage) = False Then
                                    Return False
                                End If
                                If File_Check(strMessage) = False Then
                                    strMessage = ""
                                End If
                                'ライセンス情報取得:サーバー内部情報
                                If App_Properties.Protect.Server_Get(1, strMessage) = False Then
                                    Return False
                                End If
                                'ライセンスチェック
                                If App_Properties.Protect.Server_Get(5, strMessage) = False Then
                                    Return False
                                End If
                            Else
                                strMessage = "WithOut の設定が不正です、起動できません。"
                                Return False
                            End If
                        Else
                            'WithOutブランク
                            If File_Check(strMessage) = False Then
                                strMessage = ""
                            End If
                            'ライセンス情報取得:スーパープロ内部情報
                            If App_Properties.Protect.Superpro_Get(1, strMessage, 0) = False Then
                                App_Properties.Protect.Superpro_ReleaseLicense()
                                Return False
                            End If
                            'ライセンスチェック
                            If App_Properties.Protect.Superpro_Get(5, strMessage, 0) = False Then
                                App_Properties.Protect.Superpro_ReleaseLicense()
                                Return False
                            End If
                        End If
                    End If

                ' Here step 0 runs before Protection_2Code is parsed, so the code swap happens
                ' only after that first server call.
                Case LicenseType.Server
                    'サーバーライセンス情報取得:初回
                    If App_Properties.Protect.Server_Get(0, strMessage) = False Then
                        Return False
                    End If
                    'WithOut にチェック
                    Dim num As Integer
                    Dim b = Integer.TryParse(App_Properties.Protect.Protection_2Code, num)

                    If b = True Then
                        'プロテクタ番号が取れた
                        App_Properties.Protect.Protection_Work = App_Properties.Protect.Protection_Code
                        App_Properties.Protect.Protection_Code = num
                    End If
                    ' Unlike the first case, a missing file here never changes User_Code.
                    If File_Check(strMessage) = False Then
                        strMessage = ""
                    End If
                    'ライセンス情報取得:サーバー内部情報
                    If App_Properties.Protect.Server_Get(1, strMessage) = False Then
                        Return False
                    End If
                    'ライセンスチェック
                    If App_Properties.Protect.Server_Get(5, strMessage) = False Then
                        Return False
                    End If
                Case Else
                    ' Any other type needs a License object, and SetAndCheckLicenseInfo does the
                    ' whole check, with no Protection_2Code or file step.
                    If Not IsNothing(App_Properties.Protect.License) Then
                        If App_Properties.Protect.SetAndCheckLicenseInfo(strMessage, True) = False Then
                            Return False
                        End If
                    Else
                        strMessage = "ライセンスがありません。"
                        Return False
                    End If
            End Select
            ' Logs Protection_Code as it stands after the branch, so a swapped second code is the
            ' value recorded.
            App_Properties.myLogFile.Append("起動時のプロテクタID[" & App_Properties.Protect.Protection_Code.ToString & "]", EventLogEntryType.Information, 100)
            Return True
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' ファイルチェック
    ''' </summary>
    ''' <param name="strMessage"></param>
    ''' <returns></returns>
    Friend Function File_Check(ByRef strMessage As String) As Boolean
        ' Returns True only when the file exists and File_Get leaves strMessage empty; File_Get's
        ' own Boolean result is not used. Example: project_id "AB" with Protection_Code 42 gives
        ' <Protection_FilePath>\ABp000042.dat, since the format pads the code to six digits.
        Dim strArg As String
        strMessage = ""
        Try
            '次回起動時のプロテクタID登録ファイルの存在チェック
            strArg = App_Properties.Protect.Protection_FilePath & "\" & App_Properties.Protect.project_id & "p" & App_Properties.Protect.Protection_Code.ToString("000000") & ".dat"
            If System.IO.File.Exists(strArg) = True Then
                'ファイル取得
                If App_Properties.Protect.File_Get(strMessage) Then
                End If
            Else
                ' The missing-file text makes the final length test return False.
                strMessage = strArg & "ファイルがありません。"
            End If
        Catch ex As Exception
            strMessage = ex.Message
            Return False
        End Try

        Return (strMessage.Length = 0)
    End Function
    ''' <summary>
    ''' 権限テーブル作成
    ''' </summary>
    ''' <param name="strProtectID"></param>
    ''' <returns></returns>
    Friend Function Create(strProtectID As String) As Boolean
        ' Takes the protector ID as text; a non-numeric value is logged and returns False without
        ' any download.
        Dim w As String
        Try
            If IsNumeric(strProtectID) Then
                intProtection_Code = CInt(strProtectID)
                ' The main file and the _1 and _2 work files share one stem; for example, ID "42"
                ' gives <project_id>p000042.dat, <project_id>p000042_1.dat and
                ' <project_id>p000042_2.dat.
                w = App_Properties.Protect.project_id & "p" & intProtection_Code.ToString("000000") & ".dat"
                Dim w1 As String = App_Properties.Protect.project_id & "p" & intProtection_Code.ToString("000000") & "_1.dat"
                Dim w2 As String = App_Properties.Protect.project_id & "p" & intProtection_Code.ToString("000000") & "_2.dat"
                '現場のファイルをJDFDataファイルから作成
                If Download(strProtectID, w1) AndAlso Download(strProtectID, w2) Then
                    '1度Dwonしたファイルと2度Dwonしたファイルを比較しレコードが同じならコピーする
                    If datFileCompare(w1, w2) = False Then
                        ' Two downloads must produce identical text before the main file is
                        ' replaced, and AndAlso skips the second download when the first fails. On
                        ' a mismatch, both work files are kept as .err copies, overwritten each
                        ' time, and Create returns False.
                        App_Properties.myEventlog.WriteEntry(intProtection_Code.ToString("000000") & "権限1回目と2回目が違います", EventLogEntryType.Warning, 1)
                        App_Properties.myLogFile.Append(intProtection_Code.ToString("000000") & "権限1回目と2回目が違います", EventLogEntryType.Warning, 1)
                        IO.File.Copy(IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w1), IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w1 & ".err"), True)
                        IO.File.Copy(IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w2), IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w2 & ".err"), True)
                        Return False
                    End If
                    ' Unlock is issued first; the main file is then overwritten from the _2 copy
                    ' only if Lock's update query changes at least one row, and another Unlock
                    ' follows the copy.
                    Unlock()
                    If Lock() Then
                        IO.File.Copy(IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w2), IO.Path.Combine(App_Properties.Protect.Protection_FilePath, w), True)
                        Unlock()
                    End If
                End If
                Return True
            Else
                App_Properties.myEventlog.WriteEntry("プロテクタID[" & strProtectID & "]は数値ではありません。", EventLogEntryType.Warning, 3)
                App_Properties.myLogFile.Append("プロテクタID[" & strProtectID & "]は数値ではありません。", EventLogEntryType.Warning, 3)
                Return False
            End If
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message.ToString, EventLogEntryType.Warning, 4)
            App_Properties.myLogFile.Append(ex.Message.ToString, EventLogEntryType.Warning, 4)
        End Try
    End Function
    ''' <summary>
    ''' Reads both work files whole from Protection_FilePath as Shift-JIS text and returns True only
    ''' when the two strings are equal; a missing file throws into Create's Catch.
    ''' </summary>
    Private Function datFileCompare(datFileName1 As String, datFileName2 As String) As Boolean
        Dim encShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Dim sr1 As String = IO.File.ReadAllText(IO.Path.Combine(App_Properties.Protect.Protection_FilePath, datFileName1), encShiftJis)
        Dim sr2 As String = IO.File.ReadAllText(IO.Path.Combine(App_Properties.Protect.Protection_FilePath, datFileName2), encShiftJis)
        If sr1 = sr2 Then
            datFileCompare = True
        Else
            datFileCompare = False
        End If
        Return datFileCompare
    End Function
    ''' <summary>
    ''' クラウドより権限データのダウンロード
    ''' </summary>
    ''' <param name="strProtectID"></param>
    ''' <returns></returns>
    Private Function Download(strProtectID As String, saveFileName As String) As Boolean
        ' Every failure path is logged to both the event log and the log file and leaves the
        ' result False.
        Dim blnResult As Boolean = False
        Dim client As New H2Cloud_ServiceReference.Service1Client("BasicHttpBinding_IService1", My.Settings.H2Cloudサーバー)
        ' Allows up to three hours for each WCF call.
        client.InnerChannel.OperationTimeout = New TimeSpan(3, 0, 0)
        Try
            'プロテクタIDでWCF通信からCTPの権限データ取得
            App_Properties.myLogFile.Append("         サーバーへ　送るプロテクタID[" & strProtectID & "]", EventLogEntryType.Information, APL_Log.e1101Protect)
            Dim DLPF As H2Cloud_ServiceReference.DownLoadProtectFile = client.Get_DownLoadProtectFile_forClient(strProtectID)
            ' Any missing list counts as a communication failure; Or evaluates all three tests,
            ' and strErrMessage is logged as the reason.
            If DLPF.lstT000 Is Nothing Or DLPF.lstT010 Is Nothing Or DLPF.lstT020 Is Nothing Then
                'Cloudの通信エラー
                App_Properties.myEventlog.WriteEntry("WCF通信エラーで権限情報の取得に失敗しました。" & vbCrLf & "メッセージ=" & DLPF.strErrMessage, EventLogEntryType.Warning, 3)
                App_Properties.myLogFile.Append("WCF通信エラーで権限情報の取得に失敗しました。" & vbCrLf & "メッセージ=" & DLPF.strErrMessage, EventLogEntryType.Warning, 3)
            Else
                '指定のSeihinIDが見つかりません'⇒この場合は継続不可
                If DLPF.strErrMessage = "指定のSeihinIDが見つかりません" Then
                    ' This reply shows a message box and then ends the whole application through
                    ' End, so the caller never gets a result.
                    System.Windows.MessageBox.Show("権限情報の取得に失敗しました。" & vbCrLf & vbCrLf & "プロテクタID[" & strProtectID & "]は製品登録がされていません。" & vbCrLf & "サポート担当者までご連絡ください。", "積算システム ダウンロード・メンテナンス")
                    End
                End If
                'レコード件数取得
                Dim ss As New SkStringData
                ' strErrMessage also carries the expected counts and the returned product ID as
                ' parameters read by PrmGet; when T000 is not numeric, the text is a plain error
                ' and is logged as it is.
                If IsNumeric(ss.PrmGet(DLPF.strErrMessage, "T000")) Then
                    ' The returned str_SeihinID, trimmed, must equal the requested ID; otherwise
                    ' nothing is saved.
                    If Trim(ss.PrmGet(DLPF.strErrMessage, "str_SeihinID")) <> strProtectID Then
                        Dim s As String = "リクエスト製品IDと戻りの製品IDが異なります。 リクエスト製品ID=" & strProtectID & ":戻り製品ID=" & ss.PrmGet(DLPF.strErrMessage, "str_SeihinID")
                        App_Properties.myEventlog.WriteEntry(s, EventLogEntryType.Warning, 1)
                        App_Properties.myLogFile.Append(s, EventLogEntryType.Warning, 1)
                    Else
                        Dim T000 As Long = CLng(ss.PrmGet(DLPF.strErrMessage, "T000"))
                        Dim T010 As Long = CLng(ss.PrmGet(DLPF.strErrMessage, "T010"))
                        Dim T020 As Long = CLng(ss.PrmGet(DLPF.strErrMessage, "T020"))
                        ' Each declared count must equal its list's Count; for example, T010=25
                        ' with 24 rows returned fails and logs both sets of numbers.
                        If T000 = DLPF.lstT000.Count And T010 = DLPF.lstT010.Count And T020 = DLPF.lstT020.Count Then
                            App_Properties.myLogFile.Append("               サーバーから戻りのレコード件数 T000=" & T000.ToString & " T010=" & T010.ToString & " T020=" & T020.ToString, EventLogEntryType.Information, APL_Log.e1104Protect)
                            ' Writes the rows to saveFileName through Set_Structure and
                            ' AddNew_File.
                            Set_Structure(DLPF, saveFileName)
                            blnResult = True
                        Else
                            App_Properties.myEventlog.WriteEntry("権限情報の取得に失敗:取得件数[" & DLPF.strErrMessage & "]実際の件数[T000=" & DLPF.lstT000.Count & ";T010=" & DLPF.lstT010.Count & ";T020=" & DLPF.lstT020.Count & "]", EventLogEntryType.Warning, 4)
                            App_Properties.myLogFile.Append("権限情報の取得に失敗:取得件数[" & DLPF.strErrMessage & "]実際の件数[T000=" & DLPF.lstT000.Count & ";T010=" & DLPF.lstT010.Count & ";T020=" & DLPF.lstT020.Count & "]", EventLogEntryType.Warning, 4)
                        End If
                    End If
                Else
                    App_Properties.myEventlog.WriteEntry(DLPF.strErrMessage, EventLogEntryType.Warning, 5)
                    App_Properties.myLogFile.Append(DLPF.strErrMessage, EventLogEntryType.Warning, 5)
                End If
            End If
            ' The client is closed on both the normal path and the exception path.
            client.Close()
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 5)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 5)
            client.Close()
        End Try
        Return blnResult
    End Function
    ''' <summary>
    ''' 取得している権限データを構造体にセット
    ''' </summary>
    ''' <param name="DLPF"></param>
    ''' <returns></returns>
    Public Function Set_Structure(DLPF As H2Cloud_ServiceReference.DownLoadProtectFile, saveFileName As String) As Boolean
        ' Keeps only rows whose L000 equals intProtection_Code, so it depends on Create having set
        ' that field. T010 is sorted by L010 and L011, and T020 by L010 through L014, before
        ' Protect.Set_Structure receives them. The queries are deferred, so they run each time
        ' they are enumerated.
        Try
            Dim T000 As IEnumerable(Of H2Cloud_ServiceReference.T000) = From q000 As H2Cloud_ServiceReference.T000 In DLPF.lstT000 Where q000.L000 = intProtection_Code Select q000
            Dim T010 As IEnumerable(Of H2Cloud_ServiceReference.T010) = From q010 As H2Cloud_ServiceReference.T010 In DLPF.lstT010 Where q010.L000 = intProtection_Code Select q010 Order By q010.L010 Ascending, q010.L011 Ascending
            Dim T020 As IEnumerable(Of H2Cloud_ServiceReference.T020) = From q020 As H2Cloud_ServiceReference.T020 In DLPF.lstT020 Where q020.L000 = intProtection_Code Select q020 Order By q020.L010 Ascending, q020.L011 Ascending, q020.L012 Ascending, q020.L013 Ascending, q020.L014 Ascending
            For Each q000 In T000
                ' Logs once for each matching T000 row, but with the unfiltered list counts.
                App_Properties.myLogFile.Append("  サーバーから戻りプロテクタID[" & q000.L000.ToString & "] T000=" & DLPF.lstT000.Count.ToString & " T010=" & DLPF.lstT010.Count.ToString & " T020=" & DLPF.lstT020.Count.ToString, EventLogEntryType.Information, APL_Log.e1102Protect)
            Next
            Dim strMessage As String = ""
            If App_Properties.Protect.Set_Structure(T000, T010, T020, strMessage) Then
                ' The file is written only when Protect.Set_Structure accepts the rows; otherwise
                ' its message plus strErrMessage is logged.
                Return AddNew_File(saveFileName)
            Else
                App_Properties.myEventlog.WriteEntry(strMessage & DLPF.strErrMessage, EventLogEntryType.Warning, 2)
                App_Properties.myLogFile.Append(strMessage & DLPF.strErrMessage, EventLogEntryType.Warning, 2)
                Return False
            End If
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 3)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 3)
            App_Properties.myEventlog.WriteEntry(DLPF.strErrMessage, EventLogEntryType.Warning, 4)
            App_Properties.myLogFile.Append(DLPF.strErrMessage, EventLogEntryType.Warning, 4)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' 作成or上書き新規作成:がベストか？
    ''' </summary>
    ''' <returns></returns>
    Private Function AddNew_File(saveileName As String) As Boolean
        Dim intFileNo As Integer
        Dim strFileName As String
        Try
            'プロテクタファイル格納フォルダがあるか？無ければ作成
            If IO.Directory.Exists(App_Properties.Protect.Protection_FilePath) = False Then
                ' Creates the storage folder on first use.
                My.Computer.FileSystem.CreateDirectory(App_Properties.Protect.Protection_FilePath)
            End If
            'ファイル格納フォルダによりファイル名は変わります
            strFileName = App_Properties.Protect.Protection_FilePath & "\" & saveileName
            App_Properties.myLogFile.Append("    作成ファイル名のプロテクタID[" & intProtection_Code.ToString("000000") & "]", EventLogEntryType.Information, APL_Log.e1103Protect)
            'ファイルオープン
            intFileNo = FreeFile()
            'ファイルオープン
            If System.IO.File.Exists(strFileName) Then
                ' The old file is deleted first because a Binary-mode FileOpen does not truncate,
                ' so a shorter new Pro would leave old bytes at the end.
                System.IO.File.Delete(strFileName)
            End If
            FileOpen(intFileNo, strFileName, OpenMode.Binary, OpenAccess.Write, OpenShare.Default)
            '書き込んでゆく場所
            FilePut(intFileNo, App_Properties.Protect.Pro)
            FileClose(intFileNo)

            Return True
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the lock update query changes at least one row; any exception is
    ''' logged and treated as not locked.
    ''' </summary>
    Private Function Lock() As Boolean
        Try
            Dim ta As New DataSetSysTableAdapters.LockTableAdapter
            Return ta.UpdateQueryProtectfileLock > 0
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Counterpart of Lock; Create calls it both before locking and after the copy.
    ''' </summary>
    Private Function Unlock() As Boolean
        Try
            Dim ta As New DataSetSysTableAdapters.LockTableAdapter
            Return ta.UpdateQueryProtectfileUnlock > 0
        Catch ex As Exception
            App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
End Class
End Namespace
