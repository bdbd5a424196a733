' Hosts a selection user control inside a dialog window and exposes its view model, filter rule,
' selected row(s) and ribbon through pass-through properties, so callers configure and read the
' list through the window. On initialization the window takes its icon from the application-wide
' variable object. On load it subscribes to the control's two close events and asks the inner list
' to read its rows. One close event ends the dialog with True and the other with False, which is
' the value ShowDialog returns to the caller.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports H2Classes.WPF.Design

''' <summary>
''' Select_View.xaml の相互作用ロジック
''' </summary>
Partial Public Class Select_View
    '#Region "有名関数"
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    '#End Region
    '*********************************************************************************
    '処理概要:       Viewのデータコンテキストを取得設定する
    '引数:      なし
    '戻り値:   ViewModel
    '
    '*********************************************************************************
    Public Property ViewModel As Select_ViewModel_Base
        Get
            ' Getter and setter both go straight to the hosted control, so a view model set before
            ' the window is shown is the one the list reads in Window_Loaded.
            Return _select_View_UserControl.ViewModel_Data
        End Get
        Set(value As Select_ViewModel_Base)
            _select_View_UserControl.ViewModel_Data = value
        End Set
    End Property

    ''' <summary>
    ''' Passed through unchanged to the hosted control; the window does not interpret the rule
    ''' itself.
    ''' </summary>
    Public Property filterRule() As String
        Get
            Return _select_View_UserControl.filterRule
        End Get
        Set(value As String)
            _select_View_UserControl.filterRule = value
        End Set
    End Property
    ''' <summary>
    ''' Single and multiple selection are separate properties on the hosted control, and this window
    ''' keeps neither value itself.
    ''' </summary>
    Public Property SelectedItem() As Row_Select_Base
        Get
            Return _select_View_UserControl.SelectedItem
        End Get
        Set(value As Row_Select_Base)
            _select_View_UserControl.SelectedItem = value
        End Set
    End Property
    Public Property SelectedItems() As List(Of Row_Select_Base)
        Get
            Return _select_View_UserControl.SelectedItems
        End Get
        Set(value As List(Of Row_Select_Base))
            _select_View_UserControl.SelectedItems = value
        End Set
    End Property
    '*********************************************************************************
    '処理概要:       Viewのリボンコントロールを取得する
    '引数:      なし
    '戻り値:   Ribbon
    '
    '*********************************************************************************
    Public ReadOnly Property Ribbon_Control() As Microsoft.Windows.Controls.Ribbon.Ribbon
        Get
            ' Read-only: callers can reach the hosted ribbon but cannot replace it.
            Return _select_View_UserControl.Ribbon
        End Get
    End Property
    Protected _select_View_UserControl As H2.Select.Select_View_UserControl
    Private _SelectedItems As List(Of Row_Select_Base)
    Public Sub New()
        '********************************************************************************
        ' 処理内容 : コンストラクタ
        '********************************************************************************
        '-------------------------------------------------
        ' コンポーネントの初期化
        '-------------------------------------------------
        InitializeComponent()
    End Sub
    '***********************************************************************************
    '*  機能：ウィンドウ初期化イベントの最初に実行される処理
    '*  引数：なし
    '*  戻値：なし
    '***********************************************************************************
    Private Sub Window_Initialized(sender As Object, e As EventArgs)
        '********************************************************************************
        '共通処理
        ' 処理内容 : Windowアイコン設定
        ' 備考     :
        '********************************************************************************
        Dim _SkResourceManager As New ResourceManager
        ' Any failure here, such as a missing variable object (TryCast gives Nothing) or an
        ' unknown resource name, is caught, and the window keeps its default icon.
        Try
            Dim _i As ImageSource
            Dim _variable As Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
            _i = _SkResourceManager.CreateBitmapSource(_variable.ApplicationIconImageResourceName)
            ' A Nothing result from the resource lookup also leaves the default icon in place.
            If _i IsNot Nothing Then
                Icon = _i
            End If
        Catch ex As Exception

        End Try
    End Sub
    '***********************************************************************************
    '処理概要:   ウィンドウ表示後イベントの最初に実行される処理
    '引数:      なし
    '戻り値:   なし
    '
    '***********************************************************************************
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        '********************************************************************************
        '共通処理
        ' 処理内容 : 画面クローズコントロール便宜
        ' 備考     :
        '********************************************************************************
        RemoveHandler _select_View_UserControl.画面閉じる, AddressOf Me.画面閉じる
        ' Removing before adding keeps exactly one subscription per event even if Loaded fires
        ' more than once, so a single raise runs each handler only once.
        AddHandler _select_View_UserControl.画面閉じる, AddressOf Me.画面閉じる
        RemoveHandler _select_View_UserControl.usercontrolから閉じる, AddressOf Me.usercontrolから閉じる
        AddHandler _select_View_UserControl.usercontrolから閉じる, AddressOf Me.usercontrolから閉じる
        ' The list is read once the window shows: the data view model the caller set lists its rows.
        _select_View_UserControl.Select_View_Base1.getItemsSource()
    End Sub
    Private Sub 画面閉じる()
        ' The handler unsubscribes itself before setting DialogResult, so a later raise of the
        ' same event does not reach a window that is already closing.
        RemoveHandler _select_View_UserControl.画面閉じる, AddressOf Me.画面閉じる
        Me.DialogResult = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs when the hosted list is closed without a choice (閉じる, OK without a row): ShowDialog returns False.
    ''' </summary>
    Private Sub usercontrolから閉じる()
        ' Same self-unsubscribe as in 画面閉じる, done before the False result is set.
        RemoveHandler _select_View_UserControl.usercontrolから閉じる, AddressOf Me.usercontrolから閉じる
        Me.DialogResult = False
        Me.Close()
    End Sub
    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
    End Sub
    '***********************************************************************************
    '処理概要:   ウィンドウフォーカス時、最前面表示解除
    '引数:      なし
    '戻り値:   なし
    '
    '***********************************************************************************
    Private Sub Window_GotFocus(sender As Object, e As RoutedEventArgs)
        '********************************************************************************
        '共通処理
        ' 処理内容 :　最前面表示解除
        ' 備考     :
        '********************************************************************************
        Me.Topmost = False
    End Sub

End Class
