Imports System.Runtime.InteropServices

Namespace DORVEVIA.Maintenance
''' <summary>
''' Marshals to 64 bytes: a 4-byte serial, three key bytes and a spare byte, so ユーザーID starts at
''' offset 8 and the password at 12. The three master bytes sit at 16 to 18, followed by 5 and then
''' 40 reserved bytes.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure LockStarPkUserAreaData
    Public シリアル番号 As Integer
    Public 暗号キー1 As Byte
    Public 暗号キー2 As Byte
    Public 暗号キー3 As Byte
    Public 予備1 As Byte
    Public ユーザーID As Integer
    Public ユーザーパスワード As Integer
    Public 土木マスターバージョン As Byte
    Public 土木マスターモード As Byte
    Public 土木マスターライセンス As Byte
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Public 予備2 As Byte()
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Public 予備残り As Byte()

    ''' <summary>
    ''' Call before marshaling so both reserved arrays have exactly the lengths their SizeConst
    ''' declares.
    ''' </summary>
    Public Sub Initialize()
        予備2 = New Byte(4) {}
        予備残り = New Byte(39) {}
    End Sub

End Structure
End Namespace
