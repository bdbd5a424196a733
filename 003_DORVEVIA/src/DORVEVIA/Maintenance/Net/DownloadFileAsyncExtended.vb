Imports System.IO
Imports System.Net
Imports System.Threading

Namespace DORVEVIA.Maintenance.Net

    Public Class FileDownloadProgressChangedEventArgs
        Inherits EventArgs
        ''' <summary>Percent of the whole file (resumed part included).</summary>
        Public ReadOnly Property ProgressPercentage As Integer
        ''' <summary>Bytes received by this run (the resumed part not included).</summary>
        Public ReadOnly Property BytesReceived As Long
        Public ReadOnly Property TotalBytesToReceive As Long
        Public ReadOnly Property userState As Object
        Public Sub New(percent As Integer, received As Long, total As Long, state As Object)
            ProgressPercentage = percent
            BytesReceived = received
            TotalBytesToReceive = total
            userState = state
        End Sub
    End Class

    Public Class FileDownloadCompletedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Cancelled As Boolean
        ''' <summary>The failure, Nothing on success.</summary>
        Public ReadOnly Property ErrorMessage As Exception
        Public ReadOnly Property userToken As Object
        Public Sub New(cancelled As Boolean, err As Exception, token As Object)
            Me.Cancelled = cancelled
            ErrorMessage = err
            userToken = token
        End Sub
    End Class

    ''' <summary>
    ''' Downloads one file over HTTP on a worker thread, resumable: with resume the request asks
    ''' for the bytes after those already in the file (Range) and appends them; a server that
    ''' answers with the whole file (200) overwrites it. CancelAsync stops it and keeps the part
    ''' received, so ResumeAsync goes on from there. Events come on the thread that started it
    ''' when that has a synchronization context (the WPF dispatcher), else on the worker, one
    ''' at a time.
    ''' </summary>
    Public Class DownloadFileAsyncExtended

        Public Enum UpdateFrequency
            Instant = 0
            MilliSecond = 1
            HalfSecond = 500
            Second = 1000
        End Enum

        Public Event DownloadProgressChanged(ByVal sender As Object, ByVal e As FileDownloadProgressChangedEventArgs)
        Public Event DownloadCompleted(ByVal sender As Object, ByVal e As FileDownloadCompletedEventArgs)

        Public Property ProgressUpdateFrequency As UpdateFrequency = UpdateFrequency.Instant
        ''' <summary>The caller's token of the current download.</summary>
        Public _userToken As Object

        Private _url As String
        Private _destPath As String
        Private _cancel As Boolean
        Private _busy As Integer
        Private _context As SynchronizationContext

        Public ReadOnly Property IsBusy As Boolean
            Get
                Return _busy <> 0
            End Get
        End Property

        Public Sub DowloadFileAsync(ByVal url As String, ByVal destPath As String, ByVal userToken As Object, ByVal [resume] As Boolean)
            If Interlocked.CompareExchange(_busy, 1, 0) <> 0 Then Throw New InvalidOperationException("ダウンロード中です。")
            _url = url
            _destPath = destPath
            _userToken = userToken
            _cancel = False
            _context = SynchronizationContext.Current
            Dim t As New Thread(Sub() Run([resume])) With {.IsBackground = True}
            t.Start()
        End Sub

        ''' <summary>Goes on with the last download from the bytes already in its file.</summary>
        Public Sub ResumeAsync()
            If _url Is Nothing OrElse IsBusy Then Return
            DowloadFileAsync(_url, _destPath, _userToken, True)
        End Sub

        Public Sub CancelAsync()
            _cancel = True
        End Sub

        ''' <summary>Without a synchronization context the handlers of all downloads run one at a time.</summary>
        Private Shared ReadOnly EventLock As New Object

        Private Sub Raise(action As Action)
            If _context IsNot Nothing Then
                _context.Post(Sub(s) action(), Nothing)
            Else
                SyncLock EventLock
                    action()
                End SyncLock
            End If
        End Sub

        Private Sub Run(ByVal [resume] As Boolean)
            Dim err As Exception = Nothing
            Dim token As Object = _userToken
            Try
                Dim existing As Long = 0
                If [resume] AndAlso File.Exists(_destPath) Then existing = New FileInfo(_destPath).Length
                Dim req = DirectCast(WebRequest.Create(_url), HttpWebRequest)
                req.Credentials = CredentialCache.DefaultCredentials
                If existing > 0 Then req.AddRange(existing)
                Dim res As HttpWebResponse
                Try
                    res = DirectCast(req.GetResponse(), HttpWebResponse)
                Catch wex As WebException When existing > 0 AndAlso wex.Response IsNot Nothing AndAlso
                        DirectCast(wex.Response, HttpWebResponse).StatusCode = CType(416, HttpStatusCode)
                    ' The file is already whole.
                    wex.Response.Close()
                    Raise(Sub() RaiseEvent DownloadProgressChanged(Me, New FileDownloadProgressChangedEventArgs(100, 0, existing, token)))
                    Return
                End Try
                Using res
                    Dim append As Boolean = (res.StatusCode = HttpStatusCode.PartialContent)
                    If Not append Then existing = 0
                    Dim total As Long = If(res.ContentLength >= 0, res.ContentLength + existing, -1)
                    Dim received As Long = 0
                    Dim lastReport As DateTime = DateTime.MinValue
                    Using input = res.GetResponseStream(),
                          output As New FileStream(_destPath, If(append, FileMode.Append, FileMode.Create), FileAccess.Write)
                        Dim buffer(65535) As Byte
                        Do
                            If _cancel Then Exit Do
                            Dim n = input.Read(buffer, 0, buffer.Length)
                            If n <= 0 Then Exit Do
                            output.Write(buffer, 0, n)
                            received += n
                            If (DateTime.Now - lastReport).TotalMilliseconds >= ProgressUpdateFrequency Then
                                lastReport = DateTime.Now
                                Report(existing, received, total, token)
                            End If
                        Loop
                    End Using
                    Report(existing, received, total, token)
                End Using
            Catch ex As Exception
                err = ex
            Finally
                Dim cancelled = _cancel
                Interlocked.Exchange(_busy, 0)
                Raise(Sub() RaiseEvent DownloadCompleted(Me, New FileDownloadCompletedEventArgs(cancelled, err, token)))
            End Try
        End Sub

        Private Sub Report(existing As Long, received As Long, total As Long, token As Object)
            Dim percent As Integer = If(total > 0, CInt(Math.Floor((existing + received) * 100.0 / total)), 0)
            Raise(Sub() RaiseEvent DownloadProgressChanged(Me, New FileDownloadProgressChangedEventArgs(percent, received, total, token)))
        End Sub
    End Class
End Namespace
