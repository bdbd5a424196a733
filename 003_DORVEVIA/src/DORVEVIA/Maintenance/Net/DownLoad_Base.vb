' Runs a queue of file downloads over a capped number of simultaneous connections and totals their
' progress across the whole list. downloadParallelFile starts the first transfers. Each start goes
' through downloadSingleFile, which creates a DownloadFileAsyncExtended, hooks its progress event
' to wc_DownloadProgressChanged and passes it to the subclass's DownloadFile. downloadNext raises
' _OpenReadCompleted for a finished item and starts the next waiting one. The flgStart and
' flgComplate flags on _DownLoadList items decide what runs next, _wcList is read by
' cancelDownload and IsBusy, and StartTime must be set before the rate and time estimates mean
' anything.
Imports System.ComponentModel
Imports System.Net

Namespace DORVEVIA.Maintenance.Net

    Public MustInherit Class DownLoad_Base

        Public Delegate Sub _ProgressChangedEventHandler(ByVal sender As Object, ByVal param As Object, ByVal ProgressPercentage As Integer, ByVal YosokuZanTime As Double)
        Public Event _ProgressChanged As _ProgressChangedEventHandler

        Public Delegate Sub _OpenReadCompletedEventHandler(ByVal sender As Object, ByVal param As Object, ByVal flgError As Boolean)
        Public Event _OpenReadCompleted As _OpenReadCompletedEventHandler

        ''' <summary>
        ''' Every client created by downloadSingleFile is added here and none is removed in this
        ''' class, so cancelDownload and IsBusy also visit clients that have already finished.
        ''' </summary>
        Protected _wcList As New List(Of DownloadFileAsyncExtended)

        Public Property _DownLoadList As List(Of DownLoadData)
        Public Property _connectionCont As Integer

        Public ReadOnly Property _DownLoadList_BytesReceived_ResumeInclude As Long
            Get
                ' These sums run LINQ directly on _DownLoadList, so they throw if the list is
                ' Nothing; the percentage properties check for Nothing first, but these totals do
                ' not.
                Return (From p In _DownLoadList Select p.BytesReceived_ResumeInclude).Sum
            End Get
        End Property

        Public ReadOnly Property _DownLoadList_BytesReceived_ResumeNon As Long
            Get
                Return (From p In _DownLoadList Select p.BytesReceived_ResumeNon).Sum
            End Get
        End Property

        Public ReadOnly Property _DownLoadList_TotalBytesToReceive As Long
            Get
                Return (From p In _DownLoadList Select p.TotalBytesToReceive).Sum
            End Get
        End Property

        Public ReadOnly Property _DownLoadList_ProgressPercentage_ResumeInclude As Single
            Get
                If _DownLoadList Is Nothing Then
                    Return 0
                ElseIf Me._DownLoadList_TotalBytesToReceive < 1 Then
                    Return 0
                Else
                    ' For example, 30,000 of 120,000 bytes gives 25.000; the result is rounded to
                    ' three decimals.
                    Return Math.Round((Me._DownLoadList_BytesReceived_ResumeInclude / Me._DownLoadList_TotalBytesToReceive) * 100, 3)
                End If
            End Get
        End Property

        Public ReadOnly Property _DownLoadList_ProgressPercentage_ResumeNon As Single
            Get
                If _DownLoadList Is Nothing Then
                    Return 0
                Else

                    ' Bytes that were already on disk from a resumed download are taken out of the
                    ' total, so the percentage covers this session only. For example, a total of
                    ' 100,000 with 40,000 resume-only bytes and 30,000 new bytes gives 30,000 /
                    ' 60,000 = 50.000.
                    Dim sum = (From p In _DownLoadList Select p.BytesReceivedResumeOnly).Sum
                    If Me._DownLoadList_TotalBytesToReceive - sum < 1 Then
                        Return 0
                    End If
                    Return Math.Round((Me._DownLoadList_BytesReceived_ResumeNon / (Me._DownLoadList_TotalBytesToReceive - sum)) * 100, 3)

                End If
            End Get
        End Property

        Public ReadOnly Property _DownLoadList_YosokuTime As Double
            Get
                If _DownLoadList Is Nothing Then
                    Return 0
                Else
                    ' The list-wide estimate uses the list StartTime and the session-only
                    ' percentage, then pads by half: a raw 60 seconds becomes 90.
                    Return Me.convYosokuTime(Me.StartTime, Me._DownLoadList_ProgressPercentage_ResumeNon) * 1.5
                End If
            End Get
        End Property

#Region "転送速度　[kbyte/sec]"

        Private _TransferRate As Int64 = 0
        Public ReadOnly Property TransferRate As Int64
            Get
                Dim diffseconds As System.TimeSpan = Now - Me.StartTime
                ' Counts session bytes per second since StartTime, floors the value, then divides
                ' by 1000 for kbytes per second. For example, 2,500,000 bytes over 10 seconds
                ' gives 250,000 and then 250.
                Return Math.Floor(Me._DownLoadList_BytesReceived_ResumeNon / diffseconds.TotalSeconds) / 1000
            End Get

        End Property

