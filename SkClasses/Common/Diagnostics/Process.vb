Namespace SkClasses.Common.Diagnostics

    ''' <summary>Finds and ends the processes a program started (Excel) and tells whether a program is running.</summary>
    Public Class Process

        ''' <summary>The ID of the newest process of that name started at or after dtmStart; 0 when there is none.</summary>
        Public Function Get_Process_ID(ByVal strProcessName As String, ByVal dtmStart As Date) As Integer
            Dim id As Integer = 0
            Dim newest As Date = Date.MinValue
            For Each p In System.Diagnostics.Process.GetProcessesByName(strProcessName)
                Try
                    Dim t As Date = p.StartTime
                    If t >= dtmStart AndAlso t >= newest Then
                        newest = t
                        id = p.Id
                    End If
                Catch ex As Exception
                    ' a process that ended or can't be read is passed over
                Finally
                    p.Dispose()
                End Try
            Next
            Return id
        End Function

        ''' <summary>Ends the processes of that name started at or after dtmStart (those the program itself started).</summary>
        Public Function During_Terminate(ByVal strProcessName As String, ByVal dtmStart As Date) As Boolean
            Dim ok As Boolean = True
            For Each p In System.Diagnostics.Process.GetProcessesByName(strProcessName)
                Try
                    If p.StartTime >= dtmStart AndAlso Not p.HasExited Then p.Kill()
                Catch ex As Exception
                    ok = False
                Finally
                    p.Dispose()
                End Try
            Next
            Return ok
        End Function

        ''' <summary>True when a process runs from the program file strExePath (compared without case).</summary>
        Public Function During_execution(ByVal strExePath As String) As Boolean
            If String.IsNullOrEmpty(strExePath) Then Return False
            Dim full As String = IO.Path.GetFullPath(strExePath)
            For Each p In System.Diagnostics.Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(strExePath))
                Try
                    If String.Equals(p.MainModule.FileName, full, StringComparison.OrdinalIgnoreCase) Then Return True
                Catch ex As Exception
                    ' no right to read the module: the name alone decides
                    Return True
                Finally
                    p.Dispose()
                End Try
            Next
            Return False
        End Function

    End Class

End Namespace
