' Handles the search-option controls of the selection view and persists their settings between
' sessions. Check boxes and buttons push their state into Select_ViewModel_Kensaku_Controller1,
' either as search-scope strings or as 明細区分 flags, and several then call 画面上からの再検索 to run the
' search again. ControlConfigLoad fills _ConfigSource, _defultConfigSource and _GakusyuPath, which
' the two save methods and the column-width menu later read. ControlConfigLoad also attaches the
' right-click width menu to the detail grid. While ComboBox_基本単価階層 is set from code, its
' SelectionChanged handler is detached so that restoring or clearing the value does not run that
' handler.
Option Explicit On
Option Strict On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.Common
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Auxiliary
Imports GrapeCity.Windows.SpreadGrid.Input
Imports GrapeCity.Windows.SpreadGrid.Processing
Imports SkClasses.Common.SkStringMath.SkEnumrable
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.WPF.Windows.Controls
Imports System.IO
Imports H2Classes.WPF.Design.Valid_Base
Imports H2Classes.Model_Base
Imports H2Classes.ViewModel
Imports H2Classes.WPF
Imports H2Classes.WPF.Design
Imports SkClasses.Common

Imports SpreadGearsCommands
Imports SpreadGearsCommands.Format.Commands
Imports SpreadGearsCommands.AlignJustify.Commands

Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports GrapeCity.Windows.SpreadGrid.Designer.Commands
Imports GrapeCityJP.SpreadGrid.Input.Commands

Imports H2.[Select]

Partial Public Class Select_View_UserControl
    Inherits System.Windows.Controls.UserControl


