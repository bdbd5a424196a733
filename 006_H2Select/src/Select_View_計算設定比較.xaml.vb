' Shows a dialog saying a calculation setting was updated, and lets the user pick one of three
' radio options, read back through SelectResult. The message is rebuilt when 計算設定名称 is assigned
' and again at Initialized, so the name can be set before or after showing. Button1 only closes
' the window.
Imports System.Windows
Imports System.Windows.Controls

Public Class Select_View_計算設定比較

    ''' <summary>
    ''' Read once when the window is constructed; it is Nothing when no Global_Variable is stored
    ''' under "variable", which the icon step checks.
    ''' </summary>
    Dim _globalVariable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

    Private _KeisanSetteiMei As String
    Public Property 計算設定名称 As String
        Get
            Return _KeisanSetteiMei
        End Get
        Set(value As String)
            _KeisanSetteiMei = value
            MessageChange()
        End Set
    End Property

    Public ReadOnly Property SelectResult As Integer
        Get
            Dim result As Integer
            ' The first checked button wins, in the order Update, Change, Nochange, giving 0, 1 or
            ' 2; with none checked the result is -1.
            Select Case True
                Case RadioButton_Update.IsChecked
                    result = 0
                Case RadioButton_Change.IsChecked
                    result = 1
                Case RadioButton_Nochange.IsChecked
                    result = 2
                Case Else
                    result = -1
            End Select
            Return result
        End Get
    End Property

    Private Sub Select_View_計算設定比較_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim resourceManager As New H2Classes.WPF.Design.ResourceManager
        Try
            If _globalVariable IsNot Nothing Then
                Dim ImageSource = resourceManager.CreateBitmapSource(_globalVariable.ApplicationIconImageResourceName)
                If ImageSource IsNot Nothing Then
                    Me.Icon = ImageSource
                End If
            End If
        Catch ex As Exception
            '例外が発生してもicon設定しないだけで、継続します。
        End Try

        MessageChange()
    End Sub

    Private Sub MessageChange()
        Dim message As String
        If String.IsNullOrWhiteSpace(_KeisanSetteiMei) Then
            message = "計算設定が更新されています。"
        Else
            message = $"計算設定「{_KeisanSetteiMei}」が更新されています。"
        End If
        TextBlock_Message1.Text = message
    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
