Namespace DORVEVIA.Maintenance.NorsaVik
    ''' <summary>
    ''' The Sentinel SuperPro key as NorsaVik reads it, over the sx32w.dll entries of
    ''' SuperProNativeApi: format the packet, set protocol and server, find the unit, read words,
    ''' release the sub-licence. Without the DLL or the key nothing is found and reads fail.
    ''' </summary>
    Public Class SuperProKey
        Private Const SP_SUCCESS As Short = 0
        Private Const PACKET_SIZE As Integer = 1028

        Public Property Protocol As Short = 0
        ''' <summary>Access mode; 3 and above = the Sentinel network server at IPAddress.</summary>
        Public Property SP_ServerName As Short = 0
        Public Property IPAddress As String = ""
        ''' <summary>Developer ID of the keys sought; none is named in the code, so none is set.</summary>
        Public Property DeveloperID As Integer = 0

        Private _packet As Byte()
        Private _opened As Boolean = False

        ''' <summary>Finds the first key unit. False with the reason if there is none.</summary>
        Public Function Open(ByRef strMessage As String) As Boolean
            Try
                Dim packet(PACKET_SIZE - 1) As Byte
                Dim status As Short = SuperProNativeApi.RNBOsproFormatPacket(packet, PACKET_SIZE)
                If status = SP_SUCCESS Then status = SuperProNativeApi.RNBOsproInitialize(packet)
                If status = SP_SUCCESS AndAlso Protocol <> 0 Then status = SuperProNativeApi.RNBOsproSetProtocol(packet, Protocol)
                If status = SP_SUCCESS AndAlso SP_ServerName >= 3 AndAlso Not String.IsNullOrEmpty(IPAddress) Then
                    status = SuperProNativeApi.RNBOsproSetContactServer(packet, IPAddress)
                End If
                If status = SP_SUCCESS Then status = SuperProNativeApi.RNBOsproFindFirstUnit(packet, DeveloperID)
                If status <> SP_SUCCESS Then
                    strMessage = "SuperPro status " & status.ToString
                    _opened = False
                    Return False
                End If
                _packet = packet
                _opened = True
                Return True
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is BadImageFormatException
                strMessage = "SuperPro: " & ex.Message
                _opened = False
                Return False
            End Try
        End Function

        ''' <summary>Reads one word as hex text.</summary>
        Public Function Read(ByRef strMessage As String, ByVal address As Integer, ByRef strData As String) As SP_AccessType
            strData = ""
            If Not _opened AndAlso Not Open(strMessage) Then Return SP_AccessType.accessNG
            Try
                Dim value As Integer
                Dim status As Short = SuperProNativeApi.RNBOsproRead(_packet, address, value)
                If status <> SP_SUCCESS Then
                    strMessage = "SuperPro read status " & status.ToString
                    Return SP_AccessType.accessNG
                End If
                strData = Hex(value And &HFFFF)
                Return SP_AccessType.accessOK
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is BadImageFormatException
                strMessage = ex.Message
                Return SP_AccessType.accessNG
            End Try
        End Function

        Public Sub ReleaseLicense(ByVal cellAddress As Short)
            If Not _opened Then Return
            Try
                Dim n As Integer = 0
                SuperProNativeApi.RNBOsproReleaseLicense(_packet, cellAddress, n)
            Catch ex As Exception
            End Try
            _opened = False
        End Sub
    End Class
End Namespace
