' Provides a hidden start-up window that hands control to Sekisan_ViewModel once it has rendered.
' Window_Loaded collapses the window. Window_ContentRendered then closes the splash screen held in
' application properties and runs the view model's Main_Next menu flow, or closes the window if
' loading failed. The window and the view model use logger and global objects read from
' Application.Current.Properties, so those entries must exist before the window is constructed.
' Each handler catches every exception and reports its message to the event, file and message logs
' as a Warning with CT_EVENTID.
Option Strict Off
Imports SkClasses.Common.SkLog
Imports H2.Sekisan

#Region "参照"
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel

#End Region
Imports System.Windows.Xps

Namespace H2.Sekisan
Public Class Sekisan_View
#Region "デフォルトプロパティ群"
    ''' <summary>
    ''' These are read once, when the instance is created. If a key is missing the field is Nothing,
    ''' and the first logging call in a Catch block would then throw itself.
    ''' </summary>
    Private _myEventlog As SKEventLog = System.Windows.Application.Current.Properties("eventlog")
    Private _myFilelog As SKFileLog = System.Windows.Application.Current.Properties("filelog")
    Private _myMessagelog As SKMessageLog = System.Windows.Application.Current.Properties("messagelog")
    Private _Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = System.Windows.Application.Current.Properties("protect")
    Private _Global_Variable As H2Classes.Model.Global_Variable = System.Windows.Application.Current.Properties("variable")

#End Region

    Public Sub New()
        ' この呼び出しは、デザイナで必要です。
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Constructor failures are reported but not rethrown, so the caller still receives the
            ' window object.
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
        End Try
    End Sub

    Private Sub Window_ContentRendered(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'SplashScreenを閉じる
            CType(System.Windows.Application.Current.Properties("SplashScreen"), Sekisan_View_SplashScreen).Close()
            ' IsEnabled is False only when Window_Loaded caught an exception. In that case the
            ' menu flow is skipped and this hidden window closes.
            If Not Me.IsEnabled Then
                Me.Close()
            Else
                'メニュー選択画面を開く
                Dim viewModelhost As New Sekisan_ViewModel
                ' Main_Next shows the start-up menu modally and ends the process if the menu is
                ' not confirmed.
                viewModelhost.Main_Next()
            End If
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
        End Try
    End Sub
    Private Sub Window_Initialized(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
        End Try
    End Sub

    ''' <summary>
    ''' Collapsing keeps this host window out of sight while the dialogs it starts take over.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            'ウインドウを非表示にする
            Me.Visibility = Windows.Visibility.Collapsed
        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            ' Records the failure for Window_ContentRendered, which checks IsEnabled before
            ' starting the menu flow.
            Me.IsEnabled = False
        End Try
    End Sub

#Region "閉じる"
#End Region
#Region "積算"
    ''' <summary>
    ''' Runs the selection-and-open flow once. The view model's Sekisan returns its own Boolean,
    ''' which is not examined here, so True only means no exception escaped. False comes only when
    ''' creating or calling the view model throws.
    ''' </summary>
    Public Function Sekisan() As Boolean
        Try
            'ViewModelのインスタンスを生成
            Dim viewmodel As New Sekisan_ViewModel
            'ViewModelの処理を実行
            viewmodel.Sekisan()
            Return True

        Catch ex As Exception
            _myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            _myMessagelog.Show(ex.Message, System.Diagnostics.EventLogEntryType.Warning, H2Classes.Model.Global_Const.CT_EVENTID)
            Return False
        End Try
    End Function


#End Region

End Class
End Namespace
