Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports skClasses.WPF.Gakusyu

''' <summary>
''' The members of the search / selection panel that its callers use and no piece of the first commit holds:
''' construction, the settings the variants and hosts set (_WindowTitle, _マスター区分, 画面モード, _dicPrm,
''' the search keywords), the selection results (SelectedItem(s), SelectedButton), the two close events, the
''' grid helpers and the handlers its markup wires. Written from the variants (Select_View_UserControl.xaml.vb,
''' Select_View_UserControl_Controller.vb), the hosts (Select_View, Select_View_Dummy) and 005's VB6_Kihon.
''' </summary>
Partial Public Class Select_View_UserControl

#Region "ログ・共通"
    Protected myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Protected myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Protected myMessagelog As SKMessageLog = TryCast(Application.Current.Properties("messagelog"), SKMessageLog)
    Protected Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)

    Private _GakusyuPath As String
    Private _ConfigSource As IEnumerable(Of ControlPropertyConfig)
    Private _defultConfigSource As List(Of ControlPropertyConfig)
    Private _lstAutoCompleteText As New List(Of String)
    Private _ContextMenu As ContextMenu
    ''' <summary>The client's hierarchy priority of the parameter center, as read (setLabel_検索優先階層).</summary>
    Protected _ユーザー階層優先順_パラメータセンター_元 As String
#End Region

#Region "設定"
    Public _WindowTitle As String = ""
    ''' <summary>The master category searched (D 基礎単価, B 単価表, H 損料単価, J 機械運転).</summary>
    Public _マスター区分 As String = ""
    ''' <summary>The spreadsheet letter of the ポイント column (the priority the original order follows).</summary>
    Public _優先度列アルファベット文字 As String = ""
    Public 画面モード As String = ""
    ''' <summary>How often the panel was shown (1 at the first showing).</summary>
    Public _画面起動回数 As Integer = 0
    Public _dicPrm As Dictionary(Of String, Object)
    ''' <summary>The caller's 画面モード (which buttons the dialog offers).</summary>
    Public ボタンモード As String = ""
    Public 検索キーワード_名称のみ As String = ""

    Public Property 検索キーワード_規格のみ As String
        Get
            Return TextBox_検索キーワード_規格のみ.Text
        End Get
        Set(value As String)
            TextBox_検索キーワード_規格のみ.Text = value
        End Set
    End Property
    Public Property 検索キーワード_名称規格_入力文字列 As String
        Get
            Return TextBox_検索キーワード_名称規格_入力文字列.Text
        End Get
        Set(value As String)
            TextBox_検索キーワード_名称規格_入力文字列.Text = value
        End Set
    End Property
    Public Property 検索キーワード_単位 As String
        Get
            Return ComboBox_単位.Text
        End Get
        Set(value As String)
            ComboBox_単位.Text = value
        End Set
    End Property
    Public Property 検索キーワード_コード As String
        Get
            Return TextBox_コード.Text
        End Get
        Set(value As String)
            TextBox_コード.Text = value
        End Set
    End Property

    Private _Select_ViewModel_Kensaku_Controller1 As Select_ViewModel_Kensaku_Controller
    ''' <summary>The search controller, shared with the inner Select_View_Base.</summary>
    Public Property Select_ViewModel_Kensaku_Controller1 As Select_ViewModel_Kensaku_Controller
        Get
            Return _Select_ViewModel_Kensaku_Controller1
        End Get
        Set(value As Select_ViewModel_Kensaku_Controller)
            _Select_ViewModel_Kensaku_Controller1 = value
            Select_View_Base1.Select_ViewModel_Kensaku_Controller1 = value
        End Set
    End Property

    ''' <summary>The data view model listed in the panel (the inner Select_View_Base's).</summary>
    Public Property ViewModel_Data As Select_ViewModel_Base
        Get
            Return Select_View_Base1.ViewModel_Data
        End Get
        Set(value As Select_ViewModel_Base)
            Select_View_Base1.ViewModel_Data = value
        End Set
    End Property

    Public Property Meisai_SelectionPolicy As SelectionPolicy
        Get
            Return Select_View_Base1.GcSpreadGrid_Meisai.SelectionPolicy
        End Get
        Set(value As SelectionPolicy)
            Select_View_Base1.GcSpreadGrid_Meisai.SelectionPolicy = value
        End Set
    End Property

    Public Property filterRule As String
        Get
            Return Select_View_Base1.filterRule
        End Get
        Set(value As String)
            Select_View_Base1.filterRule = value
        End Set
    End Property
#End Region

#Region "選択結果"
    ''' <summary>The confirmed row; before a confirmation, the row selected in the inner Select_View_Base.</summary>
    Public Property SelectedItem As Row_Select_Base
        Get
            If _SelectedItem IsNot Nothing Then Return _SelectedItem
            Return Select_View_Base1.SelectedItem
        End Get
        Set(value As Row_Select_Base)
            Select_View_Base1.SelectedItem = value
        End Set
    End Property
    Private _SelectedItem As Row_Select_Base
    ''' <summary>The rows chosen when the panel was confirmed; Nothing until then.</summary>
    Public Property SelectedItems As List(Of Row_Select_Base)
    ''' <summary>The button that confirmed the panel (OK, 確定, 明細, 階層を検索); "" when it was closed.</summary>
    Public Property SelectedButton As String = ""
#End Region

#Region "イベント"
    ''' <summary>The panel was confirmed: the host closes with DialogResult True.</summary>
    Public Event 画面閉じる As 画面閉じるEventHandler
    ''' <summary>The panel was closed without a choice.</summary>
    Public Event usercontrolから閉じる As usercontrolから閉じるEventHandler
#End Region

    Public Sub New()
        InitializeComponent()
        ' Confirming a row (double-click, Enter) and the grid's filter buttons reach the panel; the 設計書
        ' variant attaches ConfirmValue once more itself, which only confirms the same row again.
        AddHandler Select_View_Base1.ConfirmValue, AddressOf ConfirmValue
        AddHandler Select_View_Base1.GcSpreadGrid_Meisai.MouseDoubleClick, AddressOf Select_View_Base1.ExGcSpreadGrid1_MouseDoubleClick
        Select_View_Base1.GcSpreadGrid_Meisai.AddHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf CheckFilter))
    End Sub

#Region "列"
    ''' <summary>
    ''' Adds a result column bound to property strBinding of the rows, headed strHeader, width dblWidth (0 hides
    ''' it) and, for a number format such as "#,###.###", shown in that format. The user can filter the rows by
    ''' it (the filter button of its header; フィルタ解除 clears the filters).
    ''' </summary>
    Public Sub AddColmn(ByVal strHeader As String, ByVal strBinding As String, ByVal dblWidth As Double, ByVal strFormat As String)
        Dim grid = Select_View_Base1.GcSpreadGrid_Meisai
        grid.Columns.Add(1)
        Dim col As Column = grid.Columns(grid.Columns.Count - 1)
        col.Name = strHeader
        col.Header = strHeader
        col.DataField = New BindingDataField(New Data.Binding(strBinding) With {.Mode = Data.BindingMode.OneWay})
        col.CanUserFilter = True
        If dblWidth <= 0 Then
            col.IsVisible = False
        Else
            col.Width = dblWidth
        End If
        If Not String.IsNullOrEmpty(strFormat) Then
            col.CellType = New GeneralCellType With {.FormatString = strFormat}
        End If
    End Sub