#Region "設定 private"
    ''' <summary>
    ''' The two check boxes depend on each other: 発注者の階層のみ検索 needs 優先低も含める to be on. This handler
    ''' passes the scope "優先低も含める" or "" to the controller and then searches again.
    ''' </summary>
    Private Sub CheckBox_優先低も含める_Checked(sender As Object, e As RoutedEventArgs)

        ' While the owner-only box is checked, this box cannot be unchecked. Its check is put back
        ' and the method exits without changing the scope or searching.
        If CheckBox_発注者の階層のみ検索.IsChecked Then
            CheckBox_優先低も含める.IsChecked = True
            Exit Sub
        End If
        If CheckBox_優先低も含める.IsChecked Then
            Dim select_addition As String = "優先低も含める"
            Me.Select_ViewModel_Kensaku_Controller1.change検索範囲(select_addition)
        Else
            ' An empty string clears the extra scope, so only the default range is searched.
            Me.Select_ViewModel_Kensaku_Controller1.change検索範囲("")
        End If
        画面上からの再検索()
    End Sub

    ''' <summary>
    ''' The scope sent depends on both boxes. If both are checked, the scope is "優先低も含める". If only
    ''' 優先低も含める is checked, it is "優先低も含める,全て". The search runs only in those two cases.
    ''' </summary>
    Private Sub CheckBox_発注者の階層のみ検索_Checked(sender As Object, e As RoutedEventArgs)

        If CheckBox_優先低も含める.IsChecked Then
            If CheckBox_発注者の階層のみ検索.IsChecked Then
                Dim select_addition As String = "優先低も含める"
                Me.Select_ViewModel_Kensaku_Controller1.change検索範囲(select_addition)
            Else
                Dim select_addition As String = "優先低も含める,全て"
                Me.Select_ViewModel_Kensaku_Controller1.change検索範囲(select_addition)
            End If
            画面上からの再検索()
        Else
            ' Checking this box while 優先低も含める is off is undone at once, and no search is run.
            CheckBox_発注者の階層のみ検索.IsChecked = False
        End If

    End Sub
    ''' <summary>
    ''' 検索優先階層をセット
    ''' </summary>
    Protected Sub setLabel_検索優先階層()
        Try
            ' With no parameter string, the tooltip keeps its previous text.
            If String.IsNullOrWhiteSpace(_ユーザー階層優先順_パラメータセンター_元) Then Return

            Dim msg As String = String.Format("発注者に設定されている以下の階層のみを対象に、検索を実行します。{0}",
                                              vbCrLf)
            ' Each "|"-separated entry is one hierarchy record. Its 開始年月日, 終了年月日 and 階層 values are
            ' read using the attribute names taken from the whole string.
            Dim t = _ユーザー階層優先順_パラメータセンター_元.Split("|"c)

            Dim sk As New SkStringMath.SkStringData
            Dim key() As String = sk.ParameterCenter属性名配列(_ユーザー階層優先順_パラメータセンター_元)

            Dim n As Integer = 1
            For Each pc As String In t
                Dim do_start As Date
                ' A missing or unparsable start date becomes 2000-01-01, and a missing or
                ' unparsable end date becomes 2999-12-31. An entry without dates therefore always
                ' passes the range test.
                If Date.TryParse(sk.ParameterCenter値取出("", pc, key, "開始年月日"), do_start) = False Then
                    do_start = #1/1/2000#
                End If
                Dim do_end As Date
                If Date.TryParse(sk.ParameterCenter値取出("", pc, key, "終了年月日"), do_end) = False Then
                    do_end = #12/31/2999#
                End If
                ' Only entries whose inclusive range contains 歩掛年月日 are listed. "And" evaluates
                ' both comparisons, which is harmless here.
                If do_start <= ViewModel_Data.歩掛年月日 And ViewModel_Data.歩掛年月日 <= do_end Then
                    Dim do_kaisouname As String = sk.ParameterCenter値取出("", pc, key, "階層")

                    ' n counts listed entries only, padded to two characters. For example, entries
                    ' A, B and C with B out of range give "1 .A" and "2 .C".
                    msg += String.Concat(n.ToString.PadRight(2), ".", do_kaisouname)
                    ' Because n counts only listed entries while t.Length counts all of them, a
                    ' line break can follow the last listed name. In the A/B/C example, n=2 is
                    ' less than 3. The Trim in the next step removes that trailing break.
                    If n < t.Length Then
                        msg += String.Format("{0}",
                                             vbCrLf)
                    End If
                    n += 1
                End If
            Next
            Me.ToolTip_発注者の階層のみ検索.Text = msg.Trim
        Catch ex As Exception
            ' Failures are logged as warnings with event id 1, and the tooltip keeps its old text.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub Grid_検索条件の絞り込み_MouseUp(sender As Object, e As MouseButtonEventArgs)

        ' A Ctrl+click on the filter area toggles the in-house hierarchy label and combo together.
        ' The combo's current visibility decides which way both go, so the two always match.
        Dim modi = Keyboard.Modifiers
        If (modi And ModifierKeys.Control) > 0 Then
            If ComboBox_県単価階層.Visibility = Windows.Visibility.Visible Then
                Label_検索優先階層_社内.Visibility = Windows.Visibility.Collapsed
                Me.ComboBox_県単価階層.Visibility = Windows.Visibility.Collapsed
            Else
                Label_検索優先階層_社内.Visibility = Windows.Visibility.Visible
                Me.ComboBox_県単価階層.Visibility = Windows.Visibility.Visible
            End If
        End If

    End Sub

#End Region 'setter

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click

        ' The control does not close itself; the host reacts to usercontrolから閉じる.
        RaiseEvent usercontrolから閉じる()
    End Sub

    Private Sub CheckBox_基礎単価_Click(sender As Object, e As RoutedEventArgs) Handles CheckBox_基礎単価.Click
        ' IsChecked is nullable. An indeterminate (Nothing) state counts as False in the If, so
        ' the flag is cleared. The next three handlers follow the same pattern and do not search
        ' again.
        If CheckBox_基礎単価.IsChecked Then
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln基礎単価 = True
        Else
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln基礎単価 = False
        End If
    End Sub

    Private Sub CheckBox_単価表_Click(sender As Object, e As RoutedEventArgs) Handles CheckBox_単価表.Click
        If CheckBox_単価表.IsChecked Then
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln単価表 = True
        Else
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln単価表 = False
        End If
    End Sub

    Private Sub CheckBox_損料単価_Click(sender As Object, e As RoutedEventArgs) Handles CheckBox_損料単価.Click
        If CheckBox_損料単価.IsChecked Then
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln損料単価 = True
        Else
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln損料単価 = False
        End If
    End Sub

    Private Sub CheckBox_機械運転_Click(sender As Object, e As RoutedEventArgs) Handles CheckBox_単価表_機械運転.Click
        If CheckBox_単価表_機械運転.IsChecked Then
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln機械運転 = True
        Else
            Me.Select_ViewModel_Kensaku_Controller1._明細区分.bln機械運転 = False
        End If

    End Sub

    Private Sub Button_規格も含めて検索_Click(sender As Object, e As RoutedEventArgs) Handles Button_規格も含めて検索.Click
        Try

            ' The spec keyword is appended after a space only when it is not already part of the
            ' name text. An empty spec keyword is always "contained", so nothing is appended in
            ' that case.
            If TextBox_検索キーワード_名称規格_入力文字列.Text.Contains(TextBox_検索キーワード_規格のみ.Text) = False Then
                TextBox_検索キーワード_名称規格_入力文字列.Text += " " & TextBox_検索キーワード_規格のみ.Text
            End If

            画面上からの再検索()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub CheckBox_階層表示_Click(sender As Object, e As RoutedEventArgs)
        ' Only the grid's ItemsSource is rebuilt; the search is not rerun.
        setSelect_View_Base1_GcSpreadGrid_Meisai_ItemsSource()
    End Sub

    Private Sub ComboBox_ユーザー優先_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The search runs only when the combo has keyboard focus. A selection changed from code,
        ' such as a setting restored in ControlConfigLoad, therefore does not start a search.
        If ComboBox_ユーザー優先.IsKeyboardFocusWithin Then
            画面上からの再検索()
        End If

    End Sub

#Region "使用者設定"

    ''' <summary>
    ''' コントロール初期設定呼び出し
    ''' </summary>
    Protected Sub ControlConfigLoad()
        Try
            ''パス設定クラス　ViewModel
            Dim vPath As New H2Classes.ViewModel.ViewModel_Path
            ' Settings live in the ConfigData folder under the OEM registry folder, in a file
            ' named after this type. ControlConfigSave rebuilds the same path if it is still
            ' Nothing.
            _GakusyuPath = Path.Combine(vPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Select." & Me.GetType.Name)

            Dim cm As New skClasses.WPF.Gakusyu.ControlConfigManager
            Dim strformName As String

            ' The config key is the control's Name, or its type name when Name is empty. The two
            ' save methods and the width menu use the same rule, so their keys match.
            If String.IsNullOrEmpty(Me.Name) Then
                strformName = Me.GetType.Name
            Else
                strformName = Me.Name
            End If

            Dim strGakusyukey As String = ""
            Dim cps = cm.GetDefaultConfig(strformName, strGakusyukey, _GakusyuPath, "")
            ' When no default configuration exists yet, one is built from the current state of
            ' this control and the detail grid.
            If cps.Count = 0 Then
                cm.ConfigAdd(strformName, strGakusyukey, Me)
                cm.ConfigAdd(strformName, strGakusyukey, Me.Select_View_Base1.GcSpreadGrid_Meisai)
                cps = cm.configsorce
            End If

            ' A copy of the defaults is kept for the column-width menu before Load replaces the
            ' manager's source with the saved settings.
            _defultConfigSource = cps.ToList
            cm.Load(strformName, strGakusyukey, _GakusyuPath, "")
            _ConfigSource = cm.configsorce

            cm.ControlPropertySet(strformName, strGakusyukey, Me.Select_View_Base1.GcSpreadGrid_Meisai)
            cm.ControlPropertySet(strformName, strGakusyukey, Me.Select_View_Base1.CheckBox_標準階層を含める)
            cm.ControlPropertySet(strformName, strGakusyukey, Me.Select_View_Base1.CheckBox_全ての階層を表示)
            cm.ControlPropertySet(strformName, strGakusyukey, Me.CheckBox_階層表示)
            cm.ControlPropertySet(strformName, strGakusyukey, Me.ComboBox_ユーザー優先)
            cm.ControlPropertySet(strformName, strGakusyukey, Me.Expander_検索条件の絞り込み)

            ' From the second launch on, the SelectionChanged handler is removed while the saved
            ' value is applied and then re-added. Restoring the value therefore does not trigger
            ' the handler.
            If _画面起動回数 > 1 Then
                RemoveHandler ComboBox_基本単価階層.SelectionChanged, AddressOf ComboBox_基本単価階層_SelectionChanged
            End If
            cm.ControlPropertySet(strformName, strGakusyukey, Me.ComboBox_基本単価階層)
            If _画面起動回数 > 1 Then
                AddHandler ComboBox_基本単価階層.SelectionChanged, AddressOf ComboBox_基本単価階層_SelectionChanged
            End If

            'AutoComplete
            Dim AutoComplete_Text As String =
                    CType(cm.GetConfigDataValue(strformName, strGakusyukey, "AutoCompleteBox", "TextList", ""),
                          String)
            If String.IsNullOrEmpty(AutoComplete_Text) = False Then
                ' The autocomplete history is stored as one string joined with "[区切り]" and split
                ' back into _lstAutoCompleteText here. An empty stored value leaves the list and
                ' ItemsSource untouched.
                Dim ts = Split(AutoComplete_Text, "[区切り]")
                _lstAutoCompleteText = ts.ToList
                Me.TextBox_検索キーワード_名称規格_入力文字列.ItemsSource = _lstAutoCompleteText
            End If

            ' Suggestions match any part of the typed text.
            Me.TextBox_検索キーワード_名称規格_入力文字列.ItemFilter = AddressOf Me.TextBox_検索キーワード_名称規格_入力文字列.Search_部分一致

            ContextMenu表示幅Add()

        Catch ex As Exception
            ' The event log receives the full exception text and the file log only the message,
            ' both with id 2.
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)

        End Try
    End Sub

    '''' <summary>
    '''' 履歴管理コントロール呼び出し
    '''' </summary>
    Private Sub ControlConfigSave()
        Try

            Dim strformName As String

            If String.IsNullOrEmpty(Me.Name) Then
                strformName = Me.GetType.Name
            Else
                strformName = Me.Name
            End If

            Dim strGakusyukey As String = ""

            Dim cm As New skClasses.WPF.Gakusyu.ControlConfigManager
            ' Updates go into the source loaded by ControlConfigLoad, so settings of controls not
            ' updated here are saved as they were loaded.
            cm.configsorce = _ConfigSource

            cm.ConfigUpdate(strformName, strGakusyukey, Me)
            ' Only the grid update passes True, unlike every other control here.
            cm.ConfigUpdate(strformName, strGakusyukey, Me.Select_View_Base1.GcSpreadGrid_Meisai, True)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.Select_View_Base1.CheckBox_標準階層を含める)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.Select_View_Base1.CheckBox_全ての階層を表示)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.CheckBox_階層表示)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.ComboBox_ユーザー優先)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.Expander_検索条件の絞り込み)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.ComboBox_基本単価階層)
            cm.ConfigUpdate(strformName, strGakusyukey, Me.ComboBox_自動再検索モード)

            'コンボ、オートコンプリート等のアイテムソースのセーブ

            'AutoComplete
            Dim AutoComplete_Text As String = String.Join("[区切り]", _lstAutoCompleteText.Take(1000))
            cm.SetConfigDataValue(strformName, strGakusyukey, "AutoCompleteBox", "TextList", AutoComplete_Text)


            ' This guards the case where ControlConfigLoad failed or never ran before the path was
            ' set.
            If _GakusyuPath Is Nothing Then
                Dim vPath As New H2Classes.ViewModel.ViewModel_Path
                _GakusyuPath = Path.Combine(vPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Select." & Me.GetType.Name)
            End If
            If _GakusyuPath Is Nothing = False Then
                cm.SaveAfterLoad(strformName, strGakusyukey, _GakusyuPath)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
        End Try
    End Sub
    ''' 階層クリア時に　コンボボックスの項目だけを保存する
    Public Sub ControlConfigSave_階層クリア()
        Try

            Dim strformName As String

            If String.IsNullOrEmpty(Me.Name) Then
                strformName = Me.GetType.Name
            Else
                strformName = Me.Name
            End If

            Dim strGakusyukey As String = ""

            Dim cm As New skClasses.WPF.Gakusyu.ControlConfigManager
            cm.configsorce = _ConfigSource

            ' The combo is cleared with its handler detached, so blanking it does not react as a
            ' user selection. Only this combo's entry is updated before saving.
            RemoveHandler ComboBox_基本単価階層.SelectionChanged, AddressOf ComboBox_基本単価階層_SelectionChanged
            Me.ComboBox_基本単価階層.Text = ""
            cm.ConfigUpdate(strformName, strGakusyukey, Me.ComboBox_基本単価階層)
            AddHandler ComboBox_基本単価階層.SelectionChanged, AddressOf ComboBox_基本単価階層_SelectionChanged

            If _GakusyuPath Is Nothing Then
                Dim vPath As New H2Classes.ViewModel.ViewModel_Path
                _GakusyuPath = Path.Combine(vPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Select." & Me.GetType.Name)
            End If
            If _GakusyuPath Is Nothing = False Then
                cm.SaveAfterLoad(strformName, strGakusyukey, _GakusyuPath)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
        End Try
    End Sub
#End Region

#Region "ヘッダー表示幅　右クリック　メニュー表示"

    ''' <summary> コンテキスト メニュー表示</summary>
    Private Sub ContextMenu表示幅Add()
        ' The single "表示幅" item is built once and kept in _ContextMenu. It is attached to the grid
        ' only by the right-button handler.
        Dim cms As New ContextMenu
        Dim mi As New MenuItem

        mi.Header = "表示幅"
        AddHandler mi.Click, AddressOf GcSpreadGridHyojiHabaMenu_Click
        cms.Items.Add(mi)
        _ContextMenu = cms

        AddHandler Select_View_Base1.GcSpreadGrid_Meisai.MouseRightButtonDown, AddressOf GcSSCodeTukekaePatern_MouseRightButtonDown
    End Sub

    Private Sub GcSpreadGridHyojiHabaMenu_Click(sender As Object, e As RoutedEventArgs)

        Dim strformName As String

        If String.IsNullOrEmpty(Me.Name) Then
            strformName = Me.GetType.Name
        Else
            strformName = Me.Name
        End If

        Dim strGakusyukey As String = ""

        ' The clicked element is a menu item, so its logical parents are walked up to the
        ' ContextMenu to reach the PlacementTarget.
        Dim ele As DependencyObject = CType(e.OriginalSource, DependencyObject)

        Do
            If ele Is Nothing OrElse TypeOf ele Is ContextMenu Then Exit Do
            ele = LogicalTreeHelper.GetParent(ele)
        Loop

        If ele Is Nothing = False Then
            Dim ui As UIElement = CType(ele, ContextMenu).PlacementTarget

            ' The placement target may be a cell element inside the grid, so its visual parents
            ' are walked up to the GcSpreadGrid.
            Do
                If ui Is Nothing OrElse TypeOf ui Is GcSpreadGrid Then Exit Do
                ui = CType(VisualTreeHelper.GetParent(ui), UIElement)
            Loop

            If ui Is Nothing = False Then
                If TypeOf ui Is GcSpreadGrid Then

                    Dim GcSpreadGrid1 As GcSpreadGrid = CType(ui, GcSpreadGrid)

                    Dim dh = New skClasses.WPF.Gakusyu.DataGridHyojiHabaKanri
                    ' The width dialog receives the defaults captured in ControlConfigLoad, so
                    ' column widths can be compared with or reset to them. If no grid is found,
                    ' nothing happens.
                    dh.SpreadGridHyojiHabaSettei(strformName, strGakusyukey, GcSpreadGrid1, _defultConfigSource)

                End If
            End If
        End If

    End Sub

    Private Sub GcSSCodeTukekaePatern_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        If TypeOf e.Source Is ExGcSpreadGrid Then
            Dim GcSpreadGrid1 As GcSpreadGrid = TryCast(e.Source, GcSpreadGrid)

            ' The menu is assigned only for hits outside the cell area and the column header, such
            ' as the row header or the corner. A right-click on cells or the column header returns
            ' early and leaves the current selection alone.
            Dim hip As HitTestInfo = GcSpreadGrid1.HitTest(e.GetPosition(GcSpreadGrid1))
            If TypeOf hip Is CellHitTestInfo Then
                Dim area As SpreadArea = TryCast(hip, CellHitTestInfo).Area

                If area = SpreadArea.Cells OrElse area = SpreadArea.ColumnHeader Then

                    'ReadOnlyCellsSelectProcess.ReadOnlyRangeを含まない範囲選択を維持する
                    Return
                End If
                GcSpreadGrid1.ContextMenu = _ContextMenu
            End If
        End If
    End Sub

#End Region 'ヘッダー表示幅　右クリック　メニュー表示

End Class
