' Window code-behind whose two buttons both just close the window; creating it reads shared event
' and file loggers from the application property bag.
Imports System.Windows
Imports SkClasses.Common.SkLog

Public Class Kihon_View_Sonota_SanshoData
  ''' <summary>
  ''' TryCast gives Nothing, not an exception, when the key is absent or holds another type.
  ''' </summary>
  Dim myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
  Dim myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)

  Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
    Try

      Me.Close()

    Catch ex As Exception

    End Try
  End Sub

  Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
    Try

      Me.Close()

    Catch ex As Exception

    End Try
  End Sub

  Private Sub ListBox1_Loaded(sender As Object, e As RoutedEventArgs) Handles ListBox1.Loaded

  End Sub
End Class
