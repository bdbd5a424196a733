Imports System
Imports System.Runtime.InteropServices

Namespace H2.Maintenance
''' <summary>
''' Members take 0, 1, 2 and 3 in declaration order. Reordering them or inserting a new one changes
''' the number behind any stored or compared value.
''' </summary>
Public Enum LockStarPkIfResult
   ''' <summary>
   ''' Success is 0, the first value in the enum.
   ''' </summary>
   Success
   ''' <summary>
   ''' This alias takes Success's value, so both names compare equal and share one number; the next
   ''' member counts on from it, so InitializeFailed is 1, not 2.
   ''' </summary>
   N_NORMAL_TERMINATION = Success
   InitializeFailed
   Failed
   InvalidArgument
End Enum
''' <summary>
''' Declares the entry points of LTPKAPI.DLL. Every function returns a Short status, and the Guid
''' arguments go by reference, so the DLL receives a pointer to the caller's 16-byte Guid.
''' </summary>
Module LockStarApi
    ''' <summary>
    ''' Native code calls this once per device. Keep the delegate instance referenced until
    ''' enumeration returns, or the collector may free it while native code still holds its pointer.
    ''' </summary>
    Public Delegate Function EnumDeviceProc(ByRef DevelopID As System.Guid, ByVal lParam As Integer) As Short

    'DLLImports for initialize
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIInitialize", ExactSpelling:=True,
         CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function SKAPIInitialize() As Short
    End Function
    ''' <summary>
    ''' SetLastError:=True makes the runtime save the native error code, which
    ''' Marshal.GetLastWin32Error can read right after the call. ExactSpelling:=True stops any A or
    ''' W suffix being tried.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIClose", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Sub SKAPIClose()
    End Sub
    ''' <summary>
    ''' buffer is a single byte passed by reference, so the DLL gets its address. Passing the first
    ''' element of a byte array lets it reach the bytes that follow. The array must be at least as
    ''' long as the data the DLL reads or writes.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIGetUserData", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIGetUserData(ByRef DevelopID As Guid, ByVal readPwd As Integer, ByRef buffer As Byte) _
    As Short
    End Function
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPISetUserData", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPISetUserData(ByRef DevelopID As Guid, ByVal writePwd As Integer, ByRef buffer As Byte) _
     As Short
    End Function

    ''' <summary>
    ''' VBByRefStr sends key as an ANSI buffer and copies any native changes back into the caller's
    ''' string. The DLL cannot write past the string's current length.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIInitEncryptKey", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIInitEncryptKey(ByVal nAlgorithm As Integer, ByRef DevelopID As Guid,
                                        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef key As String) As Short
    End Function
    ''' <summary>
    ''' No length is passed, so the native side decides how many bytes it transforms in place. The
    ''' caller's array must be at least that long.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIEncrypt", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIEncrypt(ByRef buffer As Byte) As Short
    End Function
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIDecrypt", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIDecrypt(ByRef buffer As Byte) As Short
    End Function
    ''' <summary>
    ''' The delegate is marshalled as a function pointer that stays valid only while that delegate
    ''' object stays alive.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIEnumDevices", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIEnumDevices(ByVal lpEnumDeviceProc As EnumDeviceProc, ByVal lParam As Integer) As Short
    End Function
    ''' <summary>
    ''' Both passwords go as ANSI buffers, and any native changes are copied back into the caller's
    ''' variables.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIChangeAdminPassword", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIChangeAdminPassword(ByRef pidDevice As Guid,
                                             <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbyOld As String,
                                             <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbyNew As String) _
        As Short
    End Function
    ''' <summary>
    ''' pcd goes by reference so the DLL can fill the caller's structure. Its field layout must
    ''' match the native one exactly, or fields are read at the wrong offsets.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPIGetControlData", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPIGetControlData(ByRef pidDevice As Guid,
                                        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbyPasswd As String,
                                        ByRef pcd As SKCONTROLDATA) As Short
    End Function
    <DllImport("LTPKAPI.DLL", EntryPoint:="SKAPISetControlData", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function SKAPISetControlData(ByRef pidDevice As Guid,
                                        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef pbyPasswd As String,
                                        ByRef pcd As SKCONTROLDATA) As Short
    End Function
    ''' <summary>
    ''' ulLength tells the DLL how many bytes to hash, starting at PlainText. pudDigest must start a
    ''' buffer large enough for the digest, which is 20 bytes for SHA-1.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="PKAPISHA1HashbyHard", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function PKAPISHA1HashbyHard(ByRef pidDevice As Guid, ByVal readPwd As Integer, ByRef PlainText As Byte,
                                        ByVal ulLength As Integer, ByRef pudDigest As Byte) _
    As Short
    End Function
    ''' <summary>
    ''' Like the hardware variant, but it also passes a key of ulKeyLength bytes starting at pucKey.
    ''' </summary>
    <DllImport("LTPKAPI.DLL", EntryPoint:="PKAPISHA1HashbySoft", ExactSpelling:=True, CharSet:=CharSet.Ansi,
         SetLastError:=True)>
    Public Function PKAPISHA1HashbySoft(ByRef pidDevice As Guid, ByVal readPwd As Integer, ByRef PlainText As Byte,
                                        ByVal ulLength As Integer, ByRef pucKey As Byte, ByVal ulKeyLength As Integer,
                                        ByRef pudDigest As Byte) _
        As Short
    End Function
End Module
End Namespace
