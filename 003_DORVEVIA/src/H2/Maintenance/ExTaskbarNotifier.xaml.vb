' Taskbar notification popup whose title comes from ct_Renkei.system_name when it is constructed;
' a mouse-up on its grid collapses the popup and then raises TaskbarNotifier_MouseUp for
' subscribers.
Imports WPFTaskbarNotifier
Imports H2.Maintenance

Namespace H2.Maintenance
Public Class ExTaskbarNotifier
    Inherits TaskbarNotifier

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.TextBlock_Title.Text = renkei.system_name()

    End Sub
    '表示されたメニュー → プロパティ(Properties) → イベント(Event)
    'マニュアル [イベント]をクリックし→[選択]から"MouseUp"を選択してください

    Dim renkei As New ct_Renkei
    Private Sub Grid_PreviewMouseUp(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        Me.Visibility = System.Windows.Visibility.Collapsed
        RaiseEvent TaskbarNotifier_MouseUp()
    End Sub

    Friend Event TaskbarNotifier_MouseUp()
End Class
End Namespace
