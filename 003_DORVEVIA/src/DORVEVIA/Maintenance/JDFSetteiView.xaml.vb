' A settings dialog for JDF data that creates a JDFdataViewModels in its constructor and binds it
' as DataContext. OK sets IsOK and closes, and the Closing handler then saves through
' SaveJDFSettei only when ctpdatvarPath is not blank; otherwise it cancels the close. Two browse
' buttons open file dialogs and write the chosen path back into the view model's LABEL or
' ctpdatvarPath. Callers can read IsOK after the window closes.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Namespace DORVEVIA.Maintenance
Public Class JDFSetteiView
    Inherits Window

    ''' <summary>
    ''' This is reset to False on Loaded. It is True after closing only when the OK path passed the
    ''' check and reached SaveJDFSettei.
    ''' </summary>
    Property IsOK As Boolean

    Property JDFdataViewModel As JDFdataViewModels

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click

        ' This must be set before Close so that the Closing handler runs the path check. The
        ' settings are saved only after that check passes.
        IsOK = True

        Me.Close()

    End Sub
    Private Sub JDFSetteiView_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Only a close after OK is checked. A cancelled close resets IsOK, so a later Cancel
        ' closes without the path check.
        If IsOK Then
            '2024.03.06追加 チェックとる
            If String.IsNullOrWhiteSpace(JDFdataViewModel.ctpdatvarPath) Then
                MessageBox.Show("ctdatvar.txtファイルのパスを指定してください。")
                e.Cancel = True
                IsOK = False
            Else
                JDFdataViewModel.SaveJDFSettei()
            End If
        End If
    End Sub

    Private Sub Window1_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        ' Closing through Cancel or the title bar therefore skips the save.
        IsOK = False

    End Sub


    ' Default JDF settings view
    Public Sub New()

        InitializeComponent()

        JDFdataViewModel = New JDFdataViewModels
        ' The browse handlers get this same instance back through TryCast on DataContext.
        Me.DataContext = JDFdataViewModel
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click

        Using ofd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            ofd.Filter = "TDMakerファイル(*.tdd)|*.tdd|(*.prn)|*.prn"
            Dim vm As JDFdataViewModels = TryCast(Me.DataContext, JDFdataViewModels)
            ' The dialog is pre-filled with the current LABEL.
            ofd.FileName = vm.JDFdataSettei.LABEL
            If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim filePath As String = ofd.FileName
                vm.JDFdataSettei.LABEL = ofd.FileName
            End If
        End Using
    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        Using ofd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            ofd.Filter = "Txtファイル(*.txt)|*.txt"
            Dim vm As JDFdataViewModels = TryCast(Me.DataContext, JDFdataViewModels)
            If Not String.IsNullOrWhiteSpace(vm.ctpdatvarPath) Then
                If File.Exists(vm.ctpdatvarPath) Then
                    ofd.FileName = vm.ctpdatvarPath
                ElseIf Directory.Exists(Path.GetDirectoryName(vm.ctpdatvarPath)) Then
                    ofd.InitialDirectory = Path.GetDirectoryName(vm.ctpdatvarPath)
                End If
            End If

            If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' A cancelled dialog leaves the previous path unchanged.
                vm.ctpdatvarPath = ofd.FileName
            End If
        End Using
    End Sub
End Class
End Namespace
