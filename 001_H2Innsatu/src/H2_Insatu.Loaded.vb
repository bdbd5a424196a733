' Runs the window's startup when it is loaded. It calls パブリック変数初期化, then reads the "モード" entry of
' _dic定数 to decide between disabling the window and calling kaishi, and picks the ribbon and tab
' layout for that mode. It then posts two dispatcher jobs: one drains pending Win32 messages at
' idle and may start tm_帳票パターンコンボ, the other retries reading the display scale into the shared
' gdbl拡大率. Errors raised in the handler itself are shown, logged to both logs, and leave the scale
' at 1.0.
Option Strict Off

Imports Microsoft.VisualBasic.ApplicationServices.ApplicationBase
Imports Microsoft.VisualBasic
Imports H2Classes
Imports System.Windows.Interop
Imports System.Collections.Generic
Imports GrapeCity.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.BarCode.Internal
Imports System.Runtime.CompilerServices

Partial Public Class H2_Insatu
    Inherits System.Windows.Window




#Region "Win API宣言"
    ''' <summary>
    ''' Values match the Win32 PeekMessage flags: PM_NOREMOVE is 0 and PM_REMOVE takes 1 by implicit
    ''' numbering, so each peeked message is taken off the queue.
    ''' </summary>
    Private Enum PeekMsgOption As Integer
        PM_NOREMOVE = 0
        PM_REMOVE
    End Enum
#End Region


    Private Sub H2_Insatu_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        Me.Topmost = False
        Call パブリック変数初期化()

        Try
            Dim _dicSonota As SkClasses.Common.Dictionary
            _dicSonota = New SkClasses.Common.Dictionary

            ' In "起動" mode kaishi is skipped, _intClose becomes 1 and the whole window is
            ' disabled; in any other mode the scale is set to -1 before kaishi and later
            ' overwritten by the retry job.
            If _dicSonota.ValueGet(Me._dic定数, "モード", "") = "起動" Then
                Me._intClose = 1
                System.Windows.MessageBox.Show("load 9999")
                Me.IsEnabled = False
            Else
                H2_Insatu.gdbl拡大率 = -1.0#

                kaishi()

            End If

            ' "コードの付替" mode opens index 1 of the ribbon and tab control and hides both ribbon
            ' tabs; every other mode opens index 0 and shows them.
            If _dicSonota.ValueGet(Me._dic定数, "モード", "") = "コードの付替" Then
                Me.Ribbon.SelectedIndex = 1
                Me.TabControl0.SelectedIndex = 1
                Me.RibbonTab_Home.Visibility = Visibility.Collapsed
                Me.RibbonTab_CodeTikan.Visibility = Visibility.Collapsed
            Else
                Me.Ribbon.SelectedIndex = 0
                Me.TabControl0.SelectedIndex = 0
                Me.RibbonTab_Home.Visibility = Visibility.Visible
                Me.RibbonTab_CodeTikan.Visibility = Visibility.Visible
            End If

            Dim SF As SkClasses.Common.SkFile.SkFile = New SkClasses.Common.SkFile.SkFile()
            ' ApplicationIdle priority delays this until layout and higher-priority work finish.
            ' The loop empties the queue, but only paint, left-button-up and mouse-leave messages
            ' are dispatched; all others are dropped.
            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                     Dim msg As MSG
                                                     While PeekMessage(msg, 0, 0, 0, PeekMsgOption.PM_REMOVE)
                                                         If msg.message = WM_PAINT OrElse msg.message = WM_LBUTTONUP OrElse msg.message = WM_MOUSELEAVE Then
                                                             DispatchMessage(msg)
                                                         End If
                                                     End While
                                                     ' The timer starts only when the checkbox is checked
                                                     ' and the mode is not "コードの付替"; _intKaishiF is
                                                     ' cleared either way.
                                                     If Me.CheckBox_CyohyoPSentaku.IsChecked And _dicSonota.ValueGet(Me._dic定数, "モード", "") <> "コードの付替" Then
                                                         Me.tm_帳票パターンコンボ.Start()
                                                     End If
                                                     Me._intKaishiF = 0
                                                 End Sub), System.Windows.Threading.DispatcherPriority.ApplicationIdle)


            If Me.Visibility = Visibility.Visible Then
                Me.Dispatcher.BeginInvoke(Async Sub()

                                              ' Up to five reads. Any nonzero value ends the job
                                              ' at once. A zero on attempts 1 to 4 logs a warning
                                              ' and waits 200 ms; a zero on the fifth skips the
                                              ' wait. So the scale falls back to 1 after at most
                                              ' 800 ms.
                                              For i = 0 To 4


                                                  H2_Insatu.gdbl拡大率 = Me.Getディスプレイ拡大率()

                                                  If H2_Insatu.gdbl拡大率 = 0 Then

                                                      If i >= 4 Then
                                                          Continue For
                                                      End If
                                                      Me.myFilelog.Append(String.Format("ディスプレイ拡大率を取得できませんでした。リトライします。回数={0}。{1}", i + 1, Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff")), System.Diagnostics.EventLogEntryType.Warning, 0)
                                                      ' ここにスリープなど入れて、何秒か待ってから再取得する
                                                      Await Task.Delay(200)
                                                      Continue For
                                                  Else
                                                      Exit Sub
                                                  End If
                                              Next i
                                              H2_Insatu.gdbl拡大率 = 1
                                              Me.myFilelog.Append("ディスプレイ拡大率を取得できませんでした。拡大率を1.0にします。", System.Diagnostics.EventLogEntryType.Warning, 0)

                                          End Sub)


            End If

            ' Leaving here still runs Finally, so the cursor is reset on success and on error.
            Exit Sub

        Catch ex As Exception
            ' Exceptions thrown later inside the dispatcher jobs are not caught here, because they
            ' run after this handler has returned.
            gdbl拡大率 = 1.0

            System.Windows.MessageBox.Show(ex.Message)

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.AppendWithException(ex, True, EventLogEntryType.Warning, 1)
            Exit Sub

        Finally
            Me.Cursor = System.Windows.Input.Cursors.Arrow

        End Try

    End Sub

#Region "—————————通知ログファイル作成エラーー——————————"

    Public Delegate Sub MyDelegate()


#End Region

End Class
