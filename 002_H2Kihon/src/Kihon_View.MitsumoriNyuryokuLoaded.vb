' Runs the estimate-input window's load step and its combo-box and help-pane events. On load it
' updates the orderer name in the title and reads the basic information. It then clears bln自動読込実行中
' and queues an idle-time check: when no orderer is selected, it may explain why
' auto-identification failed and then starts tm_Haccyusya. The drop-down handlers reopen their
' lists, and the SourceUpdated handlers re-wire SelectionChanged. InitializeAsync prepares the
' WebView2 pane and shows the selected orderer's name and memo, logging any failure.
Option Strict Off
Option Explicit On

Imports System.IO
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.Settings
Imports H2Classes.View
Imports H2Classes.Windows
Imports H2Classes.Windows.SpreadGrid
Imports H2Classes.Windows.SpreadGrid.EventProcess
Imports H2Classes.Windows.SpreadGrid.Model
Imports H2Classes.ViewModel
Imports Microsoft.Web.WebView2.Core
Imports SkClasses
Imports SkClasses.WPF.Windows.SpreadGrid
Imports System.Windows

Partial Public Class Kihon_View
    Inherits System.Windows.Window
    Implements System.IDisposable

    ''' <summary>
    ''' メインウィンドウ
    ''' ウインドウが開く直前
    ''' </summary>
    ''' <remarks>InitializeComponentの後</remarks>
    Private Sub d_見積入力_Loaded()
        Update画面上の発注者名表示(False) '見積書タイトルの発注者名表示
        KihonJohoYomikomi(False) '基本情報読込み、インスタンス読込後でなければwarning回避できない
        bln自動読込実行中 = False '発注者自動読込み終了
        ' ApplicationIdle priority defers the lambda until pending UI work such as layout and
        ' binding has run, so SelectedItem reflects the state after loading; the Sleep then blocks
        ' the UI thread for a further 100 ms.
        Me.Dispatcher.BeginInvoke(
            New Action(Sub()
                           System.Threading.Thread.Sleep(100)
                           If Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                               If _bln未確定発注者_自動読込 Then '(黄色選択されていない)発注者自動読込
                                   Dim 確認メッセージ = "発注者を自動で特定できませんでした。発注者を選択してください。"
                                   ' The converter is created only on first need and kept in the
                                   ' field for later calls.
                                   If _pdfconvkihon Is Nothing Then _pdfconvkihon = New H2.PDFConv.KihonDataConverter()
                                   ' Message choice: with an auto-read definition ID, blank basic
                                   ' info gives a fixed text, an empty auto-read orderer asks the
                                   ' converter for its "取得エラー" text, and any other case asks for
                                   ' its "確定エラー" text; without an ID the default text stays.
                                   If Not String.IsNullOrEmpty(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動) Then
                                       If String.IsNullOrWhiteSpace(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報) Then
                                           確認メッセージ = "工事名、単価適用日等の基本情報の読込みができませんでした。" & vbCrLf & "発注者を選択してください。"
                                       ElseIf String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_発注者) Then
                                           確認メッセージ = _pdfconvkihon.GetErrorMessage(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ取得エラー")
                                       Else
                                           確認メッセージ = _pdfconvkihon.GetErrorMessage(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ確定エラー")
                                       End If
                                   End If
                                   ' Covers an empty result from GetErrorMessage with a shorter
                                   ' fixed message.
                                   If String.IsNullOrEmpty(確認メッセージ) Then
                                       確認メッセージ = "発注者を自動で特定できませんでした。"
                                   End If
                                   System.Windows.MessageBox.Show(Me, 確認メッセージ)
                               End If
                               ' The timer starts whenever nothing is selected, even when no
                               ' message was shown.
                               Me.tm_Haccyusya.Start()
                           End If
                           Return
                       End Sub),
            System.Windows.Threading.DispatcherPriority.ApplicationIdle)
    End Sub

    ''' <summary>
    ''' 単価適用日切り替え
    ''' </summary>
    Private Sub ComboBox_単価適用日の表示を含む_DropDownClosed()
        ' Both DropDownClosed and SelectionChanged clear the switching flag, so either event ends
        ' the switch.
        blnComboBox_TankaTekiyoubi切り替え中 = False
    End Sub

    ''' <summary>
    ''' 単価適用日切替え終了
    ''' </summary>
    Private Sub ComboBox_単価適用日の表示を含む_SelectionChanged()
        blnComboBox_TankaTekiyoubi切り替え中 = False
    End Sub

    ''' <summary>
    ''' コンボボックスの切り替え 
    ''' </summary>
    Private Sub Select_View_ComboBox_経費区分_DropDownClosed()
        ' Setting IsDropDownOpen back to True right after closing keeps the list open and shows
        ' the popup message border with it.
        Select_View_ComboBox_経費区分.IsDropDownOpen = True
        Border_PopupMessage.Visibility = Visibility.Visible
    End Sub

    Private Sub Select_View_ComboBox_経費区分_ReOpen()
        Select_View_ComboBox_経費区分.IsDropDownOpen = True
        Border_PopupMessage.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' 一度閉じて再読み込み
    ''' </summary>
    Private Sub Select_View_ComboBox_経費区分_SourceUpdated()
        ' Removing before adding keeps repeated source updates from adding another subscription on
        ' top of an existing one.
        RemoveHandler Select_View_ComboBox_経費区分.SelectionChanged, AddressOf Select_View_ComboBox_経費区分_SelectionChanged
        AddHandler Select_View_ComboBox_経費区分.SelectionChanged, AddressOf Select_View_ComboBox_経費区分_SelectionChanged
    End Sub

    ''' <summary>
    ''' 閉じる瞬間に開く
    ''' </summary>
    Private Sub ComboBox_歩掛年度_DropDownClosed()
        ' Same reopen-on-close behaviour as the expense-category box, without the popup border.
        ComboBox_歩掛年度.IsDropDownOpen = True
    End Sub

    ''' <summary>
    ''' 覆われる部分を開く
    ''' </summary>
    Private Sub ComboBox_歩掛年度_ReOpen()
        ComboBox_歩掛年度.IsDropDownOpen = True
    End Sub

    ''' <summary>
    ''' 一度閉じて再読み込み
    ''' </summary>
    Private Sub ComboBox_歩掛年度_SourceUpdated()
        ' An update to either year source re-wires the handlers of both year combo boxes.
        RemoveHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
        AddHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
        RemoveHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
        AddHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
    End Sub

    Private Sub ComboBox_歩掛年月日_SourceUpdated()
        RemoveHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
        AddHandler ComboBox_歩掛年度.SelectionChanged, AddressOf ComboBox_歩掛年度_SelectionChanged
        RemoveHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
        AddHandler ComboBox_歩掛年月日.SelectionChanged, AddressOf ComboBox_歩掛年月日_SelectionChanged
    End Sub

    Private Async Sub InitializeAsync()
        Try
            ' A WebView2 environment is created only while Source is unset; its user data goes to
            ' a "webview2cache" folder under the temp path.
            If Me.WebBrowser_説明.Source Is Nothing Then
                Dim userDataFolder = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "webview2cache")
                Dim env = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, Nothing)
                Await Me.WebBrowser_説明.EnsureCoreWebView2Async(env)
            End If
            ' If CoreWebView2 is still Nothing, navigation is skipped and the pane keeps its
            ' content.
            If Me.WebBrowser_説明.CoreWebView2 IsNot Nothing Then
                If Me._Kihon_ViewModel.Selected_発注者マスター Is Nothing Then
                    ' An empty string clears the pane when no orderer is selected.
                    Me.WebBrowser_説明.NavigateToString("")
                Else
                    ' The meta tag declares UTF-8 so Japanese text renders; Name and Memo are
                    ' inserted into the markup as they stand.
                    Me.WebBrowser_説明.NavigateToString("<head><meta http-equiv='Content-Type' content='text/html;charset=UTF-8'></head><body style='font-size:13px;margin:5px;line-height:1.5em;'><span style='font-size:16px;font-weight:bold;'>" & Me._Kihon_ViewModel.Selected_発注者マスター.Name & "</span><br />" & Me._Kihon_ViewModel.Selected_発注者マスター.Memo)
                End If
            End If
        Catch ex As Exception
            ' Being Async Sub, the method cannot pass errors to its caller, so each exception is
            ' written as a warning with ID 1 to both the event log and the file log.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
