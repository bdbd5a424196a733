''' <summary>
''' Interaction logic for App.xaml
''' </summary>
Partial Public Class Application

    ''' <summary>
    ''' Startup always beeps, warns and ends the process, so running this assembly on its own never
    ''' opens a window; the existing note says a logo would belong only in a test mode.
    ''' </summary>
    Public Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        Try
            '通常は MainWindow から起動されるのでロゴを表示する場合は
            'テストモードの時だけ起動するべき

            Beep()
            ' The dialog tells the user the program cannot be started directly, and End then stops
            ' the process at once; any exception raised before that also reaches End.
            MessageBox.Show("直接は起動できません。 ", "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End


        Catch exx As Exception
            End

        End Try

    End Sub
    Private Sub Application_Exit(sender As Object, e As ExitEventArgs)


    End Sub

    Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException


    End Sub
    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            ' Builds a new AssemblyInfo on every read, describing the assembly this code is
            ' running in.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
