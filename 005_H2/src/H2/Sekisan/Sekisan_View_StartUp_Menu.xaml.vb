' Startup menu dialog that shows a Program_Kubu-specific header image and four image buttons and
' reports the choice through DialogResult. The shared log, settings and protection objects are
' read from Application.Current.Properties when the instance is created. Initialized loads every
' bitmap from one ResourceManager, with keys built from the same Program_Kubu suffix. If any load
' fails, IsEnabled is cleared and ContentRendered closes the window. The close button yields
' False, while the Sekisan, Mainte and MyPage buttons all yield True, so DialogResult alone tells
' the caller only that one of those three was chosen, not which.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Namespace H2.Sekisan
Public Class Sekisan_View_StartUp_Menu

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
            ' A failed InitializeComponent is logged at Warning level to all three logs and
            ' swallowed, so the menu is still created and may appear with its named controls
            ' unset.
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
            ' IsEnabled acts as the error flag cleared by Window_Initialized's catch, so a menu
            ' whose images failed closes on first render. Because DialogResult is never set on
            ' this path, ShowDialog reports False, the same as the close button.
            If IsEnabled = False Then Me.Close()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| GOTFOCUS
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_GotFocus(sender As Object, e As RoutedEventArgs)
        Try
            ' GotFocus is a routed event that bubbles up from child elements, so the first focus
            ' anywhere in the menu, a button included, drops Topmost and lets other windows come
            ' in front of it.
            Topmost = False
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
            ' Each key is a fixed prefix plus Program_Kubu's text: with a value whose ToString is
            ' "2", the keys are StartUp_Menu_2, Sekisan_2, Mainte_2, MyPage_2 and Close_2. A
            ' Nothing _Global_Variable, which TryCast gives for an absent or differently typed
            ' property, throws here into the catch.
            Dim Img As BitmapSource = ListViewDef.CreateBitmapSource("StartUp_Menu_" & _Global_Variable.Program_Kubu.ToString)

            Image1.Source = Img

            ' Button faces are ImageBrush backgrounds from the same ResourceManager. If one load
            ' throws, the assignments after it are skipped, so the buttons that follow keep their
            ' default background.
            Button_Sekisan.Background() = New ImageBrush(ListViewDef.CreateBitmapSource("Sekisan_" & _Global_Variable.Program_Kubu.ToString))

            Button_Mainte.Background() = New ImageBrush(ListViewDef.CreateBitmapSource("Mainte_" & _Global_Variable.Program_Kubu.ToString))

            Button_MyPage.Background() = New ImageBrush(ListViewDef.CreateBitmapSource("MyPage_" & _Global_Variable.Program_Kubu.ToString))

            Button_Close.Background() = New ImageBrush(ListViewDef.CreateBitmapSource("Close_" & _Global_Variable.Program_Kubu.ToString))

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
            ' Clearing IsEnabled disables the buttons and also tells Window_ContentRendered to
            ' close the menu.
            Me.IsEnabled = False
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| LOADED
    '+--------------------------------------------------------------------------------------------
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

    '+--------------------------------------------------------------------------------------------
    '| CLOSEボタン
    '+--------------------------------------------------------------------------------------------
    Private Sub Button_Close_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' WPF allows DialogResult to be set only on a window shown through ShowDialog.
            ' Otherwise it raises InvalidOperationException, which the catch logs, and the Close
            ' call is skipped.
            Me.DialogResult = False
            Me.Close()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| 積算システムボタンイベント
    '+--------------------------------------------------------------------------------------------
    Private Sub Button_Sekisan_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' This returns True, as the Mainte and MyPage buttons do, so the caller cannot tell
            ' these three apart by DialogResult.
            Me.DialogResult = True
            Me.Close()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            _myMessagelog.Show(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| メンテナンスボタンイベント
    '+--------------------------------------------------------------------------------------------
    Private Sub Button_Mainte_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' This gives the same True result as the Sekisan button.
            Me.DialogResult = True
            Me.Close()
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            ' This catch writes only to the event and file logs and shows no message.
            _myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    '+--------------------------------------------------------------------------------------------
    '| マイページボタンイベント
    '+--------------------------------------------------------------------------------------------
    Private Sub Button_MyPage_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' This gives the same True result as the Sekisan and Mainte buttons.
            Me.DialogResult = True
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
