' Decides which files in a list still need fetching, starts their asynchronous downloads through
' the inherited client pool, and checks the results against the files on disk.
' checkTotalBytesToReceive loads the list saved as XML for a product and option, moves complete
' entries out of the caller's list, and returns how many remain. saveDownLoadList writes both
' groups back to the same XML store. DownloadFile starts one file per client,
' wc_DownloadFileCompleted records the outcome and calls downloadNext, and ResumeAsync restarts
' idle clients after a pause. DownLoadData carries each file's path, version, flags, byte counts
' and times through all of these steps.
Imports System.Net
Imports System.IO
Imports DORVEVIA.Maintenance.Net

Namespace DORVEVIA.Maintenance.Net

    ''' <summary>
    ''' checkTotalBytesToReceive moves each complete entry from the inherited _DownLoadList into
    ''' _DownLoadList_Complete, and saveDownLoadList merges the two lists again for storage.
    ''' </summary>
    Public Class DownLoad

        Inherits DownLoad_Base


        '全てのファイル
        Public ReadOnly _DownLoadList_Complete As New List(Of DownLoadData)

        ''' <summary>
        ''' The limit set here is process-wide and applies to every ServicePoint created afterwards,
        ''' not only to this downloader's connections.
        ''' </summary>
        Public Sub New(ByVal connectionCont As Integer)

            Me._connectionCont = connectionCont

            ' 最大同時接続なので１ファイルごとに１つの接続を消費するため同時ダウンロード数に合わせる
            System.Net.ServicePointManager.DefaultConnectionLimit = connectionCont + 3

        End Sub


        Protected Overrides Sub DownloadFile(ByRef wc As DownloadFileAsyncExtended, _
                                            ByVal uri As System.Uri, _
                                            ByVal sDownLoadData As DownLoadData)

            ' Removing before adding keeps exactly one subscription when a client is reused for a
            ' later file; RemoveHandler does nothing when no handler is attached.
            RemoveHandler wc.DownloadCompleted, AddressOf wc_DownloadFileCompleted
            AddHandler wc.DownloadCompleted, AddressOf wc_DownloadFileCompleted
            wc.ProgressUpdateFrequency = DownloadFileAsyncExtended.UpdateFrequency.Second

            ' The destination folder is created before the transfer starts, and CreateDirectory
            ' also creates any missing parent folders.
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(sDownLoadData.destPath)) Then
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sDownLoadData.destPath))
            End If

            ' The last argument is True only when a file already exists at destPath, such as a
            ' partial file whose length checkTotalBytesToReceive stored in
            ' BytesReceivedResumeOnly.
            If System.IO.File.Exists(sDownLoadData.destPath) Then
                wc.DowloadFileAsync(uri.AbsoluteUri, sDownLoadData.destPath, sDownLoadData, True)
            Else
                wc.DowloadFileAsync(uri.AbsoluteUri, sDownLoadData.destPath, sDownLoadData, False)
            End If

        End Sub

        Private Sub wc_DownloadFileCompleted(ByVal sender As Object, ByVal e As DORVEVIA.Maintenance.Net.FileDownloadCompletedEventArgs)

            ' The token is the DownLoadData passed to DowloadFileAsync in DownloadFile, and the
            ' steps below use it without a null check, so it must be a DownLoadData.
            Dim DownLoadInfo As DownLoadData = TryCast(e.userToken, DownLoadData)

            ' An error whose message is empty or whitespace counts as success. A cancelled file
            ' returns before downloadNext and stays pending for ResumeAsync; a failed one ends as
            ' an error, so downloadNext reports it and hands this client the next file.
            If e.Cancelled Or (e.ErrorMessage IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(e.ErrorMessage.Message)) Then

                DownLoadInfo.flgStart = False
                ' The bytes counted so far become the resume offset. Example: an offset of 1000
                ' plus 500 bytes from this session gives 1500.
                DownLoadInfo.BytesReceivedResumeOnly = DownLoadInfo.BytesReceived_ResumeInclude
                DownLoadInfo.flgError = True

                If e.Cancelled Then Return
                DownLoadInfo.flgComplate = True
            Else
                DownLoadInfo.flgComplate = True
                DownLoadInfo.flgError = False
            End If

            downloadNext(DownLoadInfo)

        End Sub


        ''' <summary>
        ''' StopTime must be set when the pause begins, because the shift below is measured from it.
        ''' </summary>
        Public Function ResumeAsync() As Boolean

            '一時停止中の時間を計測
            Dim dblElapsed As TimeSpan

            ' Example: start at minute 0, stop at minute 5, resume at minute 8. The pause is 3
            ' minutes, so StartTime moves to minute 3 and the elapsed time at resume reads 5
            ' minutes.
            dblElapsed = Now - Me.StopTime
            '復帰時間を加算
            Me.StartTime = Me.StartTime + dblElapsed

            For Each wc As DownloadFileAsyncExtended In _wcList
                ' Busy clients are skipped, so a client that is still transferring keeps running
                ' and its times stay unchanged.
                If wc.IsBusy = False Then

                    RemoveHandler wc.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged
                    AddHandler wc.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged

                    '一時停止中の時間を計測
                    Dim dblElapsed2 As TimeSpan

                    ' The client's stored token is the file it was working on. That file's own
                    ' StopTime measures its pause separately from the overall one.
                    Dim sDownLoadData As DownLoadData = TryCast(wc._userToken, DownLoadData)
                    dblElapsed2 = Now - sDownLoadData.StopTime
                    sDownLoadData.StartTime += dblElapsed2
                    '再開

                    wc.ResumeAsync()
                End If
            Next

        End Function


        ''' <summary>
        ''' The caller's List is stored by reference, so entries removed below also disappear from
        ''' the caller's list. Each entry is judged against its file on disk and against the list
        ''' last saved by saveDownLoadList.
        ''' </summary>
        Public Overrides Function checkTotalBytesToReceive(ByVal DownLoadList As List(Of DownLoadData),
                                                           ByVal productName As String,
                                                           ByVal optionName As String) As Integer
            Me._DownLoadList = DownLoadList

            'XML読込
            Dim xs As New DORVEVIA.Maintenance.Xml.SkXmlSerializer("DownLoadData" _
                                                              , productName _
                                                              , optionName)
            ' A saved entry vouches for a file only when its path matches ignoring case and its
            ' version matches exactly. Any other existing file is marked for download without a
            ' resume offset.
            Dim _DownLoadList_Saved As List(Of DownLoadData) = xs.Load(Of DownLoadData)()

            Dim strFolder As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

            For Each sDownLoadData As DownLoadData In Me._DownLoadList

                Try
                    '空ファイル
                    If System.IO.File.Exists(sDownLoadData.destPath) Then
                        Dim fi As New System.IO.FileInfo(sDownLoadData.destPath)
                        fi.Refresh()

                        ' 同名のバージョン違いがダウンロード済リストにあるかチェック
                        If _DownLoadList_Saved.Where(Function(c) String.Compare(c.destPath, sDownLoadData.destPath, True) = 0 _
                                                               And c.version = sDownLoadData.version).Count > 0 Then

                            ' Example: TotalBytesToReceive is 2000. A 2000-byte file marks the
                            ' entry finished at 100 percent. A 2500-byte file is marked for
                            ' download. A 1200-byte file sets the resume offset to 1200 and is
                            ' marked for download.
                            If sDownLoadData.TotalBytesToReceive = fi.Length Then
                                sDownLoadData.flgStart = True
                                sDownLoadData.flgComplate = True
                                sDownLoadData.DownloadTaisyo = False
                                sDownLoadData.ProgressPercentage_ResumeInclude = 100
                            ElseIf sDownLoadData.TotalBytesToReceive < fi.Length Then
                                sDownLoadData.flgComplate = False
                                sDownLoadData.DownloadTaisyo = True
                            Else
                                sDownLoadData.BytesReceivedResumeOnly = fi.Length
                                sDownLoadData.flgComplate = False
                                sDownLoadData.DownloadTaisyo = True
                            End If

                        Else
                            ' 同名のバージョン違いがダウンロード済リストになかったら強制的に再ダウンロード
                            sDownLoadData.flgComplate = False
                            sDownLoadData.DownloadTaisyo = True
                        End If

                    Else
                        sDownLoadData.flgComplate = False
                        sDownLoadData.DownloadTaisyo = True

                    End If

                Catch ex As Exception
                    ' Any exception while checking an entry marks it finished and not to be
                    ' downloaded, so it moves to the complete list below.
                    sDownLoadData.flgStart = True
                    sDownLoadData.flgComplate = True
                    sDownLoadData.DownloadTaisyo = False
                End Try
            Next

            ' The query is lazy, so each pass of the loop below re-reads _DownLoadList as entries
            ' are removed from it.
            Dim ComplateDownList As IEnumerable(Of DownLoadData) = From c In Me._DownLoadList
                                                                   Where c.flgComplate = True

            Me._DownLoadList_Complete.Clear()

            ' The bound is read once, so N complete entries give N+1 passes. Each pass takes the
            ' first remaining complete entry, and the last pass finds none, which the Nothing
            ' check skips.
            For i As Integer = 0 To ComplateDownList.Count()

                If ComplateDownList(0) IsNot Nothing Then
                    _DownLoadList_Complete.Add(ComplateDownList(0))
                End If

                Me._DownLoadList.Remove(ComplateDownList(0))

            Next

            Return _DownLoadList.Count

        End Function

        ''' <summary>
        ''' For each file in the saved list that is missing or the wrong size, the matching
        ''' ALL_DLList entry is reset to not started and not complete. strErrorMessage ends holding
        ''' the last failure found, or the exception text.
        ''' </summary>
        Public Function FileListExistsCheck(ByVal HTTPMode As Boolean, _
                                          ALL_DLList As List(Of DownLoadData),
                                          ByVal productName As String,
                                          ByVal optionName As String, _
                                          ByRef strErrorMessage As String) As Boolean

            'ダウンロード完了ファイル検証
            Dim OKcount As Integer = 0
            strErrorMessage = ""

            Dim allOk As Boolean

            Try
                Dim xs As New DORVEVIA.Maintenance.Xml.SkXmlSerializer("DownLoadData" _
                                                                 , productName _
                                                                 , optionName)

                Dim DownLoadList As List(Of DownLoadData) = xs.Load(Of DownLoadData)()

                If DownLoadList.Count = 0 Then
                    allOk = False
                Else
                    allOk = True
                End If

                For Each sDownLoadData As DownLoadData In DownLoadList

                    ' allOk is reset for every entry, so the check below reacts only to the
                    ' current file.
                    allOk = True

                    '終了ファイルが有るかを個数で確認
                    If System.IO.File.Exists(sDownLoadData.destPath) Then

                        Dim fi As New System.IO.FileInfo(sDownLoadData.destPath)
                        fi.Refresh()

                        '終了ファイルのサイズが正しいか？
                        If fi.Length <> sDownLoadData.TotalBytesToReceive Then
                            allOk = False
                            OKcount = 0
                            strErrorMessage = "ファイルサイズが不一致。" & vbCrLf &
                                String.Format("ファイル名={0}:検証ファイルサイズ={1}:実ファイルサイズ={2}",
                                sDownLoadData.destPath,
                                sDownLoadData.TotalBytesToReceive,
                                fi.Length)

                        Else
                            OKcount += 1
                        End If

                    Else
                        OKcount = 0
                        allOk = False
                        strErrorMessage = String.Format("ファイル名={0}がありません。", sDownLoadData.destPath)

                    End If

                    If allOk = False Then
                        ' destPath is compared ignoring case, and only the first match is reset;
                        ' other entries with the same path keep their flags.
                        Dim tmp As IEnumerable(Of DownLoadData) = From c As DownLoadData In ALL_DLList
                                                                  Where String.Compare(c.destPath, sDownLoadData.destPath, True) = 0

                        If tmp.Count > 0 Then
                            tmp.First.flgStart = False
                            tmp.First.flgComplate = False
                        End If

                    End If

                Next
            Catch ex As Exception
                strErrorMessage = ex.Message
                OKcount = -1
                allOk = False
                Return False
            End Try

            ' The result depends only on ALL_DLList having no incomplete entry. allOk and OKcount
            ' never reach it, and a caught exception returns False before this line.
            Return Not ALL_DLList.Where(Function(c) c.flgComplate = False).Count > 0

        End Function


        ''' <summary>
        ''' Entries are saved under the same product and option key that checkTotalBytesToReceive
        ''' and FileListExistsCheck load from, and the method returns True whenever xs.Save returns.
        ''' </summary>
        Public Function saveDownLoadList(ByVal productName As String,
                                         ByVal optionName As String) As Boolean

            'XML保存
            Dim xs As New DORVEVIA.Maintenance.Xml.SkXmlSerializer("DownLoadData" _
                                                             , productName _
                                                             , optionName)

            ' DLリストを保存
            Dim saveDLList As IEnumerable(Of DownLoadData) = Me._DownLoadList.Union(Me._DownLoadList_Complete)
            ' Union removes any object that is present in both lists, so that object is saved only
            ' once.
            xs.Save(Of DownLoadData)(saveDLList.ToList)

            Return True

        End Function


        ''' <summary>
        ''' Deletes each listed file whose size differs from TotalBytesToReceive, so the next
        ''' checkTotalBytesToReceive finds no file and marks the entry for download. Missing files
        ''' are skipped, and a failed delete is ignored.
        ''' </summary>
        Public Sub FileListSizeCheck_Delete(ALL_DLlist As List(Of DownLoadData))
            'ダウンロード完了ファイル検証

            For Each sDownLoadData As DownLoadData In ALL_DLlist

                '終了ファイルが有るかを個数で確認
                If System.IO.File.Exists(sDownLoadData.destPath) Then

                    Dim fi As New System.IO.FileInfo(sDownLoadData.destPath)
                    fi.Refresh()

                    '終了ファイルのサイズが正しいか？
                    If fi.Length <> sDownLoadData.TotalBytesToReceive Then
                        Try
                            System.IO.File.Delete(sDownLoadData.destPath)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next

        End Sub
    End Class


    ''' <summary>
    ''' State for one file, kept in the XML list between runs. Only ProgressPercentage_ResumeInclude
    ''' and YosokuTime raise PropertyChanged.
    ''' </summary>
    <Serializable()>
    Public Class DownLoadData
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _uri As String
        Public Property uri As String
            Get
                Return _uri
            End Get
            Set(value As String)
                _uri = value
            End Set
        End Property

        Private _destPath As String
        Public Property destPath As String
            Get
                Return _destPath
            End Get
            Set(value As String)
                _destPath = value
            End Set
        End Property

        Private _version As String

        Public Property version As String
            Get
                Return _version
            End Get
            Set(value As String)
                _version = value
            End Set
        End Property


        Private _param As Object
        Public Property param As Object
            Get
                Return _param
            End Get
            Set(value As Object)
                _param = value
            End Set
        End Property

        Private _cacheMode As Boolean = False
        Public Property cacheMode As Boolean
            Get
                Return _cacheMode
            End Get
            Set(value As Boolean)
                _cacheMode = value
            End Set
        End Property

        Private _flgStart As Boolean = False
        Public Property flgStart As Boolean
            Get
                Return _flgStart
            End Get
            Set(value As Boolean)
                _flgStart = value
            End Set
        End Property

        Private _flgComplate As Boolean = False
        Public Property flgComplate As Boolean
            Get
                Return _flgComplate
            End Get
            Set(value As Boolean)
                _flgComplate = value
            End Set
        End Property

        Private _flgError As Boolean = False
        Public Property flgError As Boolean
            Get
                Return _flgError
            End Get
            Set(value As Boolean)
                _flgError = value
            End Set
        End Property

        Private Sub OnPropertyChange(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


        Private _ProgressPercentage_ResumeInclude As Single
        Public Property ProgressPercentage_ResumeInclude As Single
            Get
                Return _ProgressPercentage_ResumeInclude
            End Get
            Set(value As Single)
                ' Any value of 100 or more stores 100. A smaller value is ignored, and the
                ' percentage is recomputed from the bytes and rounded to three decimals; for
                ' example, 750 of 2000 bytes gives 37.5. When TotalBytesToReceive is 0, the Double
                ' division yields NaN or Infinity rather than an exception.
                If Not value < 100 Then
                    _ProgressPercentage_ResumeInclude = 100
                Else
                    _ProgressPercentage_ResumeInclude = Math.Round((CDbl(Me.BytesReceived_ResumeInclude) / CDbl(Me.TotalBytesToReceive)) * 100, 3)
                End If
                OnPropertyChange("ProgressPercentage_ResumeInclude")
            End Set
        End Property

        Private _ProgressPercentage_ResumeNon As Single
        Public Property ProgressPercentage_ResumeNon As Single
            Get
                Return _ProgressPercentage_ResumeNon
            End Get
            Set(value As Single)
                _ProgressPercentage_ResumeNon = value
            End Set
        End Property

        Private _BytesReceived_ResumeInclude As Long = 0
        Public Property BytesReceived_ResumeInclude As Long
            Get
                ' The getter adds the resume offset to the stored count, so the setter takes only
                ' bytes from this session. Example: an offset of 1200 and a stored 300 read as
                ' 1500.
                Return Me.BytesReceivedResumeOnly + _BytesReceived_ResumeInclude
            End Get
            Set(value As Long)
                _BytesReceived_ResumeInclude = value
            End Set
        End Property

        Public Property BytesReceived_ResumeNon As Long = 0
        ''' <summary>
        ''' Bytes already on disk from before this session. checkTotalBytesToReceive sets it from
        ''' the file length, and it is also set from the running total when a transfer stops.
        ''' </summary>
        Public Property BytesReceivedResumeOnly As Long = 0
        ''' <summary>
        ''' The DownLoad checks compare this with the file length on disk, so a wrong value makes a
        ''' complete file count as partial or oversized.
        ''' </summary>
        Public Property TotalBytesToReceive As Long = 0

        Private _StartTime As Date
        ''' <summary>
        ''' ResumeAsync shifts StartTime forward by the time between StopTime and the resume.
        ''' </summary>
        Public Property StartTime As Date
            Get
                Return _StartTime
            End Get
            Set(value As Date)
                _StartTime = value
            End Set
        End Property

        Private _StopTime As Date
        Public Property StopTime As Date
            Get
                Return _StopTime
            End Get
            Set(value As Date)
                _StopTime = value
            End Set
        End Property

        Private _responsedTime As Date
        Public Property responsedTime As Date
            Get
                Return _responsedTime
            End Get
            Set(value As Date)
                _responsedTime = value
            End Set
        End Property


        Private _YosokuTime As Double = 0
        Public Property YosokuTime As Double
            Get
                Return _YosokuTime
            End Get
            Set(value As Double)
                _YosokuTime = value
                OnPropertyChange("YosokuTime")
            End Set
        End Property


        Private _ListTaisyo As Boolean
        Public Property ListTaisyo As Boolean
            Get
                Return _ListTaisyo
            End Get
            Set(value As Boolean)
                _ListTaisyo = value
            End Set
        End Property


        Private _DownloadTaisyo As Boolean = False
        ''' <summary>
        ''' Set True by checkTotalBytesToReceive when the file must be fetched, and False for
        ''' entries judged complete.
        ''' </summary>
        Public Property DownloadTaisyo As Boolean
            Get
                Return _DownloadTaisyo
            End Get
            Set(value As Boolean)
                _DownloadTaisyo = value
            End Set
        End Property

    End Class

End Namespace
