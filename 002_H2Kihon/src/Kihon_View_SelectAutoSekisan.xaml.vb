Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Kihon_View_SelectAutoSekisan.xaml の相互作用ロジック
''' </summary>
Partial Public Class Kihon_View_SelectAutoSekisan

    ''' <summary>
    ''' Holds the user's choice and is read through AutoSekisan after the window closes. It starts
    ''' False, and only the auto-read button sets it to True.
    ''' </summary>
    Private _AutoSekisan As Boolean

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _AutoSekisan = False

        Me.WindowStartupLocation = WindowStartupLocation.CenterOwner
        ' Reads the shared settings object stored in the application-wide Properties under the key
        ' "variable". TryCast gives Nothing if that entry is absent or is another type.
        Dim vari As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

        ' 背景色設定
        Dim colorBrush As Media.SolidColorBrush = DirectCast(Me.TryFindResource("MainBackGroudColor"), Media.SolidColorBrush)
        ' TryFindResource gives Nothing when the resource is missing, and then the background
        ' colour is left as it is. Otherwise the found brush's Color is set from the colour string
        ' held in vari.
        If colorBrush IsNot Nothing Then
            colorBrush.Color = CType(Media.ColorConverter.ConvertFromString(vari.BackgroundColor_WindowBase), Media.Color)
        End If

        ' ラベル
        Title = "自動読込の選択"
        ' The button label and the guide text are set here in code.
        Button_AutoSekisan.Content = "自動読込"

        TextBox_Guid.Text = "「自動読込」ボタンを選択すると発注図書ファイルを指定することで、工事名などの基本情報の自動読込による入力支援・経費条件の自動読込による入力支援・直工明細の自動読込を連続で処理実行します。" &
            vbCrLf & "「自動読込」による入力支援を利用しない場合は「基本入力」ボタンを選択してください。"

    End Sub

    ''' <summary>
    ''' The result is set to True before the warning dialog is shown. Any exception raised while
    ''' showing that dialog is swallowed, so the choice still stands and the window still closes.
    ''' </summary>
    Private Sub Button_AutoSekisan_Click(sender As Object, e As RoutedEventArgs) Handles Button_AutoSekisan.Click

        _AutoSekisan = True

        Try
            ' Disabling the other button stops a second choice from being made while the warning
            ' dialog is open.
            Button_Normal.IsEnabled = False
            ' The dialog is owned by this window, and ShowDialog blocks until the dialog is
            ' closed.
            Dim View = New Kihon_View_YomikomiWarningMessageBox With {.Owner = Me}
            View.ShowDialog()
        Catch ex As Exception
        End Try

        Me.Close()

    End Sub


    ''' <summary>
    ''' The plain-input path sets the result to False, disables the other button and closes the
    ''' window with no further dialog.
    ''' </summary>
    Private Sub Button_Normal_Click(sender As Object, e As RoutedEventArgs) Handles Button_Normal.Click

        _AutoSekisan = False

        Button_AutoSekisan.IsEnabled = False

        Me.Close()


    End Sub

    ''' <summary>
    ''' 自動積算(自動読込) 選択されたときTrue
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property AutoSekisan As Boolean
        Get
            Return _AutoSekisan
        End Get
    End Property

    Private Sub Kihon_View_SelectAutoSekisan_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Topmost is reset whenever the window is activated or receives focus, so any topmost
        ' setting lasts only until then.
        Me.Topmost = False

    End Sub


    Private Sub Kihon_View_SelectAutoSekisan_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        Me.Topmost = False
    End Sub

    ''' <summary>
    ''' This is a Windows Forms timer, so it ticks on the UI thread through the message loop. Its
    ''' default interval is 100 ms.
    ''' </summary>
    Private WithEvents timer1 As New System.Windows.Forms.Timer

    Private Sub timer1_tick() Handles timer1.Tick
        Try
            ' This single tick undoes the one-pixel growth from IsVisibleChanged and then stops
            ' the timer. Each showing therefore resizes the window and restores it, for no net
            ' change in height.
            Me.Height -= 1
            timer1.Stop()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Kihon_View_SelectAutoSekisan_IsVisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        ' This handler runs on every visibility change, but it acts only when the window becomes
        ' visible.
        If Me.Visibility = Visibility.Visible Then
            Me.Height += 1
            timer1.Start()
        End If

    End Sub

    Private Sub Kihon_View_SelectAutoSekisan_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

End Class
