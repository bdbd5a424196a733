' A WPF application class with empty startup and exit handlers. Info builds a new AssemblyInfo
' from the executing assembly each time it is read.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Markup

Class Application

    Public Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup

    End Sub

    Public Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit

    End Sub

    <DebuggerHidden()>
    Public ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
