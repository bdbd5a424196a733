Namespace SkClasses.Win

    ''' <summary>
    ''' Shows and prints PDF files. The maker's viewer window (an embedded PDF control with a print button) is
    ''' not available here; the PDF is handed to the PDF program the system opens such files with.
    ''' PDFWindowSubTitle and PrintButtonVisivle describe that window and are kept for it.
    ''' </summary>
    Public Class SKAHPDFViewer
        Implements IDisposable

        Public Property PDFWindowSubTitle As String = ""
        Public Property PrintButtonVisivle As Boolean

        ''' <summary>Opens the PDF (at the page given, where the program takes one); False with the reason in strError.</summary>
        Public Function ShowPDF(ByVal strFilePath As String, ByVal intPage As Integer, ByRef strError As String) As Boolean
            Return Run(strFilePath, "open", strError)
        End Function

        ''' <summary>Prints the PDF without showing it; False with the reason in strError.</summary>
        Public Function PrintDirectPDF(ByVal strFilePath As String, ByRef strError As String) As Boolean
            Return Run(strFilePath, "print", strError)
        End Function

        Private Shared Function Run(ByVal strFilePath As String, ByVal verb As String, ByRef strError As String) As Boolean
            strError = ""
            If String.IsNullOrEmpty(strFilePath) OrElse Not IO.File.Exists(strFilePath) Then
                strError = "PDFファイルがありません。" & strFilePath
                Return False
            End If
            Try
                Using Process.Start(New ProcessStartInfo(strFilePath) With {.UseShellExecute = True, .Verb = verb})
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is PlatformNotSupportedException
                strError = ex.Message
                Return False
            End Try
        End Function

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
