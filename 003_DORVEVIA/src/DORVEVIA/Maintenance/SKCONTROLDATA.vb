Imports System.Runtime.InteropServices

Namespace DORVEVIA.Maintenance
''' <summary>
''' コントロールエリアデータ
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure SKCONTROLDATA
    ''' <summary>
    ''' Marshals to 52 bytes: a 16-byte GUID, two 4-byte passwords, a 16-byte key and three 4-byte
    ''' values.
    ''' </summary>
    Public guidDevelop As Guid
    Public dwRdPasswd As Integer
    Public dwWrPasswd As Integer
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Public byEncryptKey As Byte()
    Public dwValidateOption As Integer
    Public dwStartDate As Integer
    Public dwEndDate As Integer

    ''' <summary>
    ''' Call before marshaling so byEncryptKey has the 16 bytes its SizeConst declares.
    ''' </summary>
    Public Sub Initialize()
        byEncryptKey = New Byte(15) {}
    End Sub

End Structure
End Namespace
