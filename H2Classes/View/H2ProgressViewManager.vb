Namespace H2Classes.View

    ''' <summary>
    ''' Drives the progress dialog program (H2.Progress.exe, in the program folder) that shows a long run's
    ''' progress: ExeStart starts it, CreatFile hands it the next state as a parameter string
    ''' ("実行番号=…;処理中番号=…;text=…;subtext=…;", "text=非表示;", …) through the progress file in the work
    ''' folder, ProgressEnd tells it to close. Without the dialog program the states are still written.
    ''' </summary>
    Public Class H2ProgressViewManager

        Public Const ProgressExeName As String = "H2.Progress.exe"
        Public Const ProgressFileName As String = "H2Progress.txt"
        Private Const EndText As String = "text=終了;"

        ''' <summary>The progress file the dialog reads.</summary>
        Public Shared ReadOnly Property ProgressFilePath As String
            Get
                Return IO.Path.Combine(H2Classes.Model.Global_Variable.Temp_Path, ProgressFileName)
            End Get
        End Property

        ''' <summary>Starts the dialog (one-line display when blnOneLine); False when its program is missing.</summary>
        Public Function ExeStart(ByVal strExeFolder As String, ByVal blnOneLine As Boolean) As Boolean
            Return Start(strExeFolder, If(blnOneLine, "oneline", ""))
        End Function

        ''' <summary>Starts the dialog with the caller's parameters (the parent window handle "hwnd" is passed on).</summary>
        Public Function ExeStart(ByVal strExeFolder As String, ByVal gdicPrm As Dictionary(Of String, Object)) As Boolean
            Dim args As String = ""
            If gdicPrm IsNot Nothing AndAlso gdicPrm.ContainsKey("hwnd") AndAlso gdicPrm("hwnd") IsNot Nothing Then
                args = "hwnd=" & gdicPrm("hwnd").ToString
            End If
            Return Start(strExeFolder, args)
        End Function

        Private Function Start(ByVal strExeFolder As String, ByVal args As String) As Boolean
            CreatFile("", False)
            Dim exe As String = IO.Path.Combine(If(strExeFolder, ""), ProgressExeName)
            If Not IO.File.Exists(exe) Then Return False
            Dim psi As New ProcessStartInfo(exe, """" & ProgressFilePath & """ " & args) With {.UseShellExecute = False}
            Using Process.Start(psi)
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Hands the dialog its next state: strText is the parameter string; blnProgress marks a step that
        ''' advances the bar (False: a state such as 非表示 that does not).
        ''' </summary>
        Public Function CreatFile(ByVal strText As String, ByVal blnProgress As Boolean) As Boolean
            Try
                Dim path As String = ProgressFilePath
                Dim dir As String = IO.Path.GetDirectoryName(path)
                If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
                IO.File.WriteAllText(path, If(strText, "") & "progress=" & blnProgress.ToString & ";", Text.Encoding.UTF8)
                Return True
            Catch ex As IO.IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function

        ''' <summary>Tells the dialog to close.</summary>
        Public Function ProgressEnd() As Boolean
            Return CreatFile(EndText, False)
        End Function

    End Class

End Namespace
