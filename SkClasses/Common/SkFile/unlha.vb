Imports System.Runtime.InteropServices
Imports System.Text

Namespace SkClasses.Common.SkFile

    ''' <summary>
    ''' LHA (.lzh) archives through the UNLHA32.DLL library installed with the program (its Unlha command
    ''' interface). Without that library a call throws DllNotFoundException.
    ''' </summary>
    Public Class unlha

        <DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Winapi)>
        Private Shared Function Unlha(ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As StringBuilder, ByVal dwSize As Integer) As Integer
        End Function

        ''' <summary>
        ''' Puts the files into the archive strLzhFile, named relative to strBaseDir; the result code of the
        ''' library (0 = done) is returned. An existing archive is replaced.
        ''' </summary>
        Public Function LhaCompressFiles(ByVal files() As String, ByVal strLzhFile As String, ByVal strBaseDir As String) As Integer
            If IO.File.Exists(strLzhFile) Then IO.File.Delete(strLzhFile)
            Dim cmd As New StringBuilder("a -n -x1 -r0 ")
            cmd.Append("""").Append(strLzhFile).Append(""" ")
            Dim baseDir As String = If(strBaseDir, "")
            If baseDir <> "" AndAlso Not baseDir.EndsWith("\") Then baseDir &= "\"
            cmd.Append("""").Append(baseDir).Append("""")
            For Each f In files
                Dim name As String = f
                If baseDir <> "" AndAlso f.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then name = f.Substring(baseDir.Length)
                cmd.Append(" """).Append(name).Append("""")
            Next
            Dim output As New StringBuilder(4096)
            Return Unlha(IntPtr.Zero, cmd.ToString, output, output.Capacity)
        End Function

    End Class

End Namespace
