' Event handlers and routines for the code reassignment (コード付替) tab of the H2_Insatu window. Edits
' in the pattern grid are copied into _dicコード付替, a dictionary of pattern entries keyed by pattern
' ID, and the pattern combo box list is rebuilt after each change. A ribbon button reloads the
' design document, commits pending definition edits, checks the selected pattern and then calls
' Code_Tukekae to apply or revert the reassignment. Code_Tukekae rebuilds the tree view and the
' table list, reports progress and stops when gintEsc becomes 2. A load button merges patterns
' read from a file into the same dictionary.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Kihon.KihonKensaku
Imports H2.Kihon.KihonKensaku.VM
Imports H2.Kihon.View
Imports H2.Kihon.ViewModel
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.WPF.Design
Imports SkClasses.Common
Imports SkClasses.WPF.Windows


Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "一覧Class"

#End Region

#Region "コードタブ"

    Private Sub CheckBox_CodeTukekae_Click(sender As Object, e As RoutedEventArgs)

        Dim viewModelPatern As H2_Insatu_ViewModelPatern = New H2_Insatu_ViewModelPatern
        Dim viewModelCodeTukekae As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae

        '' チェックボックス　仕訳コードを出力する
        Dim blnSyanaiF As Boolean
        ' IsChecked is nullable, so an unchecked or indeterminate box both give True here, and
        ' only a checked box gives False.
        If Me.CheckBox_CodeTukekae_Syanai.IsChecked = True Then
            blnSyanaiF = False
        Else
            blnSyanaiF = True
        End If
        ' The current grids are written back into _dicコード付替 using the inverted flag, before the
        ' full redisplay below reads that dictionary.
        viewModelCodeTukekae.CodeTukekaeUpdate(_dicコード付替, Me.GcSSCodeTukekaePatern, Me.GcSSCodeTukekaeTeigi, _strOldPatternID, "パターンID", blnSyanaiF)

        Call GcSSCodeTukekaeHyoji_All(_コード付替パターンID, _dicコード付替, _lstT400)

        '' コンボボックス
        Dim Row_Select = Me.h2select_CodeTukekaePatern.SelectedItem
        ' With no combo selection the focus step is skipped. Otherwise the selected ID is used
        ' directly as a dictionary key, so that pattern must already exist in _dicコード付替.
        If Not Row_Select Is Nothing Then
            viewModelCodeTukekae.set_GcSSCodeTukekaeTeigiFocusChange(Me.GcSSCodeTukekaeTeigi, _dicコード付替(Row_Select.ID)("分類1"), Me.CheckBox_CodeTukekae_Syanai)
        End If

    End Sub

    Private Sub GcSSCodeTukekaePatern_CellEditEnding(sender As Object, e As SpreadCellEditEndingEventArgs)

        Dim gcSS As GcSpreadGrid
        gcSS = DirectCast(sender, GcSpreadGrid)
        Dim rowindex As Integer = gcSS.ActiveRowIndex
        Dim columnIndex As Integer = gcSS.ActiveColumnIndex
        ' Combo box cells get a SelectionChanged handler while editing, and it is detached here
        ' when the edit ends. If the editor cannot be cast, the handler returns at once and also
        ' skips the ID check below.
        If TypeOf gcSS(rowindex, columnIndex).InheritedCellType Is ComboBoxCellType Then
            Dim cbox As GrapeCity.Windows.SpreadGrid.Editors.GcComboBox = TryCast(gcSS.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If cbox Is Nothing Then
                Exit Sub
            End If
            RemoveHandler cbox.SelectionChanged, AddressOf gcspCodetukekaePatern_SelectionChanged
        End If

        ' Only a committed or confirmed edit of the パターンID column is checked, and only when the
        ' editor is a text box.
        If e.EditAction <> SpreadEditAction.Cancel Then
            Dim viewModel As H2_Insatu_ViewModelPatern = New H2_Insatu_ViewModelPatern
            If gcSS.ActiveColumn.Name = "パターンID" Then
                Dim cell As GrapeCity.Windows.SpreadGrid.Editors.GcTextBox = TryCast(gcSS.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcTextBox)
                If cell IsNot Nothing Then

                    Dim intRetuCd As Integer
                    ' GcSSIDCheck receives the typed text, the cell's previous ID and its 分類1
                    ' value. It returns 1 to leave the edit as is, 0 to rename the entry, and 2 to
                    ' cancel the edit.
                    intRetuCd = viewModel.GcSSIDCheck(_dicコード付替, cell.Text, gcSS(rowindex, "パターンID").Value, gcSS(rowindex, "分類1").Value)
                    Select Case intRetuCd
                        Case 1
                            '抜ける
                            Exit Sub
                        Case 0
                            '登録を上書する場合、すでに登録されているコード付替定義を削除し、新規で登録する。
                            Dim _dicDic As New Dictionary
                            Dim dicCopy As New Dictionary(Of String, Object)
                            _dicDic.dicCopy(dicCopy, _dicコード付替(gcSS(rowindex, columnIndex).Value))
                            _dicコード付替.Remove(gcSS(rowindex, columnIndex).Value)
                            _dicコード付替.Add(cell.Text, dicCopy)
                            _strPattern_OldCellValue = cell.Text
                        Case 2
                            'キャンセルする場合
                            e.Cancel = True
                            Exit Sub
                        Case Else
                            MessageBox.Show("戻り値が不正です")
                    End Select

                End If
            End If
        End If
    End Sub

    Private Sub GcSSCodeTukekaePatern_Click(sender As Object, e As RoutedEventArgs)

        ' Only clicks in the 表示 column are handled. The row's check state is copied into its
        ' dictionary entry so that the combo box list matches the grid.
        If GcSSCodeTukekaePatern.ActiveColumn.Name = "表示" Then

            If _dicコード付替.ContainsKey(GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, "パターンID").Value) Then
                _dicコード付替(GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, "パターンID").Value)("表示") = GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, "表示").Value
                Call _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(Me.h2select_CodeTukekaePatern, _dicコード付替)
            End If
        End If

    End Sub

    Private Sub GcSSCodeTukekaePatern_InitializingNewItem(sender As Object, e As GrapeCity.Windows.SpreadGrid.InitializingNewItemEventArgs)
        ' New rows start as visible user patterns, the same defaults CellBeginEdit applies to rows
        ' that have none.
        DirectCast(e.NewItem, ItiranPaternClaas).表示 = True
        DirectCast(e.NewItem, ItiranPaternClaas).分類1 = "ユーザー"

    End Sub

    Private Sub GcSSCodeTukekaePatern_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
        ' Reentrancy guard. Any CellEditEnded raised while GcSSPaternCellEditEnded runs
        ' returns at once. Finally resets the flag even when an exception is caught.
        If _intCopyF = 1 Then
            Exit Sub
        End If
        Try

            ' The flag is set before GcSSPaternCellEditEnded runs because that call can edit cells
            ' and raise this event again.
            Dim viewModel As H2_Insatu_ViewModelPatern = New H2_Insatu_ViewModelPatern
            _intCopyF = 1
            Call viewModel.GcSSPaternCellEditEnded(Me.GcSSCodeTukekaePatern, _dicコード付替, _strOldPatternID, e.CellPosition.Row, e.CellPosition.ColumnName, gstrWorkExcelFileFullPath, Me.CheckBox_CodeTukekae_Hyoji, Me.CheckBox_CodeTukekae_Syanai)
            ' Besides the view model's handling, 分類2 and 分類3 edits are copied into the row's
            ' dictionary entry and the combo list is refreshed. The row is taken from
            ' ActiveRowIndex, not from e.CellPosition.
            If e.CellPosition.ColumnName = "分類2" Or e.CellPosition.ColumnName = "分類3" Then
                If _dicコード付替.ContainsKey(GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, "パターンID").Value) Then
                    _dicコード付替(GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, "パターンID").Value)(e.CellPosition.ColumnName) = GcSSCodeTukekaePatern(GcSSCodeTukekaePatern.ActiveRowIndex, e.CellPosition.ColumnName).Value
                    Call _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(Me.h2select_CodeTukekaePatern, _dicコード付替)
                End If
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _intCopyF = 0
        End Try
    End Sub

    Private Sub GcSSCodeTukekaePatern_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)
        Dim GcSS As GcSpreadGrid = DirectCast(sender, GcSpreadGrid)

        ' While a row has no pattern ID, the active cell is moved to that row's パターンID column, so
        ' the ID is entered before other fields.
        If GcSS(GcSS.ActiveRowIndex, "パターンID") Is Nothing Then
            GcSS.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition((GcSS.ActiveRowIndex), "パターンID")
        End If

        If GcSS(GcSS.ActiveRowIndex, "パターンID").Value = "" Then
            GcSS.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition((GcSS.ActiveRowIndex), "パターンID")
        End If

        ' Rows without 表示 or 分類1 get the same defaults as InitializingNewItem.
        If GcSS(GcSS.ActiveRowIndex, "表示").Value Is Nothing Then
            GcSS(GcSS.ActiveRowIndex, "表示").Value = True
        End If

        If GcSS(GcSS.ActiveRowIndex, "分類1").Value Is Nothing Then
            GcSS(GcSS.ActiveRowIndex, "分類1").Value = "ユーザー"
        End If
    End Sub

    Private Sub RibbonButton_Tukekaejiko_Click(sender As Object, e As RoutedEventArgs)
        Try
            Me.Cursor = Cursors.Wait
            ' The window stays disabled for the whole run. Each early exit below re-enables it
            ' itself, because the Finally block does not.
            _H2_Insatu_ViewModel1.GamenIsEnable(False, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)
            _intSakuseiF = 0   ''一旦対象設計書を再読込し、保持している設計書情報を最新にする。
            Call SekeisyoYomikomi(_intSekeisyoNo, _intSekisanNo, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, _dsSekkeisyo, _dsSagyo, _dic定数, _dic帳票, _
                                  _パターンID, _dicL002_L003)

            ' Commits any half-typed definition cell so the reassignment sees it.
            Me.GcSSCodeTukekaeTeigi.CommitCellEdit(True)

            Dim rowSelect As H2Classes.Model.Row_Select_Base = Me.h2select_CodeTukekaePatern.SelectedItem
            ' A missing selection does not stop the run. Only a selected ID that is absent from
            ' _dicコード付替 does.
            If Not rowSelect Is Nothing AndAlso Not _dicコード付替.ContainsKey(rowSelect.ID) Then
                MessageBox.Show("指定されたコード付替パターンが空白、またはまだ、登録されていません。")
                _H2_Insatu_ViewModel1.GamenIsEnable(True, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)
                Exit Sub
            End If

            ' Both the reassign and revert buttons share this handler and are told apart by the
            ' sender's name, trimmed and compared in lower case. Revert passes 1 to Code_Tukekae,
            ' reassign passes 0.
            If Trim(LCase(sender.name)) = Trim(LCase("RibbonButton_TukekaeModosu")) Then
                If MessageBox.Show("付け替えたコードを「元に戻す」を実行すると、手入力で変更したコードもすべて元の状態になります。注意してください。" + vbCrLf +
                                  "元の状態とは、プログラムが自動的にコード付けを行った状態です。", "元に戻す", System.Windows.MessageBoxButton.YesNo) = MessageBoxResult.No Then

                    _H2_Insatu_ViewModel1.GamenIsEnable(True, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)
                    Exit Sub
                End If
                Call Code_Tukekae(1, _dicL005)
            Else
                If MessageBox.Show("コード付替を実行すると、手入力で変更したコードも変更されます。" + vbCr + vbCr + "実行してよろしいですか？", "確認", System.Windows.MessageBoxButton.YesNo) = MessageBoxResult.No Then
                    _H2_Insatu_ViewModel1.GamenIsEnable(True, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)
                    Exit Sub
                End If

                Call Code_Tukekae(0, _dicL005)
            End If

            ' The flag stays 1 only while the box is set, so the checked handler ignores this
            ' programmatic change.
            _intKisotankaHyojiF = 1 ''イベント　Sub CheckBox_KisotankaHyoji_Checked(sender As Object, e As RoutedEventArgs)　実行しないようにする
            Me.CheckBox_KisotankaHyoji.IsChecked = True     '' 標準単価表示はする
            _intKisotankaHyojiF = 0
            ''                                           単価が変わる
            _H2_Insatu_ViewModel1.GamenIsEnable(True, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            _H2_Insatu_ViewModel1.GamenIsEnable(True, Me.Grid_View, Me.Ribbon, Me.TabControl0, Me.TabControl1, Me.StackPanel_ChyohyoPatern, Me.Grid_ChyohyoPaternHenko)
        Finally
            ' These steps run on success, on an early exit and on an exception. The progress panel
            ' is hidden even when Code_Tukekae left it visible by stopping early.
            Me.StackPanel_progress.Visibility = Visibility.Collapsed
            gintEsc = 0
            ' Queued at ApplicationIdle so it runs after rendering. Switching TabControl0 to 0 and
            ' then to 11 forces a selection change on tab 11. The wait cursor set at the start is
            ' restored only here, so every exit path ends with the arrow cursor.
            Me.Dispatcher.BeginInvoke(Sub() ''コードタブが描画されるのにずいぶん時間がかかるのでどうにかするため。
                                          Me.TabItemCodeTukekae.Visibility = Visibility.Visible
                                          Me.TabControl0.SelectedIndex = 0
                                          '初期表示等がすべて完了した後に、セルクリックとみなし、データを取得する  ''編集＆ボタン
                                          Me.TabControl0.SelectedIndex = 11
                                          Me.Cursor = Cursors.Arrow
                                          Me.StackPanel_ChyohyoPatern.IsEnabled = False   ''2022/07/06 追加分　パターンを選択していないのでパターンを触れないようにする
                                      End Sub, System.Windows.Threading.DispatcherPriority.ApplicationIdle)

        End Try

    End Sub

    ''' <summary>
    ''' 設計書単位のコード付替を行う。
    ''' </summary>
    ''' <param name="intModosuF">1:元に戻す</param>
    ''' <param name="dicL005"></param>
    ''' <param name="lstU000_U040_Kijyun">設計書単位のコード付替後であることが必用。　コード付替も加味された内容が返される　</param>
    Sub Code_Tukekae(ByVal intModosuF As Integer, ByVal dicL005 As Dictionary(Of Integer, String), ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040))

        ' コード付替定義 falls back to an empty string when the current pattern entry has no such key.
        ' The entry for _コード付替パターンID itself must exist, or the lookup throws.
        Dim Dictionary1 As Dictionary = New Dictionary()
        Dim viewModel As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae()
        Dim コード付替定義 As String = Dictionary1.ValueGet(_dicコード付替(_コード付替パターンID), "コード付替定義", "")

        Dim lstT400 As New List(Of DataSet_Sonota.T400Row)

        '零細実装対応　＊＊注意点　設計書単位に一回実行されているのでパターン変更後は実行されていない事柄を実行
        Call viewModel.CodeTukekaeHyoji(_dicコード付替, コード付替定義, Nothing, Me.GcSSCodeTukekaeTeigi, Me.CheckBox_CodeTukekae_Hyoji, Me.CheckBox_CodeTukekae_Syanai, Me.TabControl1, Me.TabItemCodeTukekae, _コード付替パターンID, "", lstT400)

        ''更新された「lstU000_U040_Kijyun」を戻すため
        _lstU000_U040_Kijyun = lstU000_U040_Kijyun

        Code_Tukekae(intModosuF, dicL005)

        lstU000_U040_Kijyun = _lstU000_U040_Kijyun

    End Sub

    Sub Code_Tukekae(ByVal intModosuF As Integer, ByVal dicL005 As Dictionary(Of Integer, String))

        ' The TabControl1 selection is saved so it can be restored on success and in Finally,
        ' because the steps below switch it to 0.
        Dim intSelectedIndex As Integer = Me.TabControl1.SelectedIndex
        Dim ret As Boolean
        Dim dicFukaCode As Dictionary(Of Decimal, String)

        Try
            ' gintEsc is set to 1 while work runs. After each progress step, a value of 2 ends the
            ' run at once, leaving the progress panel visible for the caller to hide.
            gintEsc = 1
            ''ツリービュー・カスタム帳表土日月・帳表表示パターン作成
            Call TreeView_Make_All(2)

            'ub 5.一括作成時の動作を変更する
            dicFukaCode = New Dictionary(Of Decimal, String)
            Dim P0001 As New TemplateProperty
            '帳票データ作成 -------------------------------------------------------------------------
            P0001.帳票種類 = PrintType.見積書

            Dim clsSeKeisyo As H2Classes.ViewModel.SeKeisyo = New H2Classes.ViewModel.SeKeisyo ''出力する経費を判断して、負荷コードを取得する処理を共通化したためインスタンスを作成
            ' dicFukaCode is filled from the expense grid with the option that leaves out detail
            ' rows whose amount is zero.
            clsSeKeisyo.MakeDicItiran(dicFukaCode, Me.GcSS_00, "経費明細金額0円行の出力=出力しない", _dicL002_L003, _lstU000_U040_Taisyo, _dic定数)
            '---------------------------------------

            Me.StackPanel_progress.Visibility = Visibility.Visible
            Call Progress_Change(10, "10%")
            If gintEsc = 2 Then Exit Sub

            Dim viewModel As H2_Insatu_ViewModelCodeTukekae = New H2_Insatu_ViewModelCodeTukekae()
            ' Removing each handler before adding it keeps one subscription per event. This
            ' matters for Me.ProgressBaer_changed, which would otherwise gain a handler on every
            ' call.
            RemoveHandler viewModel.ProgressBaer_changed, AddressOf Me.Progress_Change
            AddHandler viewModel.ProgressBaer_changed, AddressOf Me.Progress_Change
            RemoveHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change
            AddHandler Me.ProgressBaer_changed, AddressOf Me.Progress_Change

            Me.TabControl1.SelectedIndex = intSelectedIndex
            ' intModosuF is passed through, so the same routine either reassigns or restores the
            ' automatically assigned codes. A False result stops the run before the list is
            ' rebuilt.
            ret = viewModel.H2_CodeTukekae_Main(_dicTreeExpand, _dicTreeCheck, Me.TreeViewKaiso, True, P0001, _lstZenhyoList, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, Me.GcSSCodeTukekaeTeigi, Me.GcSS_00, _dic定数, intModosuF, _intSekeisyoNo, _intSekisanNo(0), Me.RibbonComboBox_TreeHeder.Text, _dicItiranAll, dicL005, _dicL002_L003)
            If ret = False Then Exit Sub

            '下の関数でSpreadが正しい状態で表示されるために　コード付替を行う
            ''選択している出力テンプレートの帳表、表表示パターンごととする 一覧データ作成 ---------
            Me.TabControl1.SelectedIndex = 0
            ' The grid is bound to the full list before the table list is rebuilt from the tree
            ' that already exists, as the True argument requests.
            Me.GcSS_00.ItemsSource = _lstZenhyoListAll

            Call Progress_Change(90, "90%")
            If gintEsc = 2 Then Exit Sub

            ''第一引数をTRUEとし、すでに作成されているツリービューを使用して作成する
            Me.TabControl1.SelectedIndex = 0    '' ガクつき対応
            ret = _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(True, P0001, _lstZenhyoList, _lstU000_U040_Kijyun, Me.RibbonComboBox_TreeHeder.Text, _dicItiranAll, _dic定数)
            If Not ret Then MessageBox.Show("表の一覧作成に失敗しました。")

            Call Progress_Change(95, "95%")
            If gintEsc = 2 Then Exit Sub

            ret = _H2_Insatu_ViewModel1.SentakuSyuturyoku(Me.GcSS_00, Global_Variable.Program_Mode)
            If Not ret Then MessageBox.Show("表の一覧作成の表示に失敗しました。")

            ' The list is prepared, sorted into GcSS_00 and then used to rebuild the full tree.
            ' The last step also passes 0 to TreeView_Make_All, where the first step passed 2.
            Call ZenhyoList_Tumiage_Select_Pre()

            '一覧ソート
            Call _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(_lstZenhyoList, Me.GcSS_00)

            Call Progress_Change(98, "98%")
            If gintEsc = 2 Then Exit Sub

            Call TreeView_Make_All(0)             '全表作成

            Me.TabControl1.SelectedIndex = intSelectedIndex
            Call Progress_Change(100, "完了")
            Me.StackPanel_progress.Visibility = Visibility.Collapsed

        Catch ex As Exception
            ' Failures are logged as warnings to both the event log and the file log, and are not
            ' shown to the user.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Me.TabControl1.SelectedIndex = intSelectedIndex

        End Try
    End Sub

    Private Sub Button_Tukekae_Yomikomi_Click(sender As Object, e As RoutedEventArgs)

        Try
            Dim Dictionary1 As Dictionary = New Dictionary()
            ' The file dialog's start folder comes from the settings dictionary, with an empty
            ' default when the key is absent.
            Dim 初期フォルダー As String = Dictionary1.ValueGet(_dic設定値, "コード付替初期フォルダー", "")

            Dim lst As New Dictionary(Of String, Object)
            Dim blnSettei As Boolean = False
            ' The pattern file, with kind コード付替 and extension ctt, is read into lst. A failed read
            ' shows a message, and Finally still restores the cursor.
            If Not _H2_Insatu_ViewModel1.PaternYomikomi(初期フォルダー, "コード付替", "ctt", lst, blnSettei) Then
                MessageBox.Show("パターンの読込に失敗しました")
                Exit Sub
            End If

            Me.Cursor = Cursors.Wait
            Dim P_Syu As String = ""
            For Each DictionaryEntry1 As KeyValuePair(Of String, Object) In lst
                ' Entries with string values are skipped, and only non-string values are merged in
                ' as pattern definitions.
                If TypeOf DictionaryEntry1.Value Is String Then

                Else
                    ' An existing ID is overwritten only after the user agrees. Answering No
                    ' leaves that entry as it was and moves on to the next.
                    If _dicコード付替.ContainsKey(DictionaryEntry1.Key) Then
                        If MessageBox.Show("コード付替定義[" & DictionaryEntry1.Key & "]はすでに存在します。上書きしますか", "付替コードの読み込み", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                            Continue For
                        End If
                    End If
                    Dictionary1.ValueSet(_dicコード付替, DictionaryEntry1.Key, DictionaryEntry1.Value)
                    ' P_Syu holds the last merged ID, so it stays empty only when nothing was
                    ' merged, and then the redisplay is skipped.
                    P_Syu = DictionaryEntry1.Key
                End If
            Next

            If P_Syu <> "" Then
                Dim viewModel_Patern As New H2_Insatu_ViewModelPatern 'パターン変更
                Call GcSSCodeTukekaeHyoji_All(_コード付替パターンID, _dicコード付替, _lstT400)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        Finally


            ' Placed in Finally so the wait cursor is cleared after an exception or an early exit
            ' as well.
            Me.Cursor = Cursors.Arrow

        End Try

    End Sub

#End Region

End Class
