' Filters and selects the entries of four combo boxes in the Kihon window (計算設定, 単価適用日, 単価地区 and
' 週休2日補正) and copies each chosen value into _Kihon_ViewModel. Each routine first detaches its
' SelectionChanged handler so that its own programmatic selection does not trigger the handler. It
' reattaches the handler later through the Dispatcher, so the reattach runs after the selection
' changes queued here. When only one candidate is visible, that candidate is picked; otherwise the
' caller's selectInstance is matched. When nothing matches, the selection is cleared and, if
' DropDownOpen is True, the list is opened and the ByRef flag is reset to False. The 単価地区 routine
' reads Selected_単価適用日 and Selected_発注者マスター, so both must already hold the intended values before
' it runs.
Imports H2.Select
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkSystem
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Model.Kihon_Model
Imports System.Data.SqlClient
Imports H2Classes.Model.Global_Const_発注者マスター
Imports System.Windows.Threading

Partial Public Class Kihon_View
    Inherits System.Windows.Window

    ''' <summary>
    ''' Set only in ComboBox_計算設定_filter_and_Select, when _表示モード_新規or変更 is False, the filtered list
    ''' leaves nothing selected and the caller's instance has a non-blank ID.
    ''' </summary>
    Private _LoadedSekkeisyoSelectedKeisanSetteiMaster As Row_KeisanSetteiMaster

    ''' <summary>
    ''' Read by ComboBox_単価地区_filter_and_Select. Only while it is False (and mode is "False") can
    ''' that routine shift the ID of the incoming selectInstance.
    ''' </summary>
    Dim _bln自動読込成功 As Boolean


    ''' <summary>
    ''' Returns True only when an item was picked, either as the single visible candidate or by
    ''' matching selectInstance. On every other path, and after an exception, it returns False, even
    ''' where the view model still receives selectInstance.
    ''' </summary>
    Private Function ComboBox_計算設定_filter_and_Select(フィルタ条件 As String, selectInstance As Row_KeisanSetteiMaster, ByRef DropDownOpen As Boolean) As Boolean
        Dim blnSelected As Boolean = False
        Try

            ' Detached so the SelectedItem assignments below do not run the change handler; it is
            ' reattached at the end through the Dispatcher.
            RemoveHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged

            ' The count and candidate checks below are taken after this filter rule is applied.
            Select_View_ComboBox_KeisanSettei.filterRule = フィルタ条件

            If Select_View_ComboBox_KeisanSettei.DispMeisai_Count > 0 Then

                If Select_View_ComboBox_KeisanSettei.DispMeisai_Count = 1 Then
                    Select_View_ComboBox_KeisanSettei.SelectedItem = Select_View_ComboBox_KeisanSettei.DispMeisais.First
                    If _bln広島県単価 = True Then
                        Dim elm名称 As String = Select_View_ComboBox_KeisanSettei.DispMeisais.First.ID
                        Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & elm名称)
                    End If
                    blnSelected = True
                Else
                    If Not selectInstance Is Nothing Then
                        If selectInstance.HyoujyunUser IsNot Nothing Then

                            Dim SearchInstance As New Row_KeisanSetteiMaster
                            SearchInstance.HyoujyunUser = selectInstance.HyoujyunUser
                            ' The key drops every leading "-" from the ID, so an instance with ID
                            ' "--12" is looked up as "12" under the same HyoujyunUser.
                            SearchInstance.ID = selectInstance.ID.TrimStart("-")

                            If Select_View_ComboBox_KeisanSettei.Exists_Meisai(SearchInstance) = True Then
                                Select_View_ComboBox_KeisanSettei.SelectedItem = SearchInstance
                                If _bln広島県単価 = True Then

                                    '元名称がビミョーに切れてしまい、全名称表示できなったので名称だけ表示に変更
                                    Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & SearchInstance.ID)

                                End If
                                blnSelected = True
                            End If
                        End If
                    End If
                    ' If no candidate matched, the box is left empty. The dropdown is opened at
                    ' Loaded priority so the open happens after pending layout, and the ByRef flag
                    ' is cleared so the caller does not open it a second time.
                    If blnSelected = False Then
                        Select_View_ComboBox_KeisanSettei.SelectedItem = Nothing
                        If DropDownOpen = True Then
                            Me.Dispatcher.BeginInvoke(Sub()
                                                          Select_View_ComboBox_KeisanSettei.IsDropDownOpen = True
                                                      End Sub, DispatcherPriority.Loaded)
                            DropDownOpen = False
                        End If
                    End If
                End If

            Else
                Select_View_ComboBox_KeisanSettei.SelectedItem = Nothing
            End If

            ' With nothing selected, RibbonButton_計算設定 stays enabled only when _表示モード_新規or変更 is
            ' False and selectInstance has a non-blank ID; in that case the view model keeps that
            ' instance.
            If Select_View_ComboBox_KeisanSettei.SelectedItem Is Nothing Then
                _Kihon_ViewModel.Selected_計算設定 = Nothing
                If _表示モード_新規or変更 = False Then
                    If Not selectInstance Is Nothing Then
                        If String.IsNullOrWhiteSpace(selectInstance.ID) = False Then
                            '変更の場合は
                            _LoadedSekkeisyoSelectedKeisanSetteiMaster = selectInstance
                            RibbonButton_計算設定.IsEnabled = True
                            _Kihon_ViewModel.Selected_計算設定 = selectInstance
                        Else
                            RibbonButton_計算設定.IsEnabled = False
                        End If
                    Else
                        RibbonButton_計算設定.IsEnabled = False
                    End If
                Else
                    RibbonButton_計算設定.IsEnabled = False
                End If
            Else
                _Kihon_ViewModel.Selected_計算設定 = Select_View_ComboBox_KeisanSettei.SelectedItem
                Dim blnCustom As Boolean = False

                ' blnCustom can only become True when exactly one candidate was auto-picked.
                ' Example: if selectInstance has ID "-5" and the sole candidate has ID "5" under
                ' the same HyoujyunUser, the check is not custom. If the candidate's ID or
                ' HyoujyunUser differs, or selectInstance has no HyoujyunUser, it is custom. When
                ' several candidates exist, blnCustom stays False.
                If Select_View_ComboBox_KeisanSettei.DispMeisai_Count = 1 Then
                    If Not selectInstance Is Nothing AndAlso selectInstance.HyoujyunUser IsNot Nothing Then
                        If _Kihon_ViewModel.Selected_計算設定.HyoujyunUser <> selectInstance.HyoujyunUser OrElse
                            _Kihon_ViewModel.Selected_計算設定.ID <> selectInstance.ID.TrimStart("-") Then
                            '選択されたのがカスタマイズだったら
                            blnCustom = True
                        End If
                    Else
                        '選択されたのがカスタマイズだったら
                        blnCustom = True
                    End If
                End If

                ' set計算設定カスタマイズ receives the caller's selectInstance, not the selected item, and
                ' is skipped only for the custom case above.
                If blnCustom = False Then
                    _Kihon_ViewModel.set計算設定カスタマイズ(selectInstance)
                End If

                RibbonButton_計算設定.IsEnabled = True

            End If

            ' Removing before adding keeps exactly one subscription even if several of these
            ' queued reattach calls run back to back.
            Me.Dispatcher.BeginInvoke(Sub()
                                          RemoveHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged
                                          AddHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged
                                      End Sub, DispatcherPriority.Loaded)
        Catch ex As Exception
            ' Errors are written to both the event log and the file log as warnings and are not
            ' rethrown.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return blnSelected
    End Function


    ''' <summary>
    ''' selectInstance is the integer date value to reselect; 0 is written to Selected_単価適用日
    ''' whenever nothing ends up selected.
    ''' </summary>
    Private Function ComboBox_単価適用日_filter_and_Select(フィルタ条件 As String, selectInstance As Integer, ByRef DropDownOpen As Boolean) As Boolean
        Dim blnSelected As Boolean = False
        Try
            RemoveHandler ComboBox_TankaTekiyoubi.SelectionChanged, AddressOf ComboBox_TankaTekiyoubi_SelectionChanged

            If _Kihon_ViewModel.GetList_単価適用日_ComboBox(_Kihon_ViewModel._lst単価適用日_ComboBox, フィルタ条件) Then

                ' Clearing ItemsSource first makes the ComboBox rebind, because the same list
                ' object is assigned again after GetList_単価適用日_ComboBox refilled it.
                ComboBox_TankaTekiyoubi.ItemsSource = Nothing
                ComboBox_TankaTekiyoubi.ItemsSource = _Kihon_ViewModel._lst単価適用日_ComboBox

                ComboBox_TankaTekiyoubi.DisplayMemberPath = "str単価適用日"
                If ComboBox_TankaTekiyoubi.Items.Count > 0 Then

                    If ComboBox_TankaTekiyoubi.Items.Count = 1 Then
                        ComboBox_TankaTekiyoubi.SelectedItem = _Kihon_ViewModel._lst単価適用日_ComboBox.First
                        _Kihon_ViewModel.Selected_単価適用日 = _Kihon_ViewModel._lst単価適用日_ComboBox.First.int単価適用日
                        blnSelected = True
                    Else

                        ' The first attempt looks the entry up through get単価適用日文字_労務単価名取得 using
                        ' the date as text; the loop below is the fallback.
                        Dim elm As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox = _Kihon_ViewModel.get単価適用日文字_労務単価名取得(selectInstance.ToString())

                        If Not elm Is Nothing Then
                            ComboBox_TankaTekiyoubi.SelectedItem = elm
                            _Kihon_ViewModel.Selected_単価適用日 = selectInstance
                            blnSelected = True
                        End If

                        If blnSelected = False Then
                            ' The fallback matches on int単価適用日 only among entries whose display
                            ' text does not end with "労務単価", and stops at the first hit.
                            For Each ele As H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox In ComboBox_TankaTekiyoubi.Items
                                If ele.str単価適用日.EndsWith("労務単価") = False Then
                                    If ele.int単価適用日 = selectInstance Then
                                        ComboBox_TankaTekiyoubi.SelectedItem = ele
                                        _Kihon_ViewModel.Selected_単価適用日 = ele.int単価適用日
                                        blnSelected = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If blnSelected = False Then
                            ComboBox_TankaTekiyoubi.SelectedItem = Nothing
                            _Kihon_ViewModel.Selected_単価適用日 = 0
                            ' The dropdown is opened only when the box is enabled, and only once,
                            ' because the ByRef flag is reset.
                            If DropDownOpen = True And ComboBox_TankaTekiyoubi.IsEnabled = True Then
                                Me.Dispatcher.BeginInvoke(Sub()
                                                              ComboBox_TankaTekiyoubi.IsDropDownOpen = True
                                                          End Sub, DispatcherPriority.Loaded)
                                DropDownOpen = False
                            End If
                        End If
                    End If


                Else
                    ComboBox_TankaTekiyoubi.SelectedItem = Nothing
                    _Kihon_ViewModel.Selected_単価適用日 = 0
                End If
            Else
                ComboBox_TankaTekiyoubi.SelectedItem = Nothing
                _Kihon_ViewModel.Selected_単価適用日 = 0
            End If

            Me.Dispatcher.BeginInvoke(Sub()
                                          RemoveHandler ComboBox_TankaTekiyoubi.SelectionChanged, AddressOf ComboBox_TankaTekiyoubi_SelectionChanged
                                          AddHandler ComboBox_TankaTekiyoubi.SelectionChanged, AddressOf ComboBox_TankaTekiyoubi_SelectionChanged
                                      End Sub, DispatcherPriority.Loaded)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return blnSelected
    End Function


    ''' <summary>
    ''' mode is compared as text: "False" allows the ID shift below, while "True" or "False" stamps
    ''' Memo with the current date; any other value does neither. Returns True only when an item was
    ''' selected.
    ''' </summary>
    Private Function ComboBox_単価地区_filter_and_Select(selectInstance As Row_Select_Base, ByRef DropDownOpen As Boolean, mode As String) As Boolean
        Dim blnSelected As Boolean = False
        Try
            RemoveHandler Select_View_ComboBox_単価地区.SelectionChanged, AddressOf Select_View_ComboBox_単価地区_SelectionChanged


            If _Kihon_ViewModel.GetList_単価地区_ComboBox() = True Then
                Dim vm As H2.Select.Select_ViewModel_単価地区 = TryCast(Select_View_ComboBox_単価地区.ViewModel, H2.Select.Select_ViewModel_単価地区)
                ' These values are written to the 単価地区 view model before getItemsSource so the
                ' list is built for the current 発注者 and date.
                vm.単価種類No = _Kihon_ViewModel.Selected_発注者マスター.get基準_単価種類No
                vm.単価区分_文字 = _Kihon_ViewModel.Selected_発注者マスター.get基準_採用単価区分(_Kihon_ViewModel.Selected_単価適用日)
                ' Example: with 単価区分 "広島市土木" and a date of 201403 the lookup uses "土木"; with
                ' 201404 it keeps "広島市土木".
                If vm.単価区分_文字 = "広島市土木" And _Kihon_ViewModel.Selected_単価適用日 <= 201403 Then
                    vm.単価区分_文字 = "土木"
                End If
                ' The 県コード is the two characters after the first one: ID "A12B" gives "12". IDs of
                ' three characters or fewer than three give "".
                If _Kihon_ViewModel.Selected_発注者マスター.ID IsNot Nothing AndAlso _Kihon_ViewModel.Selected_発注者マスター.ID.Length > 2 Then
                    vm.単価_県コード = _Kihon_ViewModel.Selected_発注者マスター.ID.Substring(1, 2)
                Else
                    vm.単価_県コード = ""
                End If
                ' A date of 200000 or less, including the 0 set when no 単価適用日 is selected, is
                ' passed on as 0.
                If _Kihon_ViewModel.Selected_単価適用日 > 200000 Then
                    vm.単価_適用日 = _Kihon_ViewModel.Selected_単価適用日
                Else
                    vm.単価_適用日 = 0
                End If

                Select_View_ComboBox_単価地区.getItemsSource()

                Dim Is対象ある As Boolean = False

                Dim str適用開始 As String
                For Each elmMeisai In Select_View_ComboBox_単価地区.lstMeisai
                    ' KeyWord is cleared on every pass so that a mark from an earlier call does
                    ' not survive.
                    elmMeisai.KeyWord = ""
                    str適用開始 = elmMeisai.ID

                    ' For dates of 201804 or later, IDs 14004 to 14015 are looked up one lower;
                    ' for example, ID 14010 is checked as 14009.
                    If _Kihon_ViewModel.Selected_単価適用日 >= 201804 Then
                        If 14004 <= elmMeisai.ID And elmMeisai.ID <= 14015 Then
                            str適用開始 = str適用開始 - 1
                        End If
                    End If

                    ' IDs in _lst単価地区 can be ";"-separated lists. "14009" marks the entry when an
                    ' ID is exactly "14009" or contains it as "14009;...", "...;14009;..." or
                    ' "...;14009".
                    If _Kihon_ViewModel._lst単価地区.Where(Function(a) a.ID = str適用開始 OrElse
                                                               a.ID.Contains(str適用開始 & ";") OrElse
                                                               a.ID.Contains(";" & str適用開始 & ";") OrElse
                                                               a.ID.Contains(";" & str適用開始)).Count > 0 Then
                        elmMeisai.KeyWord = "対象"
                        Is対象ある = True
                    End If

                Next

                '事務所負担地区優先表示処理 ※IDの登録順
                Dim s事務所負担地区ID As String = _Kihon_ViewModel.Selected_発注者マスター.地区コード
                If String.IsNullOrWhiteSpace(s事務所負担地区ID) = False Then
                    ' Walking the 地区コード list from last to first and inserting each hit at index 0
                    ' leaves them at the top in their listed order. Example: "A;B" moves B first,
                    ' then A, giving A, B, then the rest. IDs not in the list are skipped.
                    Dim str事務所負担地区IDs As String() = s事務所負担地区ID.Split(";")

                    For i = str事務所負担地区IDs.Length - 1 To 0 Step -1
                        Dim o事務所負担地区単価 As Row_Select_Base = Nothing
                        For Each elm発注者コメント As Row_Select_Base In Select_View_ComboBox_単価地区.lstMeisai
                            If elm発注者コメント.ID = str事務所負担地区IDs(i) Then
                                o事務所負担地区単価 = elm発注者コメント
                                Exit For
                            End If
                        Next
                        If IsNothing(o事務所負担地区単価) = False Then
                            Select_View_ComboBox_単価地区.lstMeisai.Remove(o事務所負担地区単価)
                            Select_View_ComboBox_単価地区.lstMeisai.Insert(0, o事務所負担地区単価)
                        End If
                    Next i
                End If


                ' The filter shows only the entries marked "対象" when at least one was marked;
                ' otherwise the rule is cleared.
                If Is対象ある = True Then
                    Select_View_ComboBox_単価地区.filterRule = "対象"
                Else
                    Select_View_ComboBox_単価地区.filterRule = ""
                End If

            End If

            ' Unlike the 計算設定 routine, an existing selectInstance takes priority here over the
            ' single-candidate rule.
            If Select_View_ComboBox_単価地区.Exists_Meisai(selectInstance) = True Then
                If _bln自動読込成功 = False And mode = "False" Then

                    Dim str単価種類 As String = ""

                    ' The Memo of the box's current selection, taken before it is replaced, is
                    ' used as the date it was chosen under; a non-numeric or missing Memo counts
                    ' as 0.
                    If Not Select_View_ComboBox_単価地区.SelectedItem Is Nothing Then
                        str単価種類 = Select_View_ComboBox_単価地区.SelectedItem.Memo
                    End If

                    If IsNumeric(str単価種類) = False Then
                        str単価種類 = 0
                    End If

                    '適用開始年月アップ対応
                    If _Kihon_ViewModel.Selected_単価適用日 >= 201804 Then
                        ' The caller's selectInstance object is changed in place. Example: ID
                        ' 14005 with an old Memo of 201703 and a new date of 201805 becomes ID
                        ' 14006 with Memo 201805. Going back below 201804 with a Memo of 201804 or
                        ' later moves IDs 14004 to 14015 down by one.
                        If CDbl(str単価種類) < 201804 AndAlso (14003 <= selectInstance.ID And selectInstance.ID <= 14015) Then
                            selectInstance.ID = selectInstance.ID + 1
                            selectInstance.Memo = _Kihon_ViewModel.Selected_単価適用日
                        End If
                    Else
                        If CDbl(str単価種類) >= 201804 AndAlso (14004 <= selectInstance.ID And selectInstance.ID <= 14015) Then
                            selectInstance.ID = selectInstance.ID - 1
                            selectInstance.Memo = _Kihon_ViewModel.Selected_単価適用日
                        End If
                    End If
                End If

                Select_View_ComboBox_単価地区.SelectedItem = selectInstance
                If mode = "True" Or mode = "False" Then
                    Select_View_ComboBox_単価地区.SelectedItem.Memo = _Kihon_ViewModel.Selected_単価適用日
                End If

                ' The view model receives the selected object itself, including any Memo stamped
                ' just above.
                _Kihon_ViewModel.Selected_単価地区 = Select_View_ComboBox_単価地区.SelectedItem

                blnSelected = True

            ElseIf Select_View_ComboBox_単価地区.DispMeisai_Count > 0 Then
                If Select_View_ComboBox_単価地区.DispMeisai_Count = 1 Then
                    Select_View_ComboBox_単価地区.SelectedItem = Select_View_ComboBox_単価地区.DispMeisais.First

                    _Kihon_ViewModel.Selected_単価地区 = Select_View_ComboBox_単価地区.SelectedItem
                    blnSelected = True
                Else
                    Select_View_ComboBox_単価地区.SelectedItem = Nothing

                    ' An empty Row_Select_Base, not Nothing, marks "no district" in the view
                    ' model.
                    _Kihon_ViewModel.Selected_単価地区 = New H2Classes.Model.Row_Select_Base

                    If DropDownOpen = True And Select_View_ComboBox_単価地区.IsEnabled = True Then
                        Me.Dispatcher.BeginInvoke(Sub()
                                                      Select_View_ComboBox_単価地区.IsDropDownOpen = True
                                                  End Sub, DispatcherPriority.Loaded)
                        DropDownOpen = False
                    End If
                End If
            Else
                Select_View_ComboBox_単価地区.SelectedItem = Nothing
                _Kihon_ViewModel.Selected_単価地区 = New H2Classes.Model.Row_Select_Base

            End If

            ' The button is hidden when there is no selection, but it is shown only while
            ' Expander_単価詳細設定 is expanded; otherwise its visibility is left as it was.
            If Select_View_ComboBox_単価地区.SelectedItem Is Nothing Then
                Button_地区で絞る.Visibility = Windows.Visibility.Collapsed
            Else
                If Expander_単価詳細設定.IsExpanded = True Then
                    Button_地区で絞る.Visibility = Windows.Visibility.Visible
                End If
            End If

            Me.Dispatcher.BeginInvoke(Sub()
                                          RemoveHandler Select_View_ComboBox_単価地区.SelectionChanged, AddressOf Select_View_ComboBox_単価地区_SelectionChanged
                                          AddHandler Select_View_ComboBox_単価地区.SelectionChanged, AddressOf Select_View_ComboBox_単価地区_SelectionChanged

                                      End Sub, DispatcherPriority.Loaded)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
        Return blnSelected
    End Function

    ''' <summary>
    ''' Returns False only when there is no 発注者 ID or an exception is caught; hiding the control and
    ''' a completed selection both return True.
    ''' </summary>
    Friend Function ComboBox_週休2日の補正_filter_and_Select(selectInstance As String, ByRef DropDownOpen As Boolean) As Boolean
        Try
            RemoveHandler Select_View_ComboBox_週休2日補正.SelectionChanged, AddressOf Select_View_ComboBox_週休2日補正_SelectionChanged

            ' Without a 歩掛年月日, or with one on or before the fixed cutoff date, the control is
            ' hidden and the view-model correction values are cleared.
            If _Kihon_ViewModel.Selected_歩掛年月日 Is Nothing OrElse _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 <= #3/24/2018# Then

                Label_週休2日の補正.Visibility = Windows.Visibility.Collapsed
                Select_View_ComboBox_週休2日補正.Visibility = Windows.Visibility.Collapsed
                _Kihon_ViewModel.Selected_週休補正区分 = Nothing
                _Kihon_ViewModel.Selected_週休補正係数Dictionary.Clear()
                Return True
            Else
                ' When Program_Kubu is 10, the label and box keep whatever visibility they already
                ' had.
                Select Case Global_Variable.Program_Kubu
                    Case Is = 10
                    Case Else
                        Label_週休2日の補正.Visibility = Windows.Visibility.Visible
                        Select_View_ComboBox_週休2日補正.Visibility = Windows.Visibility.Visible
                End Select
                If ComboBox_歩掛年月日.SelectedItem Is Nothing Then
                    Select_View_ComboBox_週休2日補正.IsEnabled = False
                Else
                    Select_View_ComboBox_週休2日補正.IsEnabled = True
                End If
                Dim strデータ As New SkStringData
                Dim str週休補正_前年度適用 = strデータ.Get_dicserializeValue(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定, "基本入力設定", "週休補正_前年度適用")
                Dim date歩掛年月日 As Date
                ' The "週休補正_前年度適用" parameter set to "1年度前" shifts the lookup date back one year,
                ' for example from a given day to the same day a year earlier.
                If str週休補正_前年度適用 = "1年度前" Then

                    date歩掛年月日 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日.AddYears(-1)
                Else
                    date歩掛年月日 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
                End If

                ' This early exit reattaches the handler immediately instead of through the
                ' Dispatcher.
                If _Kihon_ViewModel.Selected_発注者マスター Is Nothing OrElse _Kihon_ViewModel.Selected_発注者マスター.ID Is Nothing Then
                    AddHandler Select_View_ComboBox_週休2日補正.SelectionChanged, AddressOf Select_View_ComboBox_週休2日補正_SelectionChanged
                    Return False
                End If

                Dim strID_県コード As String = ""
                If _Kihon_ViewModel.Selected_発注者マスター.ID.Length > 2 Then
                    strID_県コード = _Kihon_ViewModel.Selected_発注者マスター.ID.Substring(1, 2)
                End If
                Dim lst週休補正 As List(Of 週休補正) = Nothing

                ' The list is fetched for "国交省" using the possibly shifted date, the 発注者's 表示するフラグ
                ' and the same two-character 県コード rule as the district routine.
                lst週休補正 = New H2Classes.ViewModel.ViewModel_Haccyuusya().Get_lst週休補正("国交省", date歩掛年月日, _Kihon_ViewModel.Selected_発注者マスター.表示するフラグ, strID_県コード)

                Dim vm As H2.Select.Select_ViewModel_週休2日補正 = CType(Select_View_ComboBox_週休2日補正.ViewModel, H2.Select.Select_ViewModel_週休2日補正)
                vm.週休補正リスト = lst週休補正

                Select_View_ComboBox_週休2日補正.getItemsSource()
                Select_View_ComboBox_週休2日補正.ResetColumnViewActiveCell()
                Select_View_ComboBox_週休2日補正.ColumnViewWidth = 250

                ' "前回選択" is replaced by the previous Selected_週休補正区分, but only if that value still
                ' appears in the list just loaded; otherwise it becomes Nothing and the box is
                ' cleared.
                If selectInstance = "前回選択" Then
                    selectInstance = ComboBox_週休2日の補正_再選択()
                    If IsNothing(selectInstance) = True Then
                        Select_View_ComboBox_週休2日補正.SelectedItem = Nothing
                    End If
                End If

                ' With ";IW;" present in Registry_INI_特殊, an empty or missing choice defaults to
                ' "一般除外".
                If InStr(1, Global_Variable.Registry_INI_特殊, ";IW;") > 0 And String.IsNullOrWhiteSpace(selectInstance) Then
                    selectInstance = "一般除外"
                End If

                KihonYomikomi_SyukyuHosei(selectInstance)

                If selectInstance Is Nothing And Select_View_ComboBox_週休2日補正.SelectedItem Is Nothing Then
                    selectInstance = "選択させる"
                End If
                Dim 週休補正 As 週休補正 = Nothing

                ' A single-entry list is taken whatever selectInstance holds. Otherwise the loop
                ' does not stop at the first hit, so the last entry whose 週休補正区分 equals
                ' selectInstance wins; an empty list gives no match.
                If lst週休補正.Count = 1 Then
                    週休補正 = lst週休補正.First
                Else
                    For Each ehd In lst週休補正
                        If ehd.週休補正区分 = selectInstance Then
                            週休補正 = ehd
                        End If
                    Next
                End If

                ' When nothing matched, the view model keeps the previous 週休補正区分 and coefficient
                ' dictionary.
                If IsNothing(週休補正) = False Then
                    Select_View_ComboBox_週休2日補正.SetSelected週休2日補正(週休補正)
                    _Kihon_ViewModel.Selected_週休補正区分 = 週休補正.週休補正区分
                    _Kihon_ViewModel.Selected_週休補正係数Dictionary = 週休補正.週休補正係数Dictionary
                End If

                ' The dropdown opens only if the box is enabled and still has nothing selected
                ' after the steps above.
                If DropDownOpen = True And Select_View_ComboBox_週休2日補正.IsEnabled = True And Select_View_ComboBox_週休2日補正.SelectedItem Is Nothing Then
                    Me.Dispatcher.BeginInvoke(Sub()
                                                  Select_View_ComboBox_週休2日補正.IsDropDownOpen = True
                                              End Sub, DispatcherPriority.Loaded)
                    DropDownOpen = False
                End If

                ' Background priority is lower than the Loaded priority used for the dropdown call
                ' above, so the handler is reattached after the dropdown has opened.
                Me.Dispatcher.BeginInvoke(Sub()
                                              RemoveHandler Select_View_ComboBox_週休2日補正.SelectionChanged, AddressOf Select_View_ComboBox_週休2日補正_SelectionChanged
                                              AddHandler Select_View_ComboBox_週休2日補正.SelectionChanged, AddressOf Select_View_ComboBox_週休2日補正_SelectionChanged
                                          End Sub, DispatcherPriority.Background)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Returns the current Selected_週休補正区分 only when a non-null entry in the loaded 週休補正リスト still
    ''' has that value; otherwise it returns Nothing.
    ''' </summary>
    Private Function ComboBox_週休2日の補正_再選択() As String

        Dim vm As H2.Select.Select_ViewModel_週休2日補正 = CType(Select_View_ComboBox_週休2日補正.ViewModel, H2.Select.Select_ViewModel_週休2日補正)
        For Each elm In vm.週休補正リスト
            If Not elm Is Nothing Then
                If elm.週休補正区分 = _Kihon_ViewModel.Selected_週休補正区分 Then
                    Return _Kihon_ViewModel.Selected_週休補正区分
                End If
            End If
        Next

        Return Nothing

    End Function

End Class
