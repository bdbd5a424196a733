' Shows a timed splash window with an image chosen by Program_Kubu, the protected user's name and
' a product ID line, then closes itself five seconds after loading. The shared objects are read
' from Application.Current.Properties when the instance is created. Initialized fills the
' controls, Loaded starts a DispatcherTimer whose tick closes the window, and ContentRendered
' closes it early when either earlier step failed. IsEnabled serves as the shared failure flag:
' the catch blocks of Initialized and Loaded clear it, and ContentRendered checks it.
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Threading
Namespace H2.Sekisan
Public Class Sekisan_View_SplashScreen

#Region "セクション"

    '# ------------------------------------------------------------------------------------------------------------------------------------------
    '
    '     クラス変数定義
    '
    '# ------------------------------------------------------------------------------------------------------------------------------------------

    '** COM+ イベントログクラス
    Private _myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)

    '** ファイルログクラス
    Private _myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)

    '** メッセージログクラス
    Private _myMessagelog As SkClasses.Common.SkLog.SKMessageLog = TryCast(Application.Current.Properties("messagelog"), SkClasses.Common.SkLog.SKMessageLog)

    '** H2クラス用データクラス
    Private _Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)

    '** プロテクトクラス
    Private _Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)

    '** 画面表示クローズタイマー
    Private _Window_Close_Timer As DispatcherTimer

#End Region

#Region "コンストラクタ"

    '# ------------------------------------------------------------------------------------------------------------------------------------------
    '
    '     コンストラクタ
    '
    '# ------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        Try
            InitializeComponent()
        Catch ex As Exception
            ' InitializeComponent failures are logged at Warning level to the event log, file log
            ' and message log and then swallowed, so the caller still gets an instance whose named
            ' controls may be unset.
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try

    End Sub



#End Region

#Region "画面イベント"

    '+--------------------------------------------------------------------------------------------
    '| CONTENTRENDERED
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_ContentRendered(sender As Object, e As EventArgs)

        Try
            ' IsEnabled doubles as an error flag, cleared by the catch blocks of
            ' Window_Initialized and Window_Loaded, so a splash whose setup failed closes on first
            ' render instead of waiting for the timer.
            If IsEnabled = False Then Me.Close()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| INITIALIZED
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_Initialized(sender As Object, e As EventArgs)

        Try
            ' 画面表示定義読込
            Dim ListViewDef As New ResourceManager
            ' The resource key is the fixed prefix plus Program_Kubu's text, so a value whose
            ' ToString is "3" asks for "SplashScreen_3". TryCast yields Nothing when the property
            ' is absent or of another type, and a Nothing _Global_Variable throws here into the
            ' catch below.
            Dim img As BitmapSource = ListViewDef.CreateBitmapSource("SplashScreen_" & _Global_Variable.Program_Kubu.ToString)

            Me.Image1.Source = img

            Me.TextBlock1.Text = _Gloval_Protect.User_Name

            ' The label is the half-width katakana prefix, a space, then the ID's text, so an ID
            ' of 1234 shows the prefix followed by 1234.
            Me.TextBlock2.Text = "ﾌﾟﾛﾀﾞｸﾄID " & _Gloval_Protect.User_ID.ToString

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
            ' Clearing IsEnabled marks the failure so Window_ContentRendered closes the splash at
            ' once.
            Me.IsEnabled = False
        End Try

    End Sub

    '+--------------------------------------------------------------------------------------------
    '| LOADED
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        Try
            ' A DispatcherTimer built on the UI thread uses that thread's dispatcher, so Tick runs
            ' on the UI thread and may close the window directly.
            _Window_Close_Timer = New DispatcherTimer(DispatcherPriority.Normal)
            ' 経過時間インスタンスの生成間隔を設定する
            _Window_Close_Timer.Interval = New TimeSpan(0, 0, 5)
            AddHandler _Window_Close_Timer.Tick, AddressOf Window_Close_Timer_Tick
            ' Counting starts here, so the five-second interval (hours 0, minutes 0, seconds 5)
            ' runs from Loaded, not from construction.
            _Window_Close_Timer.Start()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
            ' Without a running timer nothing would close the splash, so the failure flag is set
            ' for Window_ContentRendered to close it instead.
            Me.IsEnabled = False
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| 時間がきたので終了
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_Close_Timer_Tick(sender As Object, e As EventArgs)

        Try

            ' Stopping first makes the timer one-shot, since a DispatcherTimer otherwise keeps
            ' raising Tick every Interval.
            _Window_Close_Timer.Stop()

            Me.Close()

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try

    End Sub

#End Region

End Class
End Namespace
