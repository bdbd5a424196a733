' Warning dialog whose only handler closes the window when OK is clicked, returning control to the
' caller.
Option Explicit On
Option Strict On

Imports System.Windows

''' <summary>
''' Kihon_View_YomikomiWarningMessageBox.xaml の相互作用ロジック
''' </summary>
Public Class Kihon_View_YomikomiWarningMessageBox
    Inherits Window

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        Close()
    End Sub

End Class
