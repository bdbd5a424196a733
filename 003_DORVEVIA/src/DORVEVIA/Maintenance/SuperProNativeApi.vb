' Declares entry points in the native library sx32w.dll; a Declare inside a class becomes a Shared
' method, called as SuperProNativeApi.RNBOsproRead and so on. Every function except
' RNBOsproEnumServer and RNBOsproCleanup takes a packet byte array first, so callers keep one
' buffer and pass it through each call in turn. Every function except RNBOsproCleanup returns a
' Short status.
Namespace DORVEVIA.Maintenance

    ''/**
    '* @brief	SuperPro V06.51 API
    '*  @note	サポート対象OS：すべての32／64ビットMicrosoft® Windows®OS（Windows98/Me64ビット版を除く）
    '*  @param	
    '*		Reference DLL(32bit) : Sx32w.dll
    '*		Reference DLL(64bit) : Sx64w.dll
    '**/
    Public Class SuperProNativeApi

        ''' <summary>
        ''' The library is located and loaded on the first call to any of these functions, so a
        ''' missing or unloadable sx32w.dll raises an exception at that call rather than at startup.
        ''' </summary>
        Public Declare Function RNBOsproFormatPacket Lib "sx32w.dll" (ByVal packet() As Byte, ByRef apiPacketSize As Integer) As Short
        ''' <summary>
        ''' Passing an array ByVal still passes a reference. A Byte array is blittable, so it is
        ''' pinned and the native code works on the caller's buffer directly.
        ''' </summary>
        Public Declare Function RNBOsproInitialize Lib "sx32w.dll" (ByVal packet() As Byte) As Short
        Public Declare Function RNBOsproGetFullStatus Lib "sx32w.dll" (ByVal packet() As Byte) As Short
        ''' <summary>
        ''' Each ByRef Byte argument is passed as a pointer to a single byte, which the native call
        ''' can write.
        ''' </summary>
        Public Declare Function RNBOsproGetVersion Lib "sx32w.dll" (ByVal packet() As Byte, ByRef majVersion As Byte, ByRef minVersion As Byte, ByRef revision As Byte, ByRef osDrvrType As Byte) As Short
        Public Declare Function RNBOsproGetKeyType Lib "sx32w.dll" (ByVal packet() As Byte, ByRef keyFamily As Integer, ByRef keyFormFactor As Integer, ByRef memorySize As Integer) As Short
        Public Declare Function RNBOsproFindFirstUnit Lib "sx32w.dll" (ByVal packet() As Byte, ByVal developerID As Integer) As Short
        Public Declare Function RNBOsproFindNextUnit Lib "sx32w.dll" (ByVal packet() As Byte) As Short
        Public Declare Function RNBOsproRead Lib "sx32w.dll" (ByVal packet() As Byte, ByVal address As Integer, ByRef data As Integer) As Short
        Public Declare Function RNBOsproExtendedRead Lib "sx32w.dll" (ByVal packet() As Byte, ByVal address As Integer, ByRef data As Integer, ByRef accessCode As Byte) As Short
        Public Declare Function RNBOsproWrite Lib "sx32w.dll" (ByVal packet() As Byte, ByVal writePassword As Integer, ByVal address As Short, ByVal data As Integer, ByVal accessCode As Byte) As Short
        Public Declare Function RNBOsproOverwrite Lib "sx32w.dll" (ByVal packet() As Byte, ByVal writePassword As Integer, ByVal OverwritePassword1 As Integer, ByVal OverwritePassword2 As Integer, ByVal address As Short, ByVal datum As Integer, ByVal accessCode As Byte) As Short
        Public Declare Function RNBOsproDecrement Lib "sx32w.dll" (ByVal packet() As Byte, ByVal writePassword As Integer, ByVal address As Integer) As Short
        Public Declare Function RNBOsproActivate Lib "sx32w.dll" (ByVal packet() As Byte, ByVal writePassword As Integer, ByVal applicationPassword1 As Integer, ByVal applicationPassword2 As Integer, ByVal address As Short) As Short
        ''' <summary>
        ''' Long is 64 bits in VB.NET, so response32 is passed as a pointer to an 8-byte value.
        ''' </summary>
        Public Declare Function RNBOsproQuery Lib "sx32w.dll" (ByVal packet() As Byte, ByVal address As Short, ByVal queryString() As Byte, ByVal response() As Byte, ByRef response32 As Long, ByVal length As Short) As Short
        Public Declare Function RNBOsproGetHardLimit Lib "sx32w.dll" (ByVal packet() As Byte, ByRef hardlimit As Integer) As Short
        Public Declare Function RNBOsproGetContactServer Lib "sx32w.dll" (ByVal packet() As Byte, ByVal serverName() As Byte, ByVal bufferSize As Integer) As Short
        ''' <summary>
        ''' A Declare without Ansi, Unicode or Auto marshals String as Ansi, so serverName reaches
        ''' the library as a null-terminated single-byte string in the system code page.
        ''' </summary>
        Public Declare Function RNBOsproSetContactServer Lib "sx32w.dll" (ByVal packet() As Byte, ByVal serverName As String) As Short
        Public Declare Function RNBOsproGetSubLicense Lib "sx32w.dll" (ByVal packet() As Byte, ByVal cellAddress As Short) As Short
        Public Declare Function RNBOsproSetProtocol Lib "sx32w.dll" (ByVal packet() As Byte, ByVal protocolFlag As Short) As Short
        Public Declare Function RNBOsproSetHeartBeat Lib "sx32w.dll" (ByVal packet() As Byte, ByVal heartbeat As Integer) As Short
        Public Declare Function RNBOsproReleaseLicense Lib "sx32w.dll" (ByVal packet() As Byte, ByVal cellAddress As Short, ByRef numOfLic As Integer) As Short
        ''' <summary>
        ''' This call takes no packet. numOfServers is passed by reference, so the native side can
        ''' write it back.
        ''' </summary>
        Public Declare Function RNBOsproEnumServer Lib "sx32w.dll" (ByVal enumflag As Integer, ByVal developerID As Integer, ByVal serverBuffer() As Byte, ByRef numOfServers As Short) As Short
        Public Declare Function RNBOsproSetSharedLicense Lib "sx32w.dll" (ByVal packet() As Byte, ByVal shareMainLic As Short, ByVal shareSubLic As Short) As Short
        Public Declare Function RNBOsproGetKeyInfo Lib "sx32w.dll" (ByVal packet() As Byte, ByVal developerID As Integer, ByVal keyIndex As Short, ByVal keyBuffer() As Byte) As Short
        ''' <summary>
        ''' The return type is an Integer-backed enum, so the native return value arrives as a
        ''' 32-bit integer typed as VariantType.
        ''' </summary>
        Public Declare Function RNBOsproCleanup Lib "sx32w.dll" () As Microsoft.VisualBasic.VariantType
        Public Declare Function RNBOsproCheckTerminalService Lib "sx32w.dll" (ByVal packet() As Byte, ByVal termserv As Short) As Short

    End Class

End Namespace
