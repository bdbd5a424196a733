''' <summary>
''' Starts a Python script with two arguments, reads all of its standard output, then shows that
''' output in a message box and on the console.
''' </summary>
Public Class Class1

    Public Sub CallTest1()
        Try
            Dim psi As New System.Diagnostics.ProcessStartInfo
            psi.FileName = "C:\Python27\pythonw.exe"
            psi.Arguments = "hello.py 1 7"
            psi.RedirectStandardOutput = True
            psi.CreateNoWindow = True
            ' Redirecting standard output requires UseShellExecute to be False.
            psi.UseShellExecute = False
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
            Dim results As String = p.StandardOutput.ReadToEnd()
            System.Windows.Forms.MessageBox.Show(results)
            Console.WriteLine(results)
            End Using

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub
End Class
