' Runs the WPF startup routine by handing control to ApplicationSub; if that routine returns False
' or throws, the process ends before any window opens, and a thrown error is first beeped and
' shown as a message box.
Imports System.Windows
Namespace H2.Sekisan
Partial Public Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <DebuggerHidden()>
        Get
            ' A new AssemblyInfo is built on every read, so callers that need it repeatedly should
            ' keep their own reference.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

    Public Sub Application_Startup(ByVal sender As Object, ByVal e As System.Windows.StartupEventArgs) Handles Me.Startup
        Try

            '起動時に行われる処理
            Dim AS_S As New ApplicationSub
            ' End stops the process at once, so no later startup code or Exit handling runs.
            If AS_S.Application_Startup() = False Then
                End
            End If

        Catch ex As Exception
            Beep()
            MessageBox.Show(ex.Message, "起動", MessageBoxButton.OK, MessageBoxImage.Error)
            End
        End Try
    End Sub

    Private Sub Application_Exit(ByVal sender As Object, ByVal e As System.Windows.ExitEventArgs)

    End Sub

    Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException

    End Sub

End Class
End Namespace