#End Region

#Region "開始時間・終了時間"

        Private _StartTime As DateTime
        Private _StopTime As DateTime
        Property StartTime() As DateTime
            Get
                Return _StartTime
            End Get
            Set(ByVal value As DateTime)
                _StartTime = value
            End Set
        End Property
        Property StopTime() As DateTime
            Get
                Return _StopTime
            End Get
            Set(ByVal value As DateTime)
                _StopTime = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The subclass starts the actual transfer on wc. The DownLoadData it receives is what
        ''' wc_DownloadProgressChanged later reads back from e.userState.
        ''' </summary>
        Protected MustOverride Sub DownloadFile(ByRef wc As DownloadFileAsyncExtended, ByVal uri As Uri, ByVal DownLoadList As DownLoadData)

        Public MustOverride Function checkTotalBytesToReceive(ByVal DownLoadList As List(Of DownLoadData), ByVal productName As String, ByVal optionName As String) As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionCont As Integer)
            _connectionCont = connectionCont
        End Sub

        Public Function downloadParallelFile() As Boolean

            ' Each pass re-queries for the first item that is neither started nor complete.
            ' downloadSingleFile sets flgStart, so each pass picks a different item. With
            ' _connectionCont = 3 and two items, the loop exits at i = 2 after starting both.
            For i As Integer = 0 To _connectionCont - 1

                If _DownLoadList.Count <= i Then
                    Exit For
                Else
                    Dim subset = (From p In _DownLoadList Where p.flgStart = False And p.flgComplate = False)
                    If subset.Count > 0 Then
                        If subset.First IsNot Nothing Then
                            Me.downloadSingleFile(subset.First)
                        End If
                    End If
                End If

            Next

            Return True
        End Function

        '
        'fire progressChanged immediately
        '
        Public Function downloadSingleFile(ByVal DownLoadList As DownLoadData) As Boolean

            'https://msdn.microsoft.com/ja-jp/library/system.net.webclient.openreadasync(v=vs.110).aspx
            Dim nwc As New DownloadFileAsyncExtended()
            Me._wcList.Add(nwc)

            ' A leftover file at destPath with no resume bytes is deleted so the transfer starts
            ' from empty. A failed delete is only logged, and the download goes ahead anyway. The
            ' log goes to a daily yyMMdd file in a "dload" folder under the parent of the
            ' assembly's directory.
            If DownLoadList.BytesReceivedResumeOnly < 1 AndAlso System.IO.File.Exists(DownLoadList.destPath) Then
                Dim SKAppDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location))
                Dim log As New SkClasses.Common.SkLog.SKFileLog

                log.strLogFile = IO.Path.Combine(SKAppDir, "dload") & "\" & DateTime.Now.ToString("yyMMdd") & "Download.log"

                Try
                    System.IO.File.Delete(DownLoadList.destPath)
                    log.Append(DownLoadList.destPath & "を削除", EventLogEntryType.Information, 1)
                Catch ex As Exception
                    log.Append(DownLoadList.destPath & "の削除失敗:" & ex.ToString(), EventLogEntryType.Information, 1)
                End Try

            End If

            Dim cacheStr As String = ""
            ' A random query string makes each request URL different, so a cached copy of the file
            ' is not returned.
            If DownLoadList.cacheMode Then
                Dim rand As New Random
                Dim num As Integer = rand.Next()
                cacheStr = "?" & num
            End If

            ' Removing the handler before adding it keeps it from being attached twice; on a newly
            ' created client the removal does nothing.
            RemoveHandler nwc.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged
            AddHandler nwc.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged

            Me.DownloadFile(nwc, New Uri(DownLoadList.uri & cacheStr, UriKind.Absolute), DownLoadList)

            ' The flag is set only after DownloadFile returns, and the selection queries in
            ' downloadParallelFile and downloadNext depend on it so they do not start the same
            ' item again.
            DownLoadList.flgStart = True
            DownLoadList.StartTime = Now()

            ' Only the local variable is cleared; the client stays reachable through _wcList.
            nwc = Nothing
            Return True
        End Function

        Protected Sub wc_DownloadProgressChanged(ByVal sender As System.Object,
                                    ByVal e As FileDownloadProgressChangedEventArgs)

            'https://msdn.microsoft.com/ja-jp/library/system.net.webclient.downloadprogresschanged(v=vs.110).aspx
            Dim sDownLoadData As DownLoadData = TryCast(e.userState, DownLoadData)

            ' Both the resume-inclusive and the session-only fields get the same raw values from
            ' the event here.
            sDownLoadData.ProgressPercentage_ResumeInclude = e.ProgressPercentage
            sDownLoadData.ProgressPercentage_ResumeNon = e.ProgressPercentage
            sDownLoadData.BytesReceived_ResumeInclude = e.BytesReceived
            sDownLoadData.BytesReceived_ResumeNon = e.BytesReceived
            ' This is the per-item remaining-time estimate, based on the item's own StartTime
            ' rather than the list's.
            sDownLoadData.YosokuTime = Me.convYosokuTime(sDownLoadData.StartTime, e.ProgressPercentage)

            RaiseEvent _ProgressChanged(Me, sDownLoadData.param, e.ProgressPercentage, sDownLoadData.YosokuTime)
        End Sub

        ' if cnt > 0 , next download file add and goto start. 
        Protected Sub downloadNext(ByRef sDownLoadData As DownLoadData)

            ' The completion event fires only for items marked complete and DownloadTaisyo. Its
            ' param is the whole DownLoadData, while the progress event passes
            ' sDownLoadData.param.
            If sDownLoadData.flgComplate And sDownLoadData.DownloadTaisyo Then
                RaiseEvent _OpenReadCompleted(Me, sDownLoadData, sDownLoadData.flgError)
            End If

            If _DownLoadList Is Nothing = False Then
                ' Starting one waiting item for each finished one keeps the number of running
                ' transfers at the count started by downloadParallelFile.
                Dim subset = (From p In _DownLoadList Where p.flgStart = False And p.flgComplate = False)
                If subset.Count > 0 Then
                    Me.downloadSingleFile(subset(0))
                End If

            End If

        End Sub

        Public Function activeDownloadExist() As Boolean

            If _DownLoadList Is Nothing Then
                Return False
            Else
                ' Items that have not started yet also count as active, because only flgComplate
                ' is tested.
                Dim subset = (From p In _DownLoadList Where p.flgComplate = False)

                If subset.Count > 0 Then
                    Return True
                Else
                    Return False
                End If

            End If

        End Function


        Public Function cancelDownload() As Boolean

            StopTime = Now()
            For Each wc As DownloadFileAsyncExtended In _wcList

                ' The progress handler is detached before cancelling so no further progress events
                ' reach this class, and the item's StopTime is stamped. CancelAsync is still
                ' called on clients that have no user token.
                If wc._userToken IsNot Nothing Then
                    Dim DownLoadList As DownLoadData = TryCast(wc._userToken, DownLoadData)
                    RemoveHandler wc.DownloadProgressChanged, AddressOf wc_DownloadProgressChanged
                    DownLoadList.StopTime = Now()
                End If
                wc.CancelAsync()
            Next

            Return True
        End Function

        Public Function IsBusy() As Boolean

            For Each wc As DownloadFileAsyncExtended In _wcList
                ' Returns True as soon as any client created so far reports busy.
                If wc.IsBusy Then
                    Return True
                End If
            Next

            Return False
        End Function

        Private Function convYosokuTime(ByVal startTime As DateTime, ByVal ProgressPercentage As Single) As Double
            Dim result As Double = 0
            Dim diffseconds As System.TimeSpan = Now - startTime
            ' A 0% progress returns 0 instead of dividing by zero. Otherwise the result is elapsed
            ' × (100 / p − 1): 20 seconds at 25% gives 20 × 3 = 60 seconds left.
            If ProgressPercentage = 0 Then
                result = 0
            Else
                result = Math.Round(diffseconds.TotalSeconds * ((100 / ProgressPercentage) - 1))
            End If

            Return result
        End Function

        Function FileExists(ByVal url As String) As Boolean

            'Instanciates and creates an Http Web Request
            Dim comeBackResponse As Boolean = False
            ' Any response that comes back without an exception counts as "exists." Error statuses
            ' make GetResponse throw, and the catch turns that into False.
            Dim comeBackRequest As HttpWebRequest = HttpWebRequest.Create(url)
            comeBackRequest.MaximumAutomaticRedirections = 4
            ' MaximumResponseHeadersLength is measured in kilobytes, and redirects are limited to
            ' four.
            comeBackRequest.MaximumResponseHeadersLength = 4

            comeBackRequest.Credentials = System.Net.CredentialCache.DefaultCredentials

            'Make the request to the server.
            Dim response As HttpWebResponse = Nothing

            Try
                response = CType(comeBackRequest.GetResponse(), HttpWebResponse)
                If Not response Is Nothing Then
                    comeBackResponse = True
                End If

            Catch ex As Exception
                'Do nothing, assume there's no Internet

            Finally

                'Close the response.
                If Not response Is Nothing Then
                    response.Close()
                End If

            End Try

            ' The request is aborted after the response is closed so no connection stays open from
            ' this check.
            comeBackRequest.Abort()
            comeBackRequest = Nothing
            response = Nothing

            Return comeBackResponse
        End Function

    End Class


End Namespace
