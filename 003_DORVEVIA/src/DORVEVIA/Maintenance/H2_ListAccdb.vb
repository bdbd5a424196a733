' Keeps a local list of downloaded files, held in T100 tables in Access .mdb files, in step with
' what is on disk and on the download servers. FileExist fetches a blank list database from the
' download server or mirror when the local one is missing. checkUpdate compares the adapter's
' default T100 table with the one in the base-folder database reached through
' ConnectionString_create("root"), and returns new or newer entries. Update_ErrorData repairs
' far-future dates, and Update records finished downloads. FileListSizeCheck_Delete drops rows
' whose file size no longer matches or that are not in the current download set.
Imports System.ComponentModel
Imports System.Data.OleDb


Imports System.IO
Imports System.Net


Imports System.Web
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports System.Globalization
Namespace DORVEVIA.Maintenance
    Public Class H2_ListAccdb

        ''' <summary>
        ''' Cast of the running WPF application; the myLogFile and myEventlog calls in every method
        ''' go through this field.
        ''' </summary>
        Private App_Properties As H2.Maintenance.Application = Windows.Application.Current

        ''' <summary>
        ''' Download folder: "dload" under the parent of the executable's folder. All relative paths
        ''' stored in M014 resolve against this folder.
        ''' </summary>
        Private ReadOnly Property _rootFolder As String
            Get
                Return Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)), "dload")
            End Get
        End Property

        ''' <summary>
        ''' Builds an OLE DB connection string from My.Settings.ListAccdbConnectionString and
        ''' changes only the data source and credentials. If mode is an existing directory, the file
        ''' is mode\000000.mdb. "root" selects base\NNNNNN.mdb, where NNNNNN is Protection_Code
        ''' padded to six digits (42 gives 000042.mdb). Any other value selects
        ''' base\dload\NNNNNN.mdb.
        ''' </summary>
        Friend Function ConnectionString_create(ByVal mode As String) As String
            Dim cu As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Dim _app As H2.Maintenance.Application = Windows.Application.Current
            ' The decryption key is the concatenation of project_id and the three Protect
            ' encryption keys, so all four must be set before this is called.
            Dim wDecrypter As New SkClasses.Common.SkSecurity.SkSimple3Des(_app.Protect.project_id & _app.Protect.Encryption_key0 & _app.Protect.Encryption_key1 & _app.Protect.Encryption_key2)
            Dim OLEconnectionString As New OleDbConnectionStringBuilder
            OLEconnectionString.ConnectionString = My.Settings.ListAccdbConnectionString
            ' Despite its name, this is the base folder: the parent of the executable's folder.
            Dim updateFileName As String = System.IO.Path.GetDirectoryName(cu)
            If System.IO.Directory.Exists(mode) Then

                OLEconnectionString.DataSource = Path.Combine(mode, "000000.mdb")
            Else
                Select Case mode
                    Case "root"
                        OLEconnectionString.DataSource = Path.Combine(updateFileName, _app.Protect.Protection_Code.ToString("000000") & ".mdb")
                    Case Else
                        OLEconnectionString.DataSource = Path.Combine(updateFileName, "dload", _app.Protect.Protection_Code.ToString("000000") & ".mdb")
                End Select

            End If

            ' The user, password and database password come from the decrypter. The workgroup file
            ' is project_id followed by "sys.mdw" in the executable's folder.
            OLEconnectionString.Item("User ID") = wDecrypter.DecryptData("")
            OLEconnectionString.Item("Password") = wDecrypter.DecryptData("5fN9kq9I3GgpBfhPLsqKVm==")
            OLEconnectionString.Item("Jet OLEDB:System database") = cu & "\" & _app.Protect.project_id & "sys.mdw"
            OLEconnectionString.Item("Jet OLEDB:Database Password") = wDecrypter.DecryptData("")

            Return OLEconnectionString.ConnectionString
        End Function

        ''' <summary>
        ''' Ensures base\dload\NNNNNN.mdb exists by downloading 000000.mdb under that name, first
        ''' from the download server, then from the mirror if the file is still absent. If the
        ''' mirror also fails, it writes "dload" = "3" to the project's mainte registry key and ends
        ''' the whole process with End. Otherwise it returns True.
        ''' </summary>
        Friend Function FileExist() As Boolean
            Dim _app As H2.Maintenance.Application = Windows.Application.Current
            Dim _path As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)), "dload", _app.Protect.Protection_Code.ToString("000000") & ".mdb")
            Dim wc As New WebClient
            'ファイルが存在しない場合ダウンロードしてフォルダを作成する
            If System.IO.File.Exists(_path) = False Then
                ' DownloadFile does not create missing folders, so the dload folder is made first.
                If IO.Directory.Exists(IO.Path.GetDirectoryName(_path)) = False Then
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(_path))
                End If
                'ファイルをダウンロード
                Try
                    wc.DownloadFile(New Uri(New Uri(My.Settings.ダウンロードサーバー), "000000.mdb"), _path)
                Catch ex As Exception
                    App_Properties.myLogFile.Append(My.Settings.ダウンロードサーバー & "000000.mdbのダウンロードに失敗しました。", EventLogEntryType.Information, 999)
                End Try
            End If
            ' Tested again rather than nested, so the mirror is tried both after a failed primary
            ' download and after one that left no file.
            If System.IO.File.Exists(_path) = False Then
                Try
                    wc.DownloadFile(New Uri(New Uri(My.Settings.ミラーサーバー), "000000.mdb"), _path)
                Catch ex As Exception
                    App_Properties.myLogFile.Append(My.Settings.ミラーサーバー & "000000.mdbのダウンロードに失敗しました。", EventLogEntryType.Information, 999)
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & _app.Protect.project_id & _app.Protect.Registry_Name & "\mainte", "dload", "3")
                    End
                End Try
            End If
            wc.Dispose()
            Return True
        End Function

        ''' <summary>
        ''' Downloads the blank 000000.mdb from the mirror only, into strDownPath; returns False
        ''' after logging any failure. This suits ConnectionString_create when it is given that
        ''' folder as mode.
        ''' </summary>
        Friend Function blankListAccdb_DownLoad(ByVal strDownPath As String) As Boolean
            Dim wc As New WebClient
            'mdbファイルをダウンロード
            Try
                wc.DownloadFile(New Uri(New Uri(My.Settings.ミラーサーバー), "000000.mdb"), Path.Combine(strDownPath, "000000.mdb"))
            Catch ex As Exception
                App_Properties.myLogFile.Append(My.Settings.ミラーサーバー & "000000.mdbのダウンロードに失敗しました。", EventLogEntryType.Information, 999)
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Fills ListAccdb_Data with entries that need action and returns True when there are any.
        ''' The list is not cleared first, so entries already in it take part in the final sort.
        ''' ByRef is needed because the sorted result replaces the caller's list.
        ''' </summary>
        Friend Function checkUpdate(ByRef ListAccdb_Data As List(Of H2_ListAccdb_Data)) As Boolean
            Dim _app As H2.Maintenance.Application = Windows.Application.Current
            Dim _baseFolder As String = Path.GetDirectoryName(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))

            Dim taTempT100 As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter
            Dim dtTempT100 As New listModel.T100DataTable
            Try
                ' First pass: L001 (the recorded size) is zeroed in memory when the file under the
                ' dload folder is missing or its length differs. From here on, "L001 > 0" means
                ' the file is present with the expected size. The zeroes are never written back.
                taTempT100.Fill(dtTempT100)

                For Each dload In dtTempT100

                    Dim fPath As String = Path.Combine(_rootFolder, dload.M014, dload.M013)
                    If System.IO.File.Exists(fPath) = False Then
                        dload.L001 = 0
                    Else
                        Dim fInfo As New System.IO.FileInfo(fPath)
                        If Not fInfo.Length = dload.L001 Then
                            dload.L001 = 0
                        End If
                    End If
                Next

            Catch ex As Exception
                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 2)
                Return False
            End Try


            ' With no base-folder database there is nothing to compare against. Every valid row
            ' becomes "新規" and the method returns True, even when none qualify, without sorting.
            If System.IO.File.Exists(Path.Combine(_baseFolder, _app.Protect.Protection_Code.ToString("000000") & ".mdb")) = False Then

                Dim queryOuter = From dload In dtTempT100 _
                    Where dload.L001 > 0
                For Each dload In queryOuter

                    Dim b = New H2_ListAccdb_Data
                    b.FileName = dload.M013
                    b.FilePath = dload.M014
                    b.description = ""
                    b.state = "新規"
                    b.version = dload.D000
                    b.FileSize = dload.L001
                    ListAccdb_Data.Add(b)
                Next
                Return True
            Else

                Dim taRoot As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter
                Dim dtRoot As New listModel.T100DataTable
                ' This adapter is pointed at the base-folder database, while taTempT100 keeps its
                ' default connection.
                taRoot.Connection.ConnectionString = ConnectionString_create("root")
                Try
                    taRoot.Fill(dtRoot)

                Catch ex As Exception

                    App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                    App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
                    Return False
                End Try

                Dim querydload = _
                                 From dload In dtTempT100 _
                                 Where dload.L001 > 0

                ' Left join on file name and path, ignoring case. Rows with no counterpart in the
                ' root table become "新規". Each result carries the original row in its dload
                ' member.
                Dim queryJoin = From dload In querydload _
                        Group Join root In dtRoot On _
                            dload.M013.ToLower Equals root.M013.ToLower And _
                            dload.M014.ToLower Equals root.M014.ToLower _
                            Into rootG = Group _
                        Where rootG.Count < 1

                If queryJoin.Count > 0 Then
                    For Each dload In queryJoin

                        Dim b = New H2_ListAccdb_Data
                        b.FileName = dload.dload.M013
                        b.FilePath = dload.dload.M014
                        b.description = ""
                        b.state = "新規"
                        b.version = dload.dload.D000
                        b.FileSize = dload.dload.L001
                        ListAccdb_Data.Add(b)
                    Next
                End If

                ' Inner join on the same keys, keeping rows whose D000 date is later than the root
                ' copy's; these become "更新". If the root table holds duplicate keys, one row can
                ' yield several entries.
                Dim query = From dload In dtTempT100 _
                    Where dload.L001 > 0 _
                    Join root In dtRoot On _
                                dload.M013.ToLower Equals root.M013.ToLower And _
                                dload.M014.ToLower Equals root.M014.ToLower _
                    Where dload.D000 > root.D000


                If query.Count > 0 Then
                    For Each dload In query

                        Dim b = New H2_ListAccdb_Data
                        b.FileName = dload.dload.M013
                        b.FilePath = dload.dload.M014
                        b.description = ""
                        b.state = "更新"
                        b.version = dload.dload.D000
                        b.FileSize = dload.dload.L001
                        ListAccdb_Data.Add(b)

                    Next
                End If

                ' Sorted newest version first. False here means nothing is new or updated and no
                ' entries were passed in.
                If ListAccdb_Data.Count > 0 Then
                    Dim query2 = From c In ListAccdb_Data _
                       Order By c.version Descending _
                       Select c

                    ListAccdb_Data = query2.ToList
                    Return True
                Else
                    Return False
                End If
            End If

        End Function

        ''' <summary>
        ''' Finds rows in both tables whose D000 is more than a year past the current time. It
        ''' re-dates them from the "ver" value that PrmGet extracts from M012, writing through
        ''' Update1 keyed by M013 and M014. Either fill failing logs and returns False; the second
        ''' table is then skipped.
        ''' </summary>
        Friend Function Update_ErrorData(ByVal argDownLoadList As List(Of DORVEVIA.Maintenance.Net.DownLoadData)) As Boolean
            Dim _SkStringData As New SkClasses.Common.SkStringMath.SkStringData
            Dim taTempT100 As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter

            Dim dtTempT100 As New listModel.T100DataTable
            Try
                taTempT100.Fill(dtTempT100)
                For Each dload In dtTempT100

                    If dload.D000 > Now.AddYears(1) Then
                        Dim wdate As String = _SkStringData.PrmGet(dload.M012, "ver", "@")
                        Dim tempDate As DateTime = conv_StringDateToDateTime(wdate)
                        ' conv_StringDateToDateTime returns Nothing, which is DateTime.MinValue,
                        ' for text it cannot read, so such rows are left unchanged.
                        If Not tempDate = Nothing Then
                            taTempT100.Update1(dload.M012, tempDate, dload.L001, dload.M013, dload.M014)
                        End If
                    End If

                Next

            Catch ex As Exception

                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 2)
                Return False
            End Try

            Dim taRoot As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter
            Dim dtRoot As New listModel.T100DataTable
            taRoot.Connection.ConnectionString = ConnectionString_create("root")
            Try
                taRoot.Fill(dtRoot)

                For Each dload In dtRoot
                    If dload.D000 > Now.AddYears(1) Then
                        Dim wdate As String = _SkStringData.PrmGet(dload.M012, "ver", "@")
                        ' Only the root table gets a default: a missing "ver" becomes
                        ' "1999010100", which converts to 1999/01/01 0:00. The row then sorts as
                        ' older than any real download in checkUpdate.
                        If String.IsNullOrWhiteSpace(wdate) Then
                            wdate = "1999010100"
                        End If
                        Dim wdate_t As DateTime = conv_StringDateToDateTime(wdate)
                        If Not wdate_t = Nothing Then
                            taRoot.Update1(dload.M012, wdate_t, dload.L001, dload.M013, dload.M014)
                        End If
                    End If

                Next

            Catch ex As Exception

                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return False
            End Try
            Return True
        End Function


        ''' <summary>
        ''' Reads a 10-digit string of year, month, day and two final digits. A day part of "00" is
        ''' treated as "01". The last two digits become minutes after midnight, capped at 59, so a
        ''' final "75" gives 0:59. Any other length, non-numeric text or invalid date gives Nothing
        ''' (DateTime.MinValue).
        ''' </summary>
        Private Function conv_StringDateToDateTime(ByVal strDate As String) As DateTime
            If IsNumeric(strDate) AndAlso strDate.Length = 10 Then
                Dim w_datesBef As String
                If strDate.Substring(6, 2) = "00" Then
                    w_datesBef = strDate.Substring(0, 6) & "01"
                Else
                    w_datesBef = strDate.Substring(0, 8)
                End If
                Dim w_year As String = w_datesBef.Substring(0, 4)
                Dim w_month As String = w_datesBef.Substring(4, 2)
                Dim w_day As String = w_datesBef.Substring(6, 2)
                Dim wculture As New CultureInfo("ja-JP")
                ' A Gregorian calendar is set explicitly so the year digits are never read as a
                ' Japanese era year.
                wculture.DateTimeFormat.Calendar = New GregorianCalendar
                Dim wdtdate As DateTime
                ' TryParse, using the current culture, only checks that the date is real, for
                ' example rejecting month 13; the value itself comes from the ja-JP Parse below.
                Dim ret As Boolean = DateTime.TryParse(w_year & "/" & w_month & "/" & w_day, wdtdate)
                If ret Then
                    Dim w_Time As String = strDate.Substring(8, 2)
                    If CInt(w_Time) > 59 Then
                        w_Time = "59"
                    End If
                    Dim strTime As String = "0" & ":" & w_Time
                    Return DateTime.Parse(w_year & "/" & w_month & "/" & w_day & " " & strTime, wculture)

                End If
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Records one finished download in the adapter's default T100 table. The path is stored
        ''' relative to the dload folder with a trailing backslash: dload\sub\a.txt gives M014
        ''' "sub\" and M013 "a.txt". An unreadable version returns False before any database call.
        ''' </summary>
        Friend Function Update(ByVal wDownLoadData As DORVEVIA.Maintenance.Net.DownLoadData) As Boolean
            Dim strDate As DateTime

            Dim _ret As Boolean = False
            strDate = conv_StringDateToDateTime(wDownLoadData.version)
            If strDate = Nothing Then
                Return False
            End If

            ' Replace is case-sensitive and expects the folder followed by a backslash. A file
            ' directly in the dload folder therefore keeps its full directory as M014.
            Dim strPath As String = Path.GetDirectoryName(wDownLoadData.destPath).Replace(_rootFolder & "\", "") & "\"
            Dim strFileName As String = Path.GetFileName(wDownLoadData.destPath)
            Try
                Dim ta As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter

                ' An existing row is overwritten only when DownloadTaisyo is set. A new row takes
                ' MAX + 1 as its ID, with the URI, date and received byte count filled in.
                If ta.CountID(strPath, strFileName) > 0 Then
                    'データベースにファイルが存在する場合
                    If wDownLoadData.DownloadTaisyo Then
                        'アップデートする
                        ta.Update1(wDownLoadData.uri, _
                                   strDate, _
                                   wDownLoadData.TotalBytesToReceive, _
                                   strFileName, _
                                   strPath)
                    End If
                Else
                    'ダウンロードファイルがmdbに存在しない場合、レコードを追加する
                    ta.Insert1(ta.MAX + 1, _
                               Nothing, Nothing, _
                               wDownLoadData.uri, _
                               strFileName, _
                               strPath, _
                               strDate, _
                               Nothing, _
                               Nothing, _
                               wDownLoadData.TotalBytesToReceive, _
                               Nothing, _
                               Nothing, _
                               Nothing, _
                               Nothing)
                End If
                ' Reaching this line means no adapter call threw, even when an existing row was
                ' left untouched.
                _ret = True
            Catch ex As Exception
                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try
            Return _ret

        End Function
        ''' <summary>
        ''' Same as the single-argument Update, but paths are made relative to the given RootFolder
        ''' instead of the dload folder.
        ''' </summary>
        Friend Function Update(ByVal wDownLoadData As DORVEVIA.Maintenance.Net.DownLoadData, ByVal RootFolder As String) As Boolean
            Dim strDate As DateTime

            Dim _ret As Boolean = False
            strDate = conv_StringDateToDateTime(wDownLoadData.version)
            If strDate = Nothing Then
                Return False
            End If

            Dim strPath As String = Path.GetDirectoryName(wDownLoadData.destPath).Replace(RootFolder & "\", "") & "\"
            Dim strFileName As String = Path.GetFileName(wDownLoadData.destPath)
            Try
                Dim ta As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter

                If ta.CountID(strPath, strFileName) > 0 Then
                    'データベースにファイルが存在する場合
                    If wDownLoadData.DownloadTaisyo Then
                        'アップデートする
                        ta.Update1(wDownLoadData.uri, _
                                   strDate, _
                                   wDownLoadData.TotalBytesToReceive, _
                                   strFileName, _
                                   strPath)
                    End If
                Else
                    'ダウンロードファイルがmdbに存在しない場合、レコードを追加する
                    ta.Insert1(ta.MAX + 1, _
                               Nothing, Nothing, _
                               wDownLoadData.uri, _
                               strFileName, _
                               strPath, _
                               strDate, _
                               Nothing, _
                               Nothing, _
                               wDownLoadData.TotalBytesToReceive, _
                               Nothing, _
                               Nothing, _
                               Nothing, _
                               Nothing)
                End If
                _ret = True
            Catch ex As Exception
                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try
            Return _ret

        End Function

        ''' <summary>
        ''' Cleans the adapter's default T100 table. A row whose file exists with a length other
        ''' than L001 loses both the file (via Kill) and the row. When a non-empty download list is
        ''' supplied, any row whose full path matches no entry's destPath exactly, including case,
        ''' is removed too. A null or empty list skips that second test.
        ''' </summary>
        Friend Function FileListSizeCheck_Delete(ByVal ALL_DLTaisyoulist As List(Of Net.DownLoadData))
            Dim taTempT100 As New DORVEVIA.Maintenance.listModelTableAdapters.T100TableAdapter
            Dim dtTempT100 As New listModel.T100DataTable
            Dim deleteID As New List(Of Integer)
            Try
                taTempT100.Fill(dtTempT100)
                For Each dload In dtTempT100
                    Dim destPath As String = Path.Combine(_rootFolder, dload.M014, dload.M013)
                    If System.IO.File.Exists(destPath) Then
                        Dim fPath As New System.IO.FileInfo(destPath)
                        If Not fPath.Length = dload.L001 Then
                            Kill(destPath)
                            ' IDs are gathered and deleted only after the loop, so rows are not
                            ' removed while the filled table is being walked. One ID can be added
                            ' by both tests.
                            deleteID.Add(dload.L000)
                        End If
                    End If
                    If Not ALL_DLTaisyoulist Is Nothing AndAlso ALL_DLTaisyoulist.Count > 0 Then
                        If ALL_DLTaisyoulist.Where(Function(c) c.destPath = destPath).Count < 1 Then
                            deleteID.Add(dload.L000)
                        End If
                    End If
                Next

                For Each j In deleteID
                    taTempT100.DeleteQuery(j)
                Next
            Catch ex As Exception
                App_Properties.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                App_Properties.myLogFile.Append(ex.Message, EventLogEntryType.Warning, 2)
                Return False
            End Try
        End Function
    End Class
End Namespace
