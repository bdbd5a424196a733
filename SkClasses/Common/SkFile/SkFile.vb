Imports System.IO
Imports System.Text

Namespace SkClasses.Common.SkFile

    ''' <summary>
    ''' Text files, INI files and CSV fields. Text is read and written in textEncoding (Shift_JIS unless set;
    ''' a UTF-8 byte order mark is honoured when reading).
    ''' </summary>
    Public Class SkFile

        Public Property textEncoding As Encoding = Encoding.GetEncoding("shift_jis")

        ''' <summary>Reads the whole file into strText; False (strText "") when it can't be read.</summary>
        Public Function Textfile_Input(ByVal strFileName As String, ByRef strText As String) As Boolean
            Try
                strText = File.ReadAllText(strFileName, textEncoding)
                Return True
            Catch ex As Exception
                strText = ""
                Return False
            End Try
        End Function

        ''' <summary>Writes strText as the whole file (made or overwritten, its folder made when missing).</summary>
        Public Function Textfile_Output(ByVal strFileName As String, ByVal strText As String) As Boolean
            Try
                MakeFolder(strFileName)
                File.WriteAllText(strFileName, If(strText, ""), textEncoding)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Adds strText and a line break at the end of the file (made when missing).</summary>
        Public Function Textfile_Append(ByVal strFileName As String, ByVal strText As String) As Boolean
            Try
                MakeFolder(strFileName)
                File.AppendAllText(strFileName, If(strText, "") & vbCrLf, textEncoding)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Sub MakeFolder(ByVal strFileName As String)
            Dim dir As String = Path.GetDirectoryName(strFileName)
            If Not String.IsNullOrEmpty(dir) AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
        End Sub

        ''' <summary>
        ''' The value of strKey in [strSection] of the INI file (names compared without case, surrounding blanks
        ''' and quotes removed); strDefault when the file, section or key is missing.
        ''' </summary>
        Public Function IniFile_Get(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String, ByVal strFileName As String) As String
            If String.IsNullOrEmpty(strFileName) OrElse Not File.Exists(strFileName) Then Return strDefault
            Dim inSection As Boolean = False
            For Each raw As String In File.ReadAllLines(strFileName, textEncoding)
                Dim line As String = raw.Trim
                If line = "" OrElse line.StartsWith(";") Then Continue For
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    inSection = String.Equals(line.Substring(1, line.Length - 2).Trim, strSection, StringComparison.OrdinalIgnoreCase)
                    Continue For
                End If
                If Not inSection Then Continue For
                Dim p As Integer = line.IndexOf("="c)
                If p < 0 Then Continue For
                If String.Equals(line.Substring(0, p).Trim, strKey, StringComparison.OrdinalIgnoreCase) Then
                    Dim v As String = line.Substring(p + 1).Trim
                    If v.Length >= 2 AndAlso v.StartsWith("""") AndAlso v.EndsWith("""") Then v = v.Substring(1, v.Length - 2)
                    Return v
                End If
            Next
            Return strDefault
        End Function

        ''' <summary>True when the file exists and another process holds it open (it can't be opened exclusively).</summary>
        Public Function CheckFileUsing(ByVal strFileName As String) As Boolean
            If Not File.Exists(strFileName) Then Return False
            Try
                Using fs As New FileStream(strFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
                Return False
            Catch ex As IOException
                Return True
            Catch ex As UnauthorizedAccessException
                Return True
            End Try
        End Function

        ''' <summary>
        ''' A CSV field: enclosed in double quotes (inner quotes doubled) when it holds the delimiter, a quote or a
        ''' line break; otherwise as it is. The delimiter is appended when given.
        ''' </summary>
        Public Function EncloseDoubleQuotesIfNeed(ByVal strField As String, Optional ByVal strDelimita As String = "") As String
            Dim s As String = If(strField, "")
            Dim sep As String = If(String.IsNullOrEmpty(strDelimita), ",", strDelimita)
            If s.Contains(sep) OrElse s.Contains("""") OrElse s.Contains(vbCr) OrElse s.Contains(vbLf) OrElse
               s.StartsWith(" ") OrElse s.EndsWith(" ") OrElse s.StartsWith(vbTab) OrElse s.EndsWith(vbTab) Then
                s = """" & s.Replace("""", """""") & """"
            End If
            Return s & If(strDelimita, "")
        End Function

    End Class

End Namespace
