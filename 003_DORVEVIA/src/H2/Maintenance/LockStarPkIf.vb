Imports System.Runtime.InteropServices

Namespace H2.Maintenance
    ''' <summary>
    ''' The LockStar PK USB key calls LicenseLockStarPk makes, over the LTPKAPI.DLL entries of
    ''' LockStarApi. Each call opens the API, does one thing and closes it. When the DLL or the
    ''' key is absent the call reports a failure, so no licence is found.
    ''' </summary>
    Public Module LockStarPkIf

        ''' <summary>
        ''' Loader failures (a missing DLL, a missing entry point or a DLL of the wrong bitness)
        ''' become False, so each public call reports InitializeFailed instead of throwing. Any
        ''' other exception still reaches the caller. Only a return code of 0 counts as initialised.
        ''' </summary>
        Private Function Open() As Boolean
            Try
                Return SKAPIInitialize() = 0
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is BadImageFormatException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Every exception is swallowed because Close runs in Finally blocks, where a throwing
        ''' close would replace the call's own result or exception.
        ''' </summary>
        Private Sub Close()
            Try
                SKAPIClose()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Every non-zero native code collapses to Failed, so callers cannot tell one native error
        ''' from another.
        ''' </summary>
        Private Function ToResult(code As Short) As LockStarPkIfResult
            Return If(code = 0, LockStarPkIfResult.N_NORMAL_TERMINATION, LockStarPkIfResult.Failed)
        End Function

        ''' <summary>The USB keys plugged in (their device IDs).</summary>
        Public Function GetDevices(ByRef keyList As List(Of Guid)) As LockStarPkIfResult
            Dim found As New List(Of Guid)
            ' The list is handed out before Open, so even on InitializeFailed the caller gets an
            ' empty list rather than Nothing. Exists relies on this.
            keyList = found
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                ' The callback closes over found, so each reported device ID lands directly in the
                ' list already given to the caller.
                Dim proc As EnumDeviceProc = Function(ByRef id As Guid, lParam As Integer) As Short
                                                 found.Add(id)
                                                 Return 1
                                             End Function
                Dim code = SKAPIEnumDevices(proc, 0)
                ' The delegate must stay reachable until the native enumeration returns. Otherwise
                ' the GC could collect it while native code still holds its function pointer.
                GC.KeepAlive(proc)
                Return ToResult(code)
            Finally
                Close()
            End Try
        End Function

        ''' <summary>Whether the key with this device ID is plugged in.</summary>
        Public Function Exists(deviceId As Guid, ByRef exist As Boolean) As LockStarPkIfResult
            Dim keyList As List(Of Guid) = Nothing
            Dim result = GetDevices(keyList)
            ' exist is False whenever enumeration fails, even if the key is plugged in. keyList is
            ' never Nothing here, because GetDevices assigns it first.
            exist = (result = LockStarPkIfResult.N_NORMAL_TERMINATION) AndAlso keyList.Contains(deviceId)
            Return result
        End Function

        Public Function ChangeAdminPassword(deviceId As Guid, oldPassword As String, newPassword As String, reserved As Object) As LockStarPkIfResult
            ' Only the new password is required. A Nothing old password is sent as an empty
            ' string.
            If newPassword Is Nothing Then Return LockStarPkIfResult.InvalidArgument
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                Dim oldPw As String = If(oldPassword, "")
                Return ToResult(SKAPIChangeAdminPassword(deviceId, oldPw, newPassword))
            Finally
                Close()
            End Try
        End Function

        Public Function ReadControlArea(deviceId As Guid, adminPassword As String, ByRef controlData As SKCONTROLDATA) As LockStarPkIfResult
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                Dim pw As String = If(adminPassword, "")
                Return ToResult(SKAPIGetControlData(deviceId, pw, controlData))
            Finally
                Close()
            End Try
        End Function

        Public Function WriteControlArea(deviceId As Guid, adminPassword As String, controlData As SKCONTROLDATA) As LockStarPkIfResult
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                Dim pw As String = If(adminPassword, "")
                Return ToResult(SKAPISetControlData(deviceId, pw, controlData))
            Finally
                Close()
            End Try
        End Function

        ''' <summary>Reads the user area (the size of LockStarPkUserAreaData) of the product's key.</summary>
        Public Function ReadUserArea(productId As Guid, readPassword As Integer, ByRef bytes As Byte()) As LockStarPkIfResult
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                ' The buffer is sized by the marshalled size of LockStarPkUserAreaData, so its
                ' length follows any change to that structure.
                Dim buffer(Marshal.SizeOf(GetType(LockStarPkUserAreaData)) - 1) As Byte
                Dim code = SKAPIGetUserData(productId, readPassword, buffer(0))
                ' bytes is replaced only on success. On failure the caller's array is left
                ' untouched.
                If code = 0 Then bytes = buffer
                Return ToResult(code)
            Finally
                Close()
            End Try
        End Function

        Public Function WriteUserArea(productId As Guid, writePassword As Integer, bytes As Byte()) As LockStarPkIfResult
            ' bytes(0) below needs at least one element, so Nothing or an empty array is refused
            ' before the API is opened.
            If bytes Is Nothing OrElse bytes.Length = 0 Then Return LockStarPkIfResult.InvalidArgument
            If Not Open() Then Return LockStarPkIfResult.InitializeFailed
            Try
                Return ToResult(SKAPISetUserData(productId, writePassword, bytes(0)))
            Finally
                Close()
            End Try
        End Function
    End Module
End Namespace
