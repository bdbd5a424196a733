' Code-behind for a window that compares two design documents side by side, each shown as a tree
' view (TreeView00 / TreeView01) and a spread grid (GcSS_00 / GcSS_01), backed by parallel lists
' and dictionaries with the suffixes _00 and _01. Selecting a tree item makes the view model find
' the matching grid row on both sides and apply the comparison display there, and it moves the
' tree selection marks to follow the grids. The name of the last tree pressed, stored by
' TreeView_PreviewMouseDown, decides which side counts as current, so it must be set before the
' selection handler runs. The comparison commands clear the flags on both trees, call 設計書比較 on the
' view model and rebind the trees. While a comparison runs, progress events from the view model
' reach Progress_Change, which pumps the dispatcher so the window can repaint during the
' synchronous work.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports System.Xaml
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Documents.Text
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Data.Foundation
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.ExcelInterops
Imports SkClasses.Windows.Common
Imports SkClasses.Windows.Controls
Imports SkClasses.WPF.Common
Imports SkClasses.WPF.Gakusyu
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window

    '----------------------------------------------------------------------------
    '進行状況表示
    '----------------------------------------------------------------------------
    Private Sub Progress_Change(valuePercent As Integer, ValueText As String)
        Try
            ' Skips the redraw and dispatcher pump when neither the percentage nor the text has
            ' changed, so repeated reports of the same step cost nothing.
            If ProgressBar1.Value = valuePercent AndAlso _ProgressBarValueText = ValueText Then Exit Sub

            _ProgressBarValueText = ValueText
            Dim cmbMath = New SkClasses.Common.SkStringMath.SkStringMath
            Dim x = TabControl1.SelectedIndex
            cmbMath.StrSuti("D2", x)   'ゼロ編集

            ' UpdateLayout on both controls followed by DoEvents lets the new value be measured
            ' and painted before the caller resumes its long-running work.
            ProgressBar1.Value = valuePercent
            ProgressBar1.UpdateLayout()

            TextBlock_ProgressText.Text = ValueText
            TextBlock_ProgressText.UpdateLayout()
            DoEvents()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Throw
        End Try
    End Sub


    Private Sub DoEvents()
        ' PushFrame below blocks until the Background-priority callback sets Continue to False, so
        ' every pending operation of higher priority (layout, rendering, input) runs first and
        ' then control returns here.
        Dim frame As New DispatcherFrame()
        'DispatcherOperationはDispatcherにより実行される操作
        'DispatcherPriority.Backgroundは他の全ての操作より優先順位が低い操作
        'この操作は、システムが取得すべきユーザー入力メッセージがないときにのみ発生する
        'DispatcherFrame.Continue = true が有効な間、メッセージポンプを繰り返す
        Call Dispatcher.CurrentDispatcher.BeginInvoke(
            DispatcherPriority.Background,
            New DispatcherOperationCallback(
                Function(obj As Object) As Object
                    CType(obj, DispatcherFrame).Continue = False
                    Return Nothing
                End Function
            ),
            frame
        )
        Call Dispatcher.PushFrame(frame)
    End Sub

    'Escキーで中止ダイアログ処理
    Private Sub H2_Insatu_PreviewKeyDown1(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' gintEsc is shared with the long-running processing: 1 means cancelling is currently
        ' allowed, and setting it to 2 records the user's request to stop for that processing to
        ' check.
        If e.Key = Key.Escape And gintEsc = 1 Then '中止キーが押されて、中止ボタンが使用可能の時
            If MessageBox.Show("ESCキーが押されました。処理を中断しますか", "処理の中止", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                gintEsc = 2
            End If
        End If
    End Sub


#Region "非共通処理"

#Region "GcSpreadGrid"

    ''' <summary>
    ''' The grid event handlers in this region have empty bodies, so these events cause no action in
    ''' this file.
    ''' </summary>
    Private Sub GcSS_00_CellEditEnding(sender As Object, e As SpreadCellEditEndingEventArgs)
    End Sub

    Private Sub GcSS_00_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)

    End Sub

    Private Sub GcSS_00_EditElementShowing(sender As Object, e As EditElementShowingEventArgs)
    End Sub

    Private Sub GcSS_00_Sorted(sender As Object, e As EventArgs)

    End Sub

    Private Sub GcSS_00_CellEnter(sender As Object, e As SpreadCellEnterEventArgs)

    End Sub

    Private Sub GcSS_00_DragEnded(sender As Object, e As DragEventArgs)

    End Sub

#End Region

    Private Sub ToggleButton_Hyojikirikae_Checked(sender As Object, e As RoutedEventArgs)
        '----------------------------------------------------------------------------
        '表示切替
        '----------------------------------------------------------------------------
        If ToggleButton_Hyojikirikae.IsChecked = True Then
            _H2_Insatu_ViewModel1.TreeviewSelectedItemChanged_比較_Sub(
                ToggleButton_Hyojikirikae,
                GcSS_00.ActiveRowIndex,
                GcSS_00,
                _tv_Model_00.ToList, glstZenhyoList_00, glstU000_U040_Kijyun_00, _dicTreeview_Err_00)
            _H2_Insatu_ViewModel1.TreeviewSelectedItemChanged_比較_Sub(
                ToggleButton_Hyojikirikae,
                GcSS_01.ActiveRowIndex,
                GcSS_01,
                _tv_Model_01.ToList, glstZenhyoList_01, glstU000_U040_Kijyun_01, _dicTreeview_Err_01)

        Else
            ' When unchecked, the filter is removed and every row header of GcSS_00 and GcSS_01
            ' gets its normal color and a height of 40.
            GcSS_00.FilterDescriptions.Clear()
            For i = 0 To GcSS_00.RowCount - 1
                GcSS_00.RowHeader.Rows(i).Background = Nothing
                GcSS_00.RowHeader.Rows(i).Height = 40
            Next
            GcSS_01.FilterDescriptions.Clear()
            For i = 0 To GcSS_01.RowCount - 1
                GcSS_01.RowHeader.Rows(i).Background = Nothing
                GcSS_01.RowHeader.Rows(i).Height = 40
            Next


        End If
    End Sub

    Private Sub CheckBox_KisotankaHyoji_Checked(sender As Object, e As RoutedEventArgs)
        '----------------------------------------------------------------------------
        '基礎単価表示
        '----------------------------------------------------------------------------
        Try
            ' _intKisotankaHyojiF set to 1 suppresses this handler, so code can change the check
            ' box without rebuilding the lists.
            If _intKisotankaHyojiF = 1 Then Exit Sub
            Dim recリストTreeViewModel As IEnumerable(Of TreeView_Model)
            Dim recリストTreeViewModel_1 As IEnumerable(Of TreeView_Model)
            ' The same four steps run first for side 00 and then for side 01: build the table list
            ' with or without base unit prices, show or hide the summed-up detail rows in the
            ' grid, build the hierarchy tree from that list, and bind it to the tree view. A
            ' failed step only shows a message and the next step still runs. Any exception ends
            ' the handler in the Catch, which logs it without rethrowing.
            If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(
                CheckBox_KisotankaHyoji.IsChecked, Nothing, glstZenhyoList_00, glstU000_U040_Kijyun_00, "コード:名称/規格",
                _dicItiranAll_00, _dic定数
                ) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If
            Call _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(glstZenhyoList_00, GcSS_00) '摘要明細積上の表示/非表示
            Dim aa As New Innsatu_ViewModel
            If aa.TreeView_Make(
                "コード:名称/規格", 0, glstZenhyoList_00, 1, recリストTreeViewModel, _dicTreeExpand, _dicTreeCheck, TreeView00) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            ' ToList gives a concrete list that is kept in the shared field, so later selection
            ' and comparison code works on the same objects the tree view displays.
            glstTreeView_Model_00 = recリストTreeViewModel.ToList
            TreeView00.ItemsSource = glstTreeView_Model_00

            If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(
                CheckBox_KisotankaHyoji.IsChecked, Nothing, glstZenhyoList_01, glstU000_U040_Kijyun_01, "コード:名称/規格",
                _dicItiranAll_01, _dic定数
                ) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If
            Call _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(glstZenhyoList_01, GcSS_01) '摘要明細積上の表示/非表示
            If aa.TreeView_Make(
                "コード:名称/規格", 0, glstZenhyoList_01, 1, recリストTreeViewModel_1, _dicTreeExpand, _dicTreeCheck, TreeView01) = False Then
                MessageBox.Show("表の一覧から階層ツリーの作成に失敗しました。")
            End If

            glstTreeView_Model_01 = recリストTreeViewModel_1.ToList
            TreeView01.ItemsSource = glstTreeView_Model_01
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub Treeview_CheckBox1_Click(sender As Object, e As RoutedEventArgs)

    End Sub

#Region "大分類積み上げ"

#End Region

    Private Sub TabControl1_SizeChanged(sender As Object, e As SizeChangedEventArgs)

    End Sub

#Region "Treeview"

    Private Sub Treeview_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        ' _intScrollF is a reentrancy guard: setting IsSelected on tree items further down raises
        ' this event again, and the flag makes those nested calls return at once. Tabs with an
        ' index above 10 are not handled.
        If _intScrollF <> 0 Or TabControl1.SelectedIndex > 10 Then Exit Sub   '見積をのぞく
        Try
            Dim HVM = New H2_Insatu_ViewModel
            _intScrollF = 1
            ' Exit Sub inside the Try still runs the Finally, so the guard flag is always reset.
            If e.NewValue Is Nothing Then Exit Sub
            Dim senderTree = TryCast(sender, TreeView)
            ' e.NewValue arrives as Object and is converted to TreeView_Model on the call. The
            ' name of the last tree pressed, not the sender, decides which side is used.
            Call TreeviewSelectedItemChanged(senderTree, e.NewValue)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _intScrollF = 0
        End Try

    End Sub

    Private Sub TreeviewSelectedItemChanged(Treeview1 As TreeView, e_NewValue As TreeView_Model)
        Try
            Dim HVM = New H2_Insatu_ViewModel
            Dim recTreeViewModel As TreeView_Model
            Dim lst直接入力 As New List(Of H2Classes.Model.Row_U000_U040)
            Dim lstZenhyoList工種 As New List(Of ZenhyoList)
            Dim lstID_RecNo As New Dictionary(Of Integer, Integer)
            Dim GcSS_カレント As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            Dim TreeView_カレント As New TreeView
            Dim lstTreeView As New List(Of TreeView_Model)
            Dim lstTreeView_対象 As New List(Of TreeView_Model)
            Dim lst直接入力_対象 As New List(Of H2Classes.Model.Row_U000_U040)
            Dim lstZenhyoList工種_対象 As New List(Of ZenhyoList)
            Dim lstID_RecNo_対象 As New Dictionary(Of Integer, Integer)
            Dim GcSS_対象 As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            Dim TreeView_対象 As New TreeView
            Dim dicTreeview_Err_カレント As New Dictionary(Of Integer, String)
            Dim dicTreeview_Err_対象 As New Dictionary(Of Integer, String)
            Dim intSWGcSSRnum As Integer

            ' The name compare ignores case. For "Treeview00" the カレント set is bound to the 01 side
            ' and the 対象 set to the 00 side, and for "Treeview01" the reverse. The first search
            ' and display below use the カレント set, the second use the 対象 set.
            Select Case LCase(gTreeView_Name)
                Case LCase("Treeview00")
                    lstTreeView = glstTreeView_Model_01
                    lst直接入力 = glstU000_U040_Kijyun_01
                    lstZenhyoList工種 = glstZenhyoList_01
                    lstID_RecNo = gdicID_RecNo_01
                    GcSS_カレント = GcSS_01
                    TreeView_カレント = TreeView01
                    dicTreeview_Err_カレント = _dicTreeview_Err_01

                    lstTreeView_対象 = glstTreeView_Model_00
                    lst直接入力_対象 = glstU000_U040_Kijyun_00
                    lstZenhyoList工種_対象 = glstZenhyoList_00
                    lstID_RecNo_対象 = gdicID_RecNo_00
                    GcSS_対象 = GcSS_00
                    TreeView_対象 = TreeView00
                    dicTreeview_Err_対象 = _dicTreeview_Err_00
                Case LCase("Treeview01")
                    lstTreeView = glstTreeView_Model_00
                    lst直接入力 = glstU000_U040_Kijyun_00
                    lstZenhyoList工種 = glstZenhyoList_00
                    lstID_RecNo = gdicID_RecNo_00
                    GcSS_カレント = GcSS_00
                    TreeView_カレント = TreeView00
                    dicTreeview_Err_カレント = _dicTreeview_Err_00

                    lstTreeView_対象 = glstTreeView_Model_01
                    lst直接入力_対象 = glstU000_U040_Kijyun_01
                    lstZenhyoList工種_対象 = glstZenhyoList_01
                    lstID_RecNo_対象 = gdicID_RecNo_01
                    GcSS_対象 = GcSS_01
                    TreeView_対象 = TreeView01
                    dicTreeview_Err_対象 = _dicTreeview_Err_01
                Case Else
                    MessageBox.Show("Treeview名が不正です　→" & gTreeView_Name)
            End Select

            ' Treeview_Jamp_設計書比較 writes the matching grid row index back through intSWGcSSRnum,
            ' and -1 means no match, so the variable is reset before each search.
            intSWGcSSRnum = -1
            '選択されたTreeView.Itemが、指定されたGcSS.Rowの最初のチェックID番号の一致するIDのTreeView.Itemを検索する
            Call _H2_Insatu_ViewModel1.Treeview_Jamp_設計書比較(
                e_NewValue, lst直接入力, lst直接入力_対象,
                lstZenhyoList工種, lstZenhyoList工種_対象, lstID_RecNo, lstID_RecNo_対象, intSWGcSSRnum)
            ' The grid filter is cleared only when a row was found, and the comparison display is
            ' applied only while the first tab is selected.
            If intSWGcSSRnum > -1 Then
                GcSS_カレント.FilterDescriptions.Clear()
                If intSWGcSSRnum > -1 And TabControl1.SelectedIndex = 0 Then
                    HVM.TreeviewSelectedItemChanged_比較_Sub(
                        ToggleButton_Hyojikirikae, intSWGcSSRnum, GcSS_カレント,
                        TreeView_カレント.ItemsSource, lstZenhyoList工種, lst直接入力, dicTreeview_Err_カレント)
                End If
            End If

            '--------------------------------
            '相手方GrapeSSのSelectedItemChanged_Sub()を実行する
            '--------------------------------
            intSWGcSSRnum = -1
            '選択されたTreeView.Itemが、指定されたGcSS.Rowの最初のチェックID番号の一致するIDのTreeView.Itemを検索する
            Call _H2_Insatu_ViewModel1.Treeview_Jamp_設計書比較(
                e_NewValue, lst直接入力_対象, lst直接入力_対象,
                lstZenhyoList工種_対象, lstZenhyoList工種_対象, lstID_RecNo_対象, lstID_RecNo_対象, intSWGcSSRnum)
            ' Without a match on the 対象 side, the handler ends here and the tree selection marks
            ' below stay as they were.
            If intSWGcSSRnum < 0 Then Exit Sub
            GcSS_対象.FilterDescriptions.Clear()
            If intSWGcSSRnum > -1 And TabControl1.SelectedIndex = 0 Then
                HVM.TreeviewSelectedItemChanged_比較_Sub(
                    ToggleButton_Hyojikirikae, intSWGcSSRnum, GcSS_対象,
                    TreeView_対象.ItemsSource, lstZenhyoList工種_対象, lst直接入力_対象, dicTreeview_Err_対象)
            End If

            ' Takes the first ID in row 0's comma-separated レコードID. For example, "12,15" gives 12.
            ' It finds that tree item, selects it, clears the selection of the record stored from
            ' the previous call, and stores 12 for the next call. The same is then done for side
            ' 01.
            recTreeViewModel = _H2_Insatu_ViewModel1.TreeViewItem_Serch(glstTreeView_Model_00, CInt(Split(GcSS_00(0, "レコードID").Value, ",")(0)))
            If recTreeViewModel IsNot Nothing Then
                recTreeViewModel.IsSelected = True
                If _intSelectedRecNo_00 > -1 Then
                    recTreeViewModel = _H2_Insatu_ViewModel1.TreeViewItem_Serch(glstTreeView_Model_00, _intSelectedRecNo_00)
                    If recTreeViewModel IsNot Nothing Then
                        recTreeViewModel.IsSelected = False
                    End If
                End If

                _intSelectedRecNo_00 = CInt(Split(GcSS_00(0, "レコードID").Value, ",")(0))
            End If

            recTreeViewModel = _H2_Insatu_ViewModel1.TreeViewItem_Serch(glstTreeView_Model_01, CInt(Split(GcSS_01(0, "レコードID").Value, ",")(0)))
            If recTreeViewModel IsNot Nothing Then
                recTreeViewModel.IsSelected = True
                If _intSelectedRecNo_01 > -1 Then
                    recTreeViewModel = _H2_Insatu_ViewModel1.TreeViewItem_Serch(glstTreeView_Model_01, _intSelectedRecNo_01)
                    If recTreeViewModel IsNot Nothing Then
                        recTreeViewModel.IsSelected = False
                    End If
                End If
                _intSelectedRecNo_01 = CInt(Split(GcSS_01(0, "レコードID").Value, ",")(0))
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _intScrollF = 0
        End Try

    End Sub

    ''' <summary>
    ''' Helper that runs the same two steps as TreeviewSelectedItemChanged, with every list, grid
    ''' and tree passed in instead of being chosen from the stored tree name.
    ''' </summary>
    Private Sub Treeview_SelectedItemChanged_Sub(
        ByVal recTreeViewModel As TreeView_Model,
        ByRef GcSS_カレント As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,                   ByRef GcSS_対象 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
        ByVal lstZenhyoList_カレント As List(Of ZenhyoList),                                ByVal lstZenhyoList_対象 As List(Of ZenhyoList),
        ByRef TreeView_カレント As TreeView,                                                ByRef TreeView_対象 As TreeView,
        ByVal lstU000_U040_Kijyun_カレント As List(Of H2Classes.Model.Row_U000_U040),       ByVal lstU000_U040_Kijyun_対象 As List(Of H2Classes.Model.Row_U000_U040),
        ByVal dicID_RecNo_カレント As Dictionary(Of Integer, Integer),                      ByVal dicID_RecNo_対象 As Dictionary(Of Integer, Integer),
        ByVal dicTreeview_Err_カレント As Dictionary(Of Integer, String),                   ByVal dicTreeview_Err_対象 As Dictionary(Of Integer, String)
        )
        Dim intSWGcSSRnum As Integer
        Dim HVM = New H2_Insatu_ViewModel
        intSWGcSSRnum = -1

        ''======================================
        ''まず設定値のSelectedItemChanged_Sub処理する
        ''======================================
        GcSS_カレント.FilterDescriptions.Clear()
        ' Linear scan over the grid's list. A row matches when the first part of its レコードID is
        ' numeric and equals the item's RecNo. The loop does not stop at a match, so the last
        ' matching row wins. For example, rows 3 and 5 both starting with "7" and RecNo 7 give row
        ' 5.
        For intNo As Integer = 0 To lstZenhyoList_カレント.Count - 1
            '選択されたTreeView.Itemが、指定されたGcSS.Rowの最初のチェックID番号の一致するIDのTreeView.Itemを検索する
            If IsNumeric(Split(lstZenhyoList_カレント(intNo).レコードID, ",")(0)) AndAlso
                CDbl(Split(lstZenhyoList_カレント(intNo).レコードID, ",")(0)) = recTreeViewModel.RecNo Then
                intSWGcSSRnum = intNo
            End If
        Next

        If intSWGcSSRnum > -1 And TabControl1.SelectedIndex = 0 Then

            HVM.TreeviewSelectedItemChanged_比較_Sub(
                ToggleButton_Hyojikirikae, intSWGcSSRnum, GcSS_カレント,
                TreeView_カレント.ItemsSource, lstZenhyoList_カレント, lstU000_U040_Kijyun_カレント, dicTreeview_Err_カレント)
        End If

        '--------------------------------
        '相手方GrapeSSのSelectedItemChanged_Sub()を実行する
        '--------------------------------
        intSWGcSSRnum = -1
        '選択されたTreeView.Itemが、指定されたGcSS.Rowの最初のチェックID番号の一致するIDのTreeView.Itemを検索する
        GcSS_01.FilterDescriptions.Clear()
        ' The 対象 lists are passed before the カレント lists here, so the search runs from the other
        ' side and returns a row index in the 対象 grid.
        Call HVM.Treeview_Jamp_設計書比較(
            recTreeViewModel, lstU000_U040_Kijyun_対象, lstU000_U040_Kijyun_カレント,
            lstZenhyoList_対象, lstZenhyoList_カレント, dicID_RecNo_対象, dicID_RecNo_カレント, intSWGcSSRnum)
        If intSWGcSSRnum > -1 And TabControl1.SelectedIndex = 0 Then

            HVM.TreeviewSelectedItemChanged_比較_Sub(
                ToggleButton_Hyojikirikae, intSWGcSSRnum, GcSS_対象,
                TreeView_対象.ItemsSource, lstZenhyoList_対象, lstU000_U040_Kijyun_対象, dicTreeview_Err_対象)
        End If


    End Sub

#End Region

#Region "GridSplitter"

    Private Sub GridSplitter_DragCompleted(sender As Object, e As DragCompletedEventArgs)

    End Sub

#End Region


    Private Sub TreeView_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Late-bound read of the tree's Name. PreviewMouseDown fires before the tree changes its
        ' selection, so the selection handler sees the name of the tree just clicked. Selection
        ' changed without a mouse press keeps the previous name.
        gTreeView_Name = sender.name

    End Sub

    Private Sub H2_Insatu_GotFocus(sender As Object, e As RoutedEventArgs)

    End Sub

#Region "TreeView選択時の自動スクロールを止めるコードビハインドでの実装"
    Private Sub TreeViewItem_RequestBringIntoView(sender As Object, e As RequestBringIntoViewEventArgs)

        ' Marking the request handled stops the enclosing ScrollViewer from scrolling to each item
        ' when it is selected or focused.
        e.Handled = True
    End Sub

#End Region

#Region "行フリーズ"

    Private Sub Expander_Expanded(sender As Object, e As RoutedEventArgs)
        ' CType throws if the event source is not a TreeViewItem, so the Nothing check only covers
        ' a missing source.
        Dim item As TreeViewItem = CType(e.Source, TreeViewItem)
        If item IsNot Nothing Then
            ' Scrolls explicitly to the item that was just expanded, since automatic scrolling on
            ' selection is turned off above.
            item.BringIntoView()
        End If
    End Sub

#End Region

    Private Sub RibbonButton_比較_積上_Click(sender As Object, e As RoutedEventArgs)
        '------------------------------------------------------------------------------
        '積上比較開始
        '------------------------------------------------------------------------------
        Call 比較_積上()
    End Sub

    Private Sub RibbonButton_比較_発注図書_Click(sender As Object, e As RoutedEventArgs)
        '------------------------------------------------------------------------------
        '発注図書比較開始
        '------------------------------------------------------------------------------
        Call 比較_発注図書("")
    End Sub

    Private Sub 比較_積上()
        Try
            '------------------------------------------------------------------------------
            '設計書比較
            '------------------------------------------------------------------------------
            Dim cDic = New Common.Dictionary

            ' RibbonButton_比較_sub fills gdicPrm for the given mode, and False ends the command
            ' before anything is changed. 優先データ "00" makes side 00 the primary document.
            If RibbonButton_比較_sub("積上", gdicPrm) = False Then Exit Sub
            cDic.ValueSet(gdicPrm, "優先データ", "00")
            ' Flags from an earlier comparison are cleared on both trees before the new comparison
            ' sets them again.
            Call 比較_フラグクリア(glstTreeView_Model_00) '設計書比較選択のすべてのメニューとチェックBOXの選択制御
            Call 比較_フラグクリア(glstTreeView_Model_01) '設計書比較選択のすべてのメニューとチェックBOXの選択制御
            If _H2_Insatu_ViewModel1.設計書比較(
                "積上", glstTreeView_Model_00, glstTreeView_Model_01, glstU000_U040_Kijyun_00, glstU000_U040_Kijyun_01, gdicPrm) = False Then
                MessageBox.Show("設計書の比較に失敗しました。")
            End If
            ' Only TreeView01 is rebound after the comparison.
            TreeView01.ItemsSource = glstTreeView_Model_01

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try


    End Sub

    Private Sub 比較_発注図書(strMode As String, ByRef lstTreeView_Model_00 As List(Of TreeView_Model), ByRef lstTreeView_Model_01 As List(Of TreeView_Model), ByRef lstU000_U040_Kijyun_00 As List(Of H2Classes.Model.Row_U000_U040), ByRef lstU000_U040_Kijyun_01 As List(Of H2Classes.Model.Row_U000_U040), ByRef dicPrm As Dictionary(Of String, Object))
        '------------------------------------------------------------------------------
        '設計書比較
        '比較処理ボタンの関数によったり、チェックボックスの階層単位チェックの関数によったり
        '------------------------------------------------------------------------------
        Try
            ' The progress handler is attached only for the length of this comparison and removed
            ' in the Finally, which also runs on each early Exit Sub, so repeated runs do not
            ' stack handlers.
            AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
            Dim cDic = New Common.Dictionary
            If RibbonButton_比較_sub("発注", gdicPrm) = False Then
                Exit Sub
            End If

            ' At least one of the two order-document check boxes must be checked, since it decides
            ' which side is compared as the order document.
            If Not CheckBox_発注図書_1.IsChecked And Not CheckBox_発注図書_2.IsChecked Then
                MessageBox.Show("発注図書が選択されていません。" & vbCrLf &
                                "発注者から入手した、PDF又は、Excellファイルから、本システムの設計書自動読み込みを行って、まだ積算していない設計書にチェックを付けて再度実行してください。"
                                )
                Exit Sub
            End If

            cDic.ValueSet(gdicPrm, "優先データ", "00")
            Call 比較_フラグクリア(lstTreeView_Model_00) '設計書比較選択のすべてのメニューとチェックBOXの選択制御
            Call 比較_フラグクリア(lstTreeView_Model_01) '設計書比較選択のすべてのメニューとチェックBOXの選択制御
            Dim blnRET As Boolean = False
            ' With box 1 checked, side 00 is passed first as the primary data. Otherwise 優先データ
            ' becomes "01" and the 00 and 01 arguments are swapped, so side 01 leads the
            ' comparison.
            If CheckBox_発注図書_1.IsChecked = True Then
                blnRET = _H2_Insatu_ViewModel1.設計書比較(
                    "発注図書", lstTreeView_Model_00, lstTreeView_Model_01, lstU000_U040_Kijyun_00, lstU000_U040_Kijyun_01, dicPrm
                    )
            Else
                cDic.ValueSet(gdicPrm, "優先データ", "01")
                blnRET = _H2_Insatu_ViewModel1.設計書比較(
                    "発注図書", lstTreeView_Model_01, lstTreeView_Model_00, lstU000_U040_Kijyun_01, lstU000_U040_Kijyun_00, dicPrm
                    )

            End If
            If blnRET = False Then
                MessageBox.Show("設計書の比較に失敗しました。")
            ElseIf strMode <> "階層単位チェック" Then
                ' ItemsSource is set to Nothing first because assigning the same list instance
                ' again would not make the tree rebuild its items, and the comparison changes
                ' those items in place.
                TreeView00.ItemsSource = Nothing
                TreeView01.ItemsSource = Nothing
                TreeView00.ItemsSource = lstTreeView_Model_00
                TreeView01.ItemsSource = lstTreeView_Model_01
            End If


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
        End Try
    End Sub

#End Region

End Class