#End Region

#Region "表示"
    ''' <summary>
    ''' Called by the host window after its first render: the saved control settings are loaded, the start
    ''' count is raised and the keyword the caller gave is searched.
    ''' </summary>
    Public Sub Select_View_UserControl_Window_ContentRendered()
        Try
            _画面起動回数 += 1
            ControlConfigLoad()
            単価適用日_ComboBox読込()
            setLabel_検索優先階層()
            If Not String.IsNullOrWhiteSpace(TextBox_検索キーワード_名称規格_入力文字列.Text) OrElse
               Not String.IsNullOrWhiteSpace(TextBox_コード.Text) Then
                画面上からの再検索()
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' The 単価適用日 choices of a 基礎単価 search: the unit-price months of its orderer
    ''' (Kihon_ViewModel.GetList_単価適用日_ComboBox), with the date the search uses selected.
    ''' </summary>
    Private Sub 単価適用日_ComboBox読込()
        Dim data基礎単価 = TryCast(ViewModel_Data, Select_ViewModel_Data_基礎単価)
        If data基礎単価 Is Nothing Then Return
        Dim lst As New List(Of H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox)
        Dim vm As New H2Classes.ViewModel.Kihon_ViewModel
        vm.GetList_単価適用日_ComboBox(lst, "", data基礎単価.selected発注者マスター)
        ComboBox_単価適用日.ItemsSource = lst
        ComboBox_単価適用日.SelectedItem = lst.FirstOrDefault(Function(r) r.int単価適用日 = data基礎単価.selected単価適用日)
    End Sub

    ''' <summary>Row 1 grows and shrinks with the expander of added conditions.</summary>
    Protected Sub Expander1_Expanded(sender As Object, e As RoutedEventArgs)
        Expander_検索条件の追加.Height = Double.NaN
    End Sub
    Protected Sub Expander1_Collapsed(sender As Object, e As RoutedEventArgs)
        Expander_検索条件の追加.Height = 60
    End Sub
    Protected Sub Expander2_Expanded(sender As Object, e As RoutedEventArgs)
        Grid_検索条件の絞り込み.Visibility = Visibility.Visible
    End Sub
    Protected Overridable Sub Expander2_Collapsed(sender As Object, e As RoutedEventArgs)
        Grid_検索条件の絞り込み.Visibility = Visibility.Collapsed
    End Sub
#End Region

#Region "検索"
    ''' <summary>
    ''' Searches again with the keywords on the panel (名称・規格, 単位, コード, 歩掛年月日) in the panel's master
    ''' category, then lists the results (through Select_View_Base, whose after-search step fills the prices).
    ''' </summary>
    Public Sub 画面上からの再検索()
        Try
            If Select_ViewModel_Kensaku_Controller1 Is Nothing Then Return
            Dim keyword As New Row_Select_検索キーワード
            keyword.マスター区分 = _マスター区分
            ' The 置換候補 panel is fixed to "D", but a host with 明細区分 H, I or J fills only the 損料 / 機械運転 model.
            If _dicPrm IsNot Nothing Then
                Select Case New SkClasses.Common.Dictionary().ValueGet(_dicPrm, "明細区分", "")
                    Case "H", "I" : keyword.マスター区分 = "H"
                    Case "J" : keyword.マスター区分 = "J"
                End Select
            End If
            keyword.名称_規格 = TextBox_検索キーワード_名称規格_入力文字列.Text
            keyword.単位 = ComboBox_単位.Text
            keyword.コード = TextBox_コード.Text
            If ViewModel_Data IsNot Nothing Then keyword.歩掛年月日 = ViewModel_Data.歩掛年月日
            Dim vm = Select_ViewModel_Kensaku_Controller1.ViewModel_マスター区分(keyword.マスター区分)
            If vm Is Nothing Then Return
            Dim lst = vm.検索開始(keyword)
            If lst Is Nothing Then lst = New List(Of Row_Select_検索結果)
            Select_ViewModel_Kensaku_Controller1.検索後処理(lst)
            _lst検索結果 = lst
            If Not String.IsNullOrWhiteSpace(keyword.名称_規格) AndAlso Not _lstAutoCompleteText.Contains(keyword.名称_規格) Then
                _lstAutoCompleteText.Insert(0, keyword.名称_規格)
            End If
            Label_検索結果はありません.Visibility = If(lst.Count = 0, Visibility.Visible, Visibility.Collapsed)
            Label_件数.Content = lst.Count.ToString & "件"
            setSelect_View_Base1_GcSpreadGrid_Meisai_ItemsSource()
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>The results of the last search, in the order the search gave (ポイント descending).</summary>
    Private _lst検索結果 As List(Of Row_Select_検索結果)

    ''' <summary>
    ''' Lists the last results in the grid; with 階層表示 checked the rows are grouped by their hierarchy name,
    ''' otherwise they keep the search order.
    ''' </summary>
    Public Sub setSelect_View_Base1_GcSpreadGrid_Meisai_ItemsSource()
        If _lst検索結果 Is Nothing Then Return
        Dim grid = Select_View_Base1.GcSpreadGrid_Meisai
        grid.ItemsSource = Nothing
        If CheckBox_階層表示.IsChecked = True Then
            grid.ItemsSource = _lst検索結果.OrderBy(Function(r) r.階層名).ToList
        Else
            grid.ItemsSource = _lst検索結果.ToList
        End If
    End Sub

    Private Sub Button_検索開始_Click(sender As Object, e As RoutedEventArgs)
        画面上からの再検索()
    End Sub

    ''' <summary>
    ''' Restores the original order of the results (the search order) after the user sorted a column: the
    ''' sort is cleared, the list rebound and the row that was selected is selected and shown again.
    ''' </summary>
    Private Sub Button_並びを元に戻す_Click(sender As Object, e As RoutedEventArgs)
        Dim grid = Select_View_Base1.GcSpreadGrid_Meisai
        Dim selected = grid.SelectedItem
        grid.SortDescriptions.Clear()
        setSelect_View_Base1_GcSpreadGrid_Meisai_ItemsSource()
        If selected IsNot Nothing Then
            grid.SelectedItem = selected
            If grid.ActiveRowIndex > -1 Then grid.ShowRow(grid.ActiveRowIndex, VerticalPosition.Nearest)
        End If
    End Sub

    ''' <summary>
    ''' A user's choice of 単価適用日 switches the 基礎単価 search to that date (単価適用日の切り替え) and searches
    ''' again, so that 単価2 and 単価の差 are filled for it.
    ''' </summary>
    Private Sub ComboBox_単価適用日_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not ComboBox_単価適用日.IsKeyboardFocusWithin Then Return
        Dim sel = TryCast(ComboBox_単価適用日.SelectedItem, H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox)
        If sel Is Nothing OrElse Select_ViewModel_Kensaku_Controller1 Is Nothing Then Return
        Select_ViewModel_Kensaku_Controller1._Select_ViewModel_Kensaku_基礎単価.単価適用日の切り替え(sel)
        Dim data基礎単価 = TryCast(Select_ViewModel_Kensaku_Controller1._Select_ViewModel_Kensaku_基礎単価.ViewModel_Data, Select_ViewModel_Data_基礎単価)
        If data基礎単価 IsNot Nothing Then data基礎単価.selected単価適用日 = sel.int単価適用日
        画面上からの再検索()
    End Sub

    ''' <summary>The standard hierarchy chosen for the search: searched again at once.</summary>
    Protected Sub ComboBox_基本単価階層_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If ComboBox_基本単価階層.IsKeyboardFocusWithin Then 画面上からの再検索()
    End Sub

    ''' <summary>
    ''' A button in the grid (a column's filter button or its list): the button that clears the filters is offered
    ''' while the grid filters its rows. Checked once the click is handled, since the grid sets the filter after it.
    ''' </summary>
    Protected Sub CheckFilter(sender As Object, e As RoutedEventArgs)
        Dim grid = Select_View_Base1.GcSpreadGrid_Meisai
        Dispatcher.BeginInvoke(Sub() Button_フィルタ解除.IsEnabled = grid.FilterDescriptions.Count > 0, System.Windows.Threading.DispatcherPriority.Background)
    End Sub

    ''' <summary>Clears the filters the user set on the result columns: every result row is shown again.</summary>
    Private Sub Button_フィルタ解除_Click(sender As Object, e As RoutedEventArgs)
        Select_View_Base1.GcSpreadGrid_Meisai.FilterDescriptions.Clear()
        Button_フィルタ解除.IsEnabled = False
    End Sub
#End Region

#Region "確定"
    ''' <summary>
    ''' A row was confirmed in the grid: it and the other selected rows become the result, the confirming
    ''' button OK unless another was pressed, and the host is told to close.
    ''' </summary>
    Protected Sub ConfirmValue(value As Object)
        Dim row = TryCast(value, Row_Select_Base)
        If row Is Nothing Then Return
        Dim lst As New List(Of Row_Select_Base)
        Dim selected = TryCast(Select_View_Base1.GcSpreadGrid_Meisai.SelectedItems, IEnumerable)
        If selected IsNot Nothing Then
            For Each o In selected
                Dim r = TryCast(o, Row_Select_Base)
                If r IsNot Nothing AndAlso Not lst.Contains(r) Then lst.Add(r)
            Next
        End If
        If Not lst.Contains(row) Then lst.Insert(0, row)
        _SelectedItem = row
        SelectedItems = lst
        If String.IsNullOrEmpty(SelectedButton) Then SelectedButton = "OK"
        RaiseEvent 画面閉じる()
    End Sub

    ''' <summary>OK, 確定, 明細, 階層を検索: the selected rows are taken with the button's name (its Tag).</summary>
    Private Sub Button_選択_Click(sender As Object, e As RoutedEventArgs)
        SelectedButton = CStr(CType(sender, FrameworkElement).Tag)
        Dim row = TryCast(Select_View_Base1.GcSpreadGrid_Meisai.SelectedItem, Row_Select_Base)
        If row Is Nothing Then row = Select_View_Base1.SelectedItem
        If row Is Nothing Then
            RaiseEvent usercontrolから閉じる()
            Return
        End If
        ConfirmValue(row)
    End Sub
#End Region

#Region "階層"
    ''' <summary>The hierarchy selected at start (variants override it; the base keeps the view model's).</summary>
    Protected Overridable Function set階層選択初期値_Sub() As String()
        If ViewModel_Data IsNot Nothing Then ViewModel_Data.set階層選択初期値()
        Return Nothing
    End Function

    ''' <summary>標準階層を含める was clicked (variants override it).</summary>
    Protected Overridable Function 標準階層を含める_Click_Sub() As String()
        If ViewModel_Data IsNot Nothing Then ViewModel_Data.set標準階層を含める(Select_View_Base1.CheckBox_標準階層を含める.IsChecked = True)
        Return Nothing
    End Function
#End Region

#Region "IDisposable"
    Private _disposed As Boolean
    ''' <summary>Saves the control settings and detaches the grid handlers.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If _disposed Then Return
        _disposed = True
        ControlConfigSave()
        RemoveHandler Select_View_Base1.ConfirmValue, AddressOf ConfirmValue
        Select_View_Base1.GcSpreadGrid_Meisai.RemoveHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf CheckFilter))
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
