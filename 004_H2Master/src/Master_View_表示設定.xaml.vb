''' <summary>
''' 表示設定: the display settings of Master_ViewModel_表示設定 (getItemsSource) as a check list;
''' OK builds the setting string from the checked rows (Update設定文字列) into the view model's
''' 設定文字列 and closes with True.
''' </summary>
Partial Public Class Master_View_表示設定
    Inherits Window

    Public Property ViewModel As Master_ViewModel_表示設定

    Public Sub New()
        Me.New(New Master_ViewModel_表示設定)
    End Sub

    Public Sub New(ByVal vm As Master_ViewModel_表示設定)
        InitializeComponent()
        ViewModel = vm
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If ViewModel.getItemsSource() Then
            ListBox_表示設定.ItemsSource = ViewModel._lst表示設定
        Else
            Close()
        End If
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        ViewModel.Update設定文字列()
        DialogResult = True
    End Sub
End Class
