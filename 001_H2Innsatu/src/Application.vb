Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Collections.ObjectModel
Imports System.Windows.Threading

'MyApplication.Startup　を変更
Partial Public Class Application
    Inherits System.Windows.Application

    Protected Overloads Function OnInitialize(ByVal commandLineArgs As ReadOnlyCollection(Of String)) As Boolean

    End Function

    ''' <summary>
    ''' Beeps, warns that the program can't be started directly, then ends the process with End. The
    ''' Catch also calls End, so the process stops even if the beep or message box throws.
    ''' </summary>
    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs)
        Try

            Beep()
            '最初に起動するフォームは、いらないので消しておくこと
            MessageBox.Show("直接は起動できません。 ", "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End

        Catch ex As Exception

            End

        End Try
    End Sub
    ''' <summary>
    ''' A second launch only beeps; nothing is passed to or changed in the running instance.
    ''' </summary>
    Private Sub MyApplication_StartupNextInstance(sender As Object, e As ApplicationServices.StartupNextInstanceEventArgs)
        '２重起動した時の処理
        Beep()                  '２度呼ばれると解除できるシステムはだめ！！！
    End Sub

    ''' <summary>
    ''' Only a COMException with the ErrorCode below is marked handled, so the dispatcher keeps
    ''' running.
    ''' </summary>
    Private Sub Application_DispatcherUnhandledException(sender As Object, e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException
        Dim comEx As COMException = TryCast(e.Exception, COMException)
        If comEx IsNot Nothing Then
            ' The hex literal has its high bit set, so VB types it as a negative Integer, matching
            ' ErrorCode's type and sign.
            If comEx.ErrorCode = &H800401D0 Then
                e.Handled = True
                Return
            End If
        End If
    End Sub



End Class
