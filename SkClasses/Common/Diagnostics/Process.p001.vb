Namespace SkClasses.Common.Diagnostics

    Partial Public Class Process

        ''' <summary>
        ''' Ends the one process whose ID the caller recorded (001 Innsatu_View_Excel keeps the ID of the Excel it
        ''' started), when it still runs under that name. False when it could not be ended.
        ''' </summary>
        Public Function During_Terminate(ByVal strProcessName As String, ByVal intProcessID As Integer) As Boolean
            If intProcessID = 0 Then Return True
            For Each p In System.Diagnostics.Process.GetProcessesByName(strProcessName)
                Try
                    If p.Id = intProcessID AndAlso Not p.HasExited Then p.Kill()
                Catch ex As Exception
                    Return False
                Finally
                    p.Dispose()
                End Try
            Next
            Return True
        End Function

    End Class

End Namespace
