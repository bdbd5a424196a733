Namespace SkClasses.Common.SkFile

    ''' <summary>The line form of Textfile_Input that part 007 (H2.Tankahyo) uses.</summary>
    Partial Public Class SkFile

        ''' <summary>Reads the file's lines into strLines; False (no lines) when it can't be read.</summary>
        Public Function Textfile_Input(ByVal strFileName As String, ByRef strLines As String()) As Boolean
            Dim strText As String = ""
            If Not Textfile_Input(strFileName, strText) Then
                strLines = New String() {}
                Return False
            End If
            strLines = strText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Return True
        End Function

    End Class

End Namespace
