' Handles the window's tab switches, the report-pattern combo, opening a setting combo by its
' label, and manual changes to the orderer (発注者) combo, all working on the shared
' _Kihon_ViewModel. The tab handler detaches itself while it changes visibility, enablement and
' focus, then reattaches through the dispatcher so that selection changes made during the switch
' do not re-enter it. When the user picks an orderer, the handler stores the chosen master,
' recomputes the 歩掛 date and then takes one of three routes: start a deferred automatic read,
' reconcile an earlier automatic-read result with the manual choice, or pass the master's defaults
' into the combos. Most methods log exceptions as warnings to both the event log and the file log
' instead of rethrowing them.
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kihon.Kihon_ViewModel
Imports System.Windows.Media
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkUtil

Partial Public Class Kihon_View
    Inherits Window
    Implements IDisposable

    ''' <summary>
    ''' Acts only when the event's first added item is a TabItem. SelectionChanged is a routed
    ''' event, so changes bubbling up from nested selectors such as combo boxes also arrive here and
    ''' are filtered out.
    ''' </summary>
    Private Sub TabControl_Kihon_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            If e.AddedItems.Count > 0 AndAlso TypeOf e.AddedItems(0) Is TabItem Then
                ' Exits while the named elements are not yet assigned, which can happen when the
                ' event fires during window construction.
                If StackPanel_積算切替 Is Nothing Then Exit Sub
                ' Detaching first keeps selection changes caused by the code below from
                ' re-entering this handler. It is reattached at the end, and also in the Catch
                ' block so that an exception cannot leave the tab control without its handler.
                RemoveHandler TabControl_Kihon.SelectionChanged, AddressOf TabControl_Kihon_SelectionChanged

                Dim selecteditem4 As TabItem = DirectCast(DirectCast(sender, TabControl).SelectedItem, TabItem)
                ' Group1_5 is shown for every tab by default. Only the 複数設計書 branch collapses it
                ' again, through 複数工事Tab表示.
                Group1_5.Visibility = Visibility.Visible
                ' Matches the selected tab's Name against the named TabItems. A tab that matches
                ' no case gets only the shared background update and the handler reattachment.
                Select Case selecteditem4.Name
                    Case TabItem_SoukatuJyouhou.Name
                        ' Every branch except the 工事情報 one clears _motoTabItem and hides the
                        ' preview.
                        _motoTabItem = Nothing
                        ShowPreview(False)
                        Me.Button_NextStep.Visibility = Visibility.Hidden
                        Me.Button_BackStep.Visibility = Visibility.Visible

                        ' Updates the summary background from the active 積算 record's ID.
                        update積算表現_背景色(_Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID)
                        Me.Tab_変更出来高設計.IsEnabled = True
                        Me.Tab_履歴.IsEnabled = False
                        Me.StackPanel_積算切替.Visibility = Visibility.Visible

                        前回選択帳票パターンID = Me._Kihon_ViewModel.Selected_帳票パターン.ID
                        ' In the IH layout, tm_Haccyusya is started if the orderer combo is
                        ' loaded, visible and still empty. ApplicationIdle priority delays this
                        ' check until layout and pending input have been processed.
                        If Me.IsLayout_IH() = True Then
                            Dispatcher.BeginInvoke(Sub()
                                                       Try
                                                           If Me.Select_View_ComboBox_Haccyuusya.IsLoaded And Me.Select_View_ComboBox_Haccyuusya.IsVisible Then
                                                               If Me.Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                                                                   Me.tm_Haccyusya.Start()
                                                               End If
                                                           End If
                                                       Catch ex As Exception
                                                           myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                           myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                       End Try
                                                   End Sub, Windows.Threading.DispatcherPriority.ApplicationIdle
                                                  )
                        End If


                    Case TabItem_経費.Name
                        _motoTabItem = Nothing
                        ShowPreview(False)

                        Me.Tab_変更出来高設計.IsEnabled = True
                        Me.Tab_履歴.IsEnabled = False
                        Me.StackPanel_積算切替.Visibility = Visibility.Visible

                        ' Chooses the key used to filter the 経費区分 items. The selected calculation
                        ' setting's keyword wins when it is non-blank. With no setting selected,
                        ' or a blank keyword, the orderer master's KeihiKubunRule is used instead.
                        Dim keihiKubunRuleKey As String
                        If Me._Kihon_ViewModel.Selected_計算設定 Is Nothing OrElse
                            String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード) Then
                            keihiKubunRuleKey = Me._Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                        Else
                            keihiKubunRuleKey = Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                        End If

                        If String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.自動読込_経費区分_確定KeyWord) = False Then
                            ComboBox_経費区分_filter_and_Select(keihiKubunRuleKey, Me._Kihon_ViewModel.Selected_経費区分, False)
                        Else
                            ComboBox_経費区分_filter_and_Select(keihiKubunRuleKey, Me._Kihon_ViewModel.Selected_経費区分, False)
                        End If

                    Case TabItem_KoujiJyouhou.Name
                        帳票関連初期化()

                        Me.Tab_変更出来高設計.IsEnabled = False
                        Me.Tab_履歴.IsEnabled = False
                        Me.StackPanel_積算切替.Visibility = Visibility.Collapsed

                        ' Sets the tab control background to white for this tab before the shared
                        ' background update after the Select Case.
                        TabControl_Kihon.Background = New SolidColorBrush(Colors.White)

                        ' Focuses the 工事情報 grid and starts editing at row 0, column 2 so the user
                        ' can type immediately. Loaded priority waits until the tab content has
                        ' been laid out, and IsLoaded skips the step if the grid is not yet in the
                        ' visual tree.
                        Dispatcher.BeginInvoke(Sub()
                                                   Try
                                                       If Me.GcSpreadGrid_工事情報.IsLoaded Then
                                                           Me.GcSpreadGrid_工事情報.Focus()
                                                           Me.GcSpreadGrid_工事情報.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, 2)
                                                           Me.GcSpreadGrid_工事情報.BeginEdit()
                                                       End If
                                                   Catch ex As Exception
                                                       myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                       myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                   End Try
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)

                    Case TabItem_複数設計書.Name
                        _motoTabItem = Nothing
                        ShowPreview(False)
                        複数工事Tab表示()
                    Case TabItem_KojiInfo.Name
                        _motoTabItem = Nothing
                        ShowPreview(False)
                        ' The button visibility here is the reverse of the 総括 tab's: NextStep is
                        ' shown and BackStep is hidden.
                        Me.Button_NextStep.Visibility = Visibility.Visible
                        Me.Button_BackStep.Visibility = Visibility.Hidden
                        ' Does the same grid focus and edit as the 工事情報 tab, but at SystemIdle
                        ' priority, so it runs after all other queued dispatcher work.
                        Dispatcher.BeginInvoke(Sub()
                                                   Try
                                                       If Me.GcSpreadGrid_工事情報.IsLoaded Then
                                                           Me.GcSpreadGrid_工事情報.Focus()
                                                           Me.GcSpreadGrid_工事情報.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, 2)
                                                           Me.GcSpreadGrid_工事情報.BeginEdit()
                                                       End If
                                                   Catch ex As Exception
                                                       myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                       myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                                                   End Try
                                               End Sub, Windows.Threading.DispatcherPriority.SystemIdle)

                End Select

                ' Runs for every TabItem selection, after the branch-specific changes.
                TabControl_Kihon_Selected_Background_Change()

                ' Removing before adding ensures the handler ends up attached exactly once. Loaded
                ' priority runs this after the current event finishes but before the
                ' ApplicationIdle and SystemIdle callbacks queued above.
                Dispatcher.BeginInvoke(Sub()
                                           RemoveHandler TabControl_Kihon.SelectionChanged, AddressOf TabControl_Kihon_SelectionChanged
                                           AddHandler TabControl_Kihon.SelectionChanged, AddressOf TabControl_Kihon_SelectionChanged
                                       End Sub, Windows.Threading.DispatcherPriority.Loaded)
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            ' Reattaches the handler on the error path as well, since it was detached before the
            ' failure.
            Dispatcher.BeginInvoke(Sub()
                                       RemoveHandler TabControl_Kihon.SelectionChanged, AddressOf TabControl_Kihon_SelectionChanged
                                       AddHandler TabControl_Kihon.SelectionChanged, AddressOf TabControl_Kihon_SelectionChanged
                                   End Sub, Windows.Threading.DispatcherPriority.Loaded)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the window's state into the embedded Kihon_View_工事費1 control: the design instance,
    ''' the 経費区分 and 計算設定 combo view models with their filter rules, the tab header as Tag, and the
    ''' 新規/変更 mode. Displayed() is called only after all of these are assigned.
    ''' </summary>
    Private Sub 複数工事Tab表示()

        ' This collapse stays in effect until the next tab switch makes Group1_5 visible again.
        Me.Group1_5.Visibility = Visibility.Collapsed
        Me.Kihon_View_工事費1._T030_設計書インスタンス = _Kihon_ViewModel.T030_設計書インスタンス
        Me.Kihon_View_工事費1.Select_経費区分_ViewModel = Me.Select_View_ComboBox_経費区分.ViewModel
        Me.Kihon_View_工事費1.Select_経費区分_filterRule = Me.Select_View_ComboBox_経費区分.filterRule
        Me.Kihon_View_工事費1.Select_計算設定_ViewModel = Me.Select_View_ComboBox_KeisanSettei.ViewModel
        Me.Kihon_View_工事費1.Select_計算設定_filterRule = Me.Select_View_ComboBox_KeisanSettei.filterRule
        Me.Kihon_View_工事費1.Tag = TabItem_複数設計書.Header
        Me.Kihon_View_工事費1._表示モード_新規or変更 = _表示モード_新規or変更
        Kihon_View_工事費1.Displayed()
    End Sub
    ''' <summary>
    ''' Builds the report-pattern combo on the first call and re-selects its item whenever the
    ''' chosen pattern has changed. Returns True on success, or False after logging any exception.
    ''' </summary>
    Private Function 帳票関連初期化() As Boolean
        Try

            ' A missing ViewModel on the combo marks it as not yet built, so the parameter read
            ' and item loading run only once.
            If Me.Select_View_ComboBox_CyouhyouPattern.ViewModel Is Nothing Then
                Dim dataset_sagyo As DataSet_Sagyo
                Dim _dataset_sekkei As DataSet_Sekkeisyo
                Dim dataset_hyoujun As DataSet_Hyoujyun
                Dim dataset_user As DataSet_User

                ' Reads the shared data sets from Application.Current.Properties. TryCast yields
                ' Nothing for a missing key or a value of another type instead of throwing.
                dataset_sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
                _dataset_sekkei = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
                dataset_hyoujun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
                dataset_user = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)

                Dim viewModel_innsatu As New ViewModel_Innsatu

                Dim strInnsatuSyubetu As String = "印刷"
                ' DicPrmRead with the 印刷 kind receives _dic帳票, which the combo's view model is
                ' built from below, plus five fresh empty dictionaries. A False result throws, and
                ' the Catch block below turns that into a False return.
                If Not (viewModel_innsatu.DicPrmRead(strInnsatuSyubetu,
                            Me._Kihon_ViewModel._dic帳票,
                            New Dictionary(Of String, Object),
                            New Dictionary(Of String, Object),
                            New Dictionary(Of String, Object),
                            New Dictionary(Of String, Object),
                            New Dictionary(Of String, Object),
                            Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.設計書No,
                                _dataset_sekkei,
                                dataset_sagyo,
                                dataset_hyoujun,
                                dataset_user,
                                Global_Variable.Sekkeisyo_Data,
                                ""
                            )) Then
                    Throw New ApplicationException("dic帳票 dicコード付替 dic設定値の読込に失敗しました")
                End If
                If bln速度チェックログ書出し = True Then
                    ' Timing log line, written only when bln速度チェックログ書出し is set. Milliseconds are
                    ' appended unpadded, so 7 ms after 10:15:30 prints as 10:15:30:7.
                    myFilelog.Append(Chr(9) & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & "  DicPrmRead 完了 ", EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                End If
                ' Creates the combo's view model from the dictionary just read, then loads its
                ' items.
                Me.Select_View_ComboBox_CyouhyouPattern.ViewModel = New H2.Select.Select_ViewModel_CyouhyouPattern(Me._Kihon_ViewModel._dic帳票)
                Me.Select_View_ComboBox_CyouhyouPattern.getItemsSource()

                If bln速度チェックログ書出し = True Then
                    myFilelog.Append(Chr(9) & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & "  Select_View_ComboBox_CyouhyouPattern.getItemsSource() 完了 ", EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
                End If

                前回選択帳票パターンID = "999999999999999"

            End If
            ' Re-selects only when the current pattern ID differs from the remembered one. On the
            ' first build that value was just overwritten, so re-selection runs in the usual case.
            If 前回選択帳票パターンID <> Me._Kihon_ViewModel.Selected_帳票パターン.ID Then

                Dim selectedCyouhyouPattern As Row_CyouhyouPatternMaster
                ' Fallback order for the pattern: first the selected pattern if its ID is set;
                ' otherwise the design document's pattern; and if that ID is blank, the orderer
                ' master's pattern.
                If Me._Kihon_ViewModel.Selected_帳票パターン.ID Is Nothing Then
                    selectedCyouhyouPattern = Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.get帳票パターン
                    If String.IsNullOrWhiteSpace(selectedCyouhyouPattern.ID) Then
                        selectedCyouhyouPattern = Me._Kihon_ViewModel.Selected_発注者マスター.get帳票パターン
                    End If
                Else
                    selectedCyouhyouPattern = Me._Kihon_ViewModel.Selected_帳票パターン
                End If


                ' Filters the pattern items by the orderer master's 帳票パターン_ルール and selects the
                ' pattern chosen above.
                ComboBox_帳票パターン_filter_and_Select(Me._Kihon_ViewModel.Selected_発注者マスター.帳票パターン_ルール, selectedCyouhyouPattern, False)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Opens the drop-down of the combo whose label text equals strTaisyoKomoku. The item name
    ''' comes from 設定確定チェック when a required setting is unresolved. Matching is against each
    ''' TextBlock's current Text at run time.
    ''' </summary>
    Private Sub ComboBoxDropDownOpen(strTaisyoKomoku As String)
        Try
            Select Case strTaisyoKomoku
                Case Me.TextBlock_計算設定.Text
                    ' The 計算設定 combo is opened unconditionally. The other cases skip disabled
                    ' combos, and the 経費区分 case checks Visibility instead.
                    Dispatcher.BeginInvoke(Sub()
                                               Me.Select_View_ComboBox_KeisanSettei.IsDropDownOpen = True
                                           End Sub, Windows.Threading.DispatcherPriority.Loaded)

                Case Me.TextBlock_単価適用日.Text
                    If ComboBox_TankaTekiyoubi.IsEnabled Then
                        Dispatcher.BeginInvoke(Sub()
                                                   ComboBox_TankaTekiyoubi.IsDropDownOpen = True
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)
                    End If
                Case Me.TextBlock_単価地区.Text
                    If Me.Select_View_ComboBox_単価地区.IsEnabled Then
                        Dispatcher.BeginInvoke(Sub()
                                                   Me.Select_View_ComboBox_単価地区.IsDropDownOpen = True
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)
                    End If
                Case Me.TextBlock_経費区分.Text
                    If Me.Select_View_ComboBox_経費区分.Visibility = Visibility.Visible Then
                        ' Opening is deferred at Loaded priority so it happens after pending
                        ' layout work. The popup message shown with 経費区分 is hidden again when the
                        ' orderer is changed from the keyboard.
                        Dispatcher.BeginInvoke(Sub()
                                                   Me.Select_View_ComboBox_経費区分.IsDropDownOpen = True
                                                   'H29.09.28
                                                   '経費区分のコンボボックスを開く時にPopupMessageを表示
                                                   Border_PopupMessage.Visibility = Visibility.Visible
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)

                    End If
                Case Me.TextBlock_歩掛年度.Text
                    If ComboBox_歩掛年度.IsEnabled Then
                        Dispatcher.BeginInvoke(Sub()
                                                   ComboBox_歩掛年度.IsDropDownOpen = True
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)
                    End If
                Case Me.TextBlock_週休2日の補正.Text
                    If Me.Select_View_ComboBox_週休2日補正.IsEnabled Then
                        Dispatcher.BeginInvoke(Sub()
                                                   Me.Select_View_ComboBox_週休2日補正.IsDropDownOpen = True
                                               End Sub, Windows.Threading.DispatcherPriority.Loaded)
                    End If
            End Select
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts only while keyboard focus is inside the orderer combo, so selections the user makes
    ''' are handled and programmatic changes with focus elsewhere are ignored.
    ''' </summary>
    Private Sub Select_View_ComboBox_Haccyuusya_SelectionChanged(sender As Object, e As EventArgs)
        Try
            If Select_View_ComboBox_Haccyuusya.IsKeyboardFocusWithin = True Then
                Border_PopupMessage.Visibility = Visibility.Collapsed

                ' Keeps the previous master to detect a real change. Only a different instance,
                ' compared by reference, clears 工種別歩掛年度 and re-enables it.
                Dim haccyusyaBef As H2Classes.Model.row_HaccyuusyaMaster
                haccyusyaBef = _Kihon_ViewModel.Selected_発注者マスター
                _Kihon_ViewModel.Selected_発注者マスター = TryCast(Select_View_ComboBox_Haccyuusya.SelectedItem, H2Classes.Model.row_HaccyuusyaMaster)
                _Kihon_ViewModel.Selected_発注者マスター.Comments = ""

                If _Kihon_ViewModel.Selected_発注者マスター Is haccyusyaBef = False Then
                    _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing
                    _Kihon_ViewModel.Enable工種別歩掛年度 = True
                End If
                ' Recomputes the 歩掛 date from the new master's year, year rule, month rule,
                ' display rule, ID and keyword, together with the current 単価適用日 and 工種別歩掛年度.
                _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(_Kihon_ViewModel.Selected_歩掛年月日,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.歩掛年度,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール,
                                                                 _Kihon_ViewModel.Selected_単価適用日,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール,
                                                                 False,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.ID,
                                                                 _Kihon_ViewModel.Selected_工種別歩掛年度,
                                                                 _Kihon_ViewModel.Selected_発注者マスター.KeyWord)

                ' A one-shot automatic read that runs only while _bln広島市単価契約自動読込有効 is True and the
                ' master's KeyWord contains 広島市単価契約. The flag is cleared at once so a later
                ' reselection does not repeat the read, and _bln広島市単価契約自動読込実行 records that it ran.
                If Me._bln広島市単価契約自動読込有効 AndAlso
                   _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing AndAlso
                   _Kihon_ViewModel.Selected_発注者マスター.KeyWord IsNot Nothing AndAlso
                   _Kihon_ViewModel.Selected_発注者マスター.KeyWord.Contains("広島市単価契約") Then
                    _bln広島市単価契約自動読込有効 = False

                    _bln広島市単価契約自動読込実行 = True

                    Me.bln自動読込実行中 = True 'Returnの自動読込で単価適用日のchangeイベントが重複動作しないようにガード


                    Me.IsEnabled = False 'KihonJohoYomikomi内で再度使用可に設定
                    ' The read runs at Normal priority after this handler returns. A nested
                    ' ApplicationIdle callback then sleeps 100 ms on the UI thread and, if no
                    ' orderer is selected, may show an error before starting tm_Haccyusya.
                    Dispatcher.BeginInvoke(Sub()
                                               Me.Update画面上の発注者名表示(False)
                                               Me.KihonJohoYomikomi(False)
                                               Me.bln自動読込実行中 = False
                                               Me.Dispatcher.BeginInvoke(Sub()
                                                                             System.Threading.Thread.Sleep(100)
                                                                             If Me.Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                                                                                 If Me._bln未確定発注者_自動読込 = True Then
                                                                                     Dim errmsg As String = "発注者を自動で特定できませんでした。発注者を選択してください。"

                                                                                     ' Creates the converter lazily and keeps it in
                                                                                     ' _pdfconvkihon for later calls.
                                                                                     If Me._pdfconvkihon Is Nothing Then
                                                                                         Me._pdfconvkihon = New H2.PDFConv.KihonDataConverter
                                                                                     End If
                                                                                     ' Chooses the error message only when an
                                                                                     ' automatic-read definition ID exists. Blank basic
                                                                                     ' read info gives a fixed text. No read orderer name
                                                                                     ' gives the definition's 発注者マスタ取得エラー message.
                                                                                     ' Otherwise the 発注者マスタ確定エラー message is used. An
                                                                                     ' empty result falls back to a shorter default text.
                                                                                     If String.IsNullOrEmpty(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動) = False Then
                                                                                         If String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報) Then
                                                                                             errmsg = "工事名、単価適用日等の基本情報の読込みができませんでした。" & vbCrLf &
                                                                                                    "発注者を選択してください。"
                                                                                         ElseIf String.IsNullOrEmpty(Me._Kihon_ViewModel.自動読込_発注者) Then
                                                                                             errmsg = Me._pdfconvkihon.GetErrorMessage(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ取得エラー")
                                                                                         Else
                                                                                             errmsg = Me._pdfconvkihon.GetErrorMessage(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ確定エラー")
                                                                                         End If
                                                                                     End If
                                                                                     If String.IsNullOrEmpty(errmsg) Then
                                                                                         errmsg = "発注者を自動で特定できませんでした。"
                                                                                     End If
                                                                                     System.Windows.MessageBox.Show(Me, errmsg)
                                                                                 End If
                                                                                 Me.tm_Haccyusya.Start()
                                                                             End If
                                                                         End Sub, Windows.Threading.DispatcherPriority.ApplicationIdle)
                                           End Sub, Windows.Threading.DispatcherPriority.Normal)
                    ' Leaves without applying the orderer defaults below, because the deferred
                    ' read takes over.
                    Exit Sub
                Else
                    ' This is true exactly when _bln未確定発注者_自動読込 or _bln自動読込成功 is True. For
                    ' example, 未確定 False with 成功 True enters the branch, while both False fall
                    ' through to the default path.
                    If _bln未確定発注者_自動読込 OrElse (_bln自動読込成功 AndAlso _bln未確定発注者_自動読込 = False) Then
                        ' After a successful automatic read, the manual override is logged under
                        ' the PDF読込 category, including the read orderer's name when there is one.
                        If _bln自動読込成功 Then
                            If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_発注者) Then
                                myFilelog.Append("手動で『" & _Kihon_ViewModel.Selected_発注者マスター.Name & "』に変更された", EventLogEntryType.Error, SkEventlogCategory.PDF読込)
                            Else
                                myFilelog.Append("手動で『" & _Kihon_ViewModel.Selected_発注者マスター.Name & "』に変更された。（読込発注者『" & _Kihon_ViewModel.自動読込_発注者 & "』）", EventLogEntryType.Error, SkEventlogCategory.PDF読込)
                            End If
                        End If

                        Dim reservedCombo As New Dictionary(Of String, Object)
                        If _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing Then
                            ' Copies the master's display setting into the design document before
                            ' the combos are changed.
                            _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                        End If
                        ' Re-applies the combos in mode 1, labelled 手動設定, reusing the
                        ' automatically read 単価適用日 and 単価地区. On success it checks completion and
                        ' clears the undetermined-orderer flag.
                        If changeCombo_自動読み込み(1, "手動設定", _Kihon_ViewModel.自動読込_単価適用日, _Kihon_ViewModel.自動読込_単価地区) Then
                            KihonYomikomiCompleteCheck()
                            _bln未確定発注者_自動読込 = False
                        Else
                            Dim key As String = ""
                            Dim strTaisyoKomoku As String = ""
                            ' 設定確定チェック returns a message in key and an item name. If settings are
                            ' still incomplete, the IH layout switches to the 総括 tab, the message
                            ' is shown, and the matching combo is opened.
                            If 設定確定チェック(key, strTaisyoKomoku) Then
                                KihonYomikomiCompleteCheck()
                            Else
                                If IsLayout_IH() Then
                                    TabItem_SoukatuJyouhou.IsSelected = True
                                End If
                                MessageBox.Show(Me, key)
                                ComboBoxDropDownOpen(strTaisyoKomoku)
                            End If
                        End If

                        Exit Sub
                    End If
                End If

                Dim strKeihiKubun As H2Classes.Model.Row_KeihikubunMaster
                ' Default path: the 経費区分 is taken from the master only when the master has a
                ' non-blank 基準_単価名.
                If String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_発注者マスター.get基準_単価名()) = False Then
                    strKeihiKubun = _Kihon_ViewModel.Selected_発注者マスター.get経費区分
                End If

                ' The display setting now comes from the master, so its manual-update flag is
                ' reset. After the combos change, the 単価詳細設定 manual flags on the active 積算 record
                ' and the view model are reset as well.
                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = _Kihon_ViewModel.Selected_発注者マスター.表示設定
                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定_手動更新 = False
                ' Applies the master's 計算設定, 経費区分 and 帳票パターン in mode 2. The zero and Nothing
                ' arguments are left unset.
                changeCombo_広島佐賀(2,
                           _Kihon_ViewModel.Selected_発注者マスター,
                           _Kihon_ViewModel.Selected_発注者マスター.get計算設定,
                           0, Nothing, Nothing, Nothing, strKeihiKubun,
                           _Kihon_ViewModel.Selected_発注者マスター.get帳票パターン, False)
                _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False


                'H29.09.29
                MyClass.Update画面上の発注者名表示(False)
                ' Copies the master's パラメータセンタ設定 into the design document last, after the name
                ' display has been updated.
                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定 = _Kihon_ViewModel.Selected_発注者マスター.パラメータセンタ設定
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkEventlogCategory.フォームTable)
        End Try
    End Sub

End Class
