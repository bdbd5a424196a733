' Runs when the Kihon_View window first loads: it fills the selection combo boxes, wires timer and
' view-model events, sets up the unit-price detail grids, and switches to the highest 積算ID. It
' then decides whether a new design document should be read automatically and queues that work on
' the dispatcher. Follow-up steps are queued with Dispatcher.BeginInvoke at Loaded or
' ApplicationIdle priority, so they run after the handler returns and layout has happened. The
' flags set here (bln自動読込実行中, _blnWindowsShowFalse, _blnLoaded) are read by ContentRendered, which
' closes the window if Loaded left it disabled for any reason other than a running automatic read.
Imports System.Windows
Imports System.Windows.Threading
Imports SkClasses.Common
Imports H2Classes.Model
Imports H2Classes.Model.ConvUtil
Imports H2Classes.ViewModel
Imports SkClasses.Model
Imports SkClasses.WPF.Windows
Imports H2.Select

Partial Public Class Kihon_View
    Inherits Global.System.Windows.Window

#Region "ViewModel"
#End Region 'ViewModel

#Region "Common"
    ''' <summary>
    ''' True takes the new-document path in Loaded: automatic reading, the 工事情報 grid focus and the
    ''' "経費へ" suffix. False enables the 計算設定 tooltip and the drop-down reopen. It is not assigned in
    ''' this file.
    ''' </summary>
    Private _表示モード_新規or変更 As Boolean

    ''' <summary>
    ''' If this is Nothing or its ProYomi is 0, Loaded turns automatic reading off.
    ''' </summary>
    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI

    ''' <summary>
    ''' Created in Loaded with a one-second interval and a Tick handler, but it is not started here.
    ''' </summary>
    Private Wizard_Next_Timer As DispatcherTimer

#End Region 'Common

#Region "自動読込"
    ''' <summary>
    ''' True from the moment the automatic read is queued until KihonJohoYomikomi returns. While it
    ''' is True, ContentRendered leaves the disabled window open.
    ''' </summary>
    Private bln自動読込実行中 As Boolean
    ''' <summary>
    ''' Decided in Loaded. Only the 自動積算権限 branch sets it to True.
    ''' </summary>
    Private _bln新規設計書自動読込 As Boolean
    ''' <summary>
    ''' When True, Loaded always fills the automatic-read result grid. When False, the grid is
    ''' filled only for a non-new document that has stored basic information.
    ''' </summary>
    Private _bln自動読込結果表示 As Boolean
#End Region '自動読込

#Region "部分Viewへ"
    ''' <summary>
    ''' Set by Loaded's catch block. It makes ContentRendered close the window even while an
    ''' automatic read is flagged as running.
    ''' </summary>
    Private _blnWindowsShowFalse As Boolean
#End Region '部分Viewへ

#Region "Loaded"
    ''' <summary>
    ''' Assigned as the last step of Loaded's Try, so it stays False if any earlier step throws.
    ''' </summary>
    Private _blnLoaded As Boolean '初期化完了フラグ
#End Region 'Loaded

#Region "単価地区"
    ''' <summary>
    ''' Set only in branches that already leave _bln新規設計書自動読込 False. A True value also blocks the
    ''' queued automatic read in Loaded.
    ''' </summary>
    Private _bln広島市単価契約自動読込有効 As Boolean
    ''' <summary>
    ''' Set when any 発注者 ID in the combo list starts with "134". Together with the non-new mode, it
    ''' enables the 計算設定 tooltip.
    ''' </summary>
    Private _bln広島県単価 As Boolean
#End Region '単価地区

#Region "CalcSettei"
    ''' <summary>
    ''' A one-shot request: in non-new mode, Loaded reopens the 計算設定 drop-down once and then clears
    ''' this flag.
    ''' </summary>
    Private _計算設定ComboboxDropOpen As Boolean

    ''' <summary>
    ''' Raised in Loaded after 発注者の選択チェック and before the automatic-read decision. Handlers therefore
    ''' run before any automatic reading is queued.
    ''' </summary>
    Public Event 表示準備完了 As 表示準備完了EventHandler

    ''' <summary>
    ''' Gates every timing entry in this class. Each entry writes the current time plus its
    ''' millisecond part.
    ''' </summary>
    Private bln速度チェックログ書出し As Boolean
#End Region

#Region "発注者選択"
    ''' <summary>
    ''' Started by the idle callback after an automatic read whenever no 発注者 ended up selected. It
    ''' is not created in this file.
    ''' </summary>
    Private tm_Haccyusya As Forms.Timer
    ''' <summary>
    ''' Created lazily, only when a 発注者 error message has to be built.
    ''' </summary>
    Private _pdfconvkihon As PDFConv.KihonDataConverter
    ''' <summary>
    ''' When True, the user gets a message explaining why the 発注者 could not be determined before
    ''' tm_Haccyusya starts.
    ''' </summary>
    Private _bln未確定発注者_自動読込 As Boolean
#End Region

#Region "Controls"
#End Region 'Controls

    ''' <summary>
    ''' The steps run in order because later ones depend on earlier ones. For example,
    ''' ButtonCyokko_更新 appends to content that the 複数設計書 check has just reset.
    ''' </summary>
    Private Sub Kihon_View_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_Loaded 開始 ", EventLogEntryType.Warning, 1)
            End If

            画面解像度によるウインドウサイズ調整(False)

            ' The 発注者 list is refreshed on every run, even when a ViewModel already exists. The
            ' 計算設定 list below loads only when its ViewModel is first created.
            If Select_View_ComboBox_Haccyuusya.ViewModel Is Nothing Then
                Select_View_ComboBox_Haccyuusya.ViewModel = New Select_ViewModel_Haccyuusya
            End If
            Select_View_ComboBox_Haccyuusya.getItemsSource()

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Select_View_ComboBox_Haccyuusya.getItemsSource() 完了 ", EventLogEntryType.Warning, 1)
            End If

            If Select_View_ComboBox_KeisanSettei.ViewModel Is Nothing Then
                Select_View_ComboBox_KeisanSettei.ViewModel = New Select_ViewModel_KeisanSettei
                Select_View_ComboBox_KeisanSettei.getItemsSource()
            End If

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Select_View_ComboBox_KeisanSettei.getItemsSource() 完了 ", EventLogEntryType.Warning, 1)
            End If

            ' When the view model asks for the 単価地区 list, a fresh ViewModel replaces any existing
            ' one before loading.
            If _Kihon_ViewModel.GetList_単価地区_ComboBox Then
                Select_View_ComboBox_単価地区.ViewModel = New Select_ViewModel_単価地区
                Select_View_ComboBox_単価地区.getItemsSource()
            End If

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Select_View_ComboBox_単価地区.getItemsSource() 完了 ", EventLogEntryType.Warning, 1)
            End If

            歩掛年月日の読み込み()

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  歩掛年月日の読み込み 完了 ", EventLogEntryType.Warning, 1)
            End If

            If Select_View_ComboBox_経費区分.ViewModel Is Nothing Then
                Select_View_ComboBox_経費区分.ViewModel = New Select_ViewModel_KeihiKubun
            End If

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  New Select_ViewModel_KeihiKubun 完了 ", EventLogEntryType.Warning, 1)
            End If

            ' The timer ticks once per second at Normal priority once something starts it.
            Wizard_Next_Timer = New DispatcherTimer(DispatcherPriority.Normal)
            Wizard_Next_Timer.Interval = New TimeSpan(0, 0, 1)
            AddHandler Wizard_Next_Timer.Tick, AddressOf Wizard_Next_Timer_Tick

            ' View-model notifications about settings and unit-price detail changes (per-cell
            ' edits and added rows) are routed to this window's handlers from here on.
            AddHandler _Kihon_ViewModel.設定内容更新, AddressOf 設定内容更新

            AddHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.単価詳細設定の変更_セル単位, AddressOf 単価詳細設定_Validation_Info_Row
            AddHandler _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.単価詳細設定の変更_行の追加, AddressOf 単価詳細設定の変更_行の追加

            ' Each grid gets its own 単価種類 combo cell type: argument 0 for the Kiso grid and 2 for
            ' the Sonryou grid.
            ExGcSpreadGrid_TankaSyusaiSettei_Kiso.Columns("TankaSyuruiNo").CellType = TankaSyousaiSettei_Set_TankaSyuruiCombo(0)
            ExGcSpreadGrid_TankaSyusaiSettei_Sonryou.Columns("TankaSyuruiNo").CellType = TankaSyousaiSettei_Set_TankaSyuruiCombo(2)

            ExGcSpreadGrid_TankaSyusaiSettei_Kiso.copyRowMenuItem.Visibility = Visibility.Collapsed
            ExGcSpreadGrid_TankaSyusaiSettei_Kiso.pasteRowMenuItem.Visibility = Visibility.Collapsed

            ' The expander is opened now. Stretch alignment and auto height (Double.NaN) are
            ' applied at Loaded priority, after it has been laid out, and only if it is loaded by
            ' then.
            Expander_単価詳細設定.IsExpanded = True
            Me.Dispatcher.BeginInvoke(Sub()
                                          Try
                                              If (Expander_単価詳細設定.IsLoaded) Then
                                                  Expander_単価詳細設定.VerticalAlignment = VerticalAlignment.Stretch
                                                  Expander_単価詳細設定.Height = Double.NaN
                                              End If
                                          Catch ex As Exception
                                              myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                              myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                          End Try
                                      End Sub, DispatcherPriority.Loaded)

            ' Keys are the stored 入力支援モード codes. Insertion order 1, 2, 0 lists 新規・その他 last.
            Dim dic_InputMode As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            dic_InputMode.Add(1, "変更")
            dic_InputMode.Add(2, "出来高")
            dic_InputMode.Add(0, "新規・その他")
            ComboBox_設計書入力モード.ItemsSource = dic_InputMode
            ComboBox_設計書入力モード.SelectedValue = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_I012_入力支援モード

            change積算1_4ButtonUpdate()

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " change積算1_4ButtonUpdate 完了 ", EventLogEntryType.Warning, 1)
            End If


            '発注ビュー時は複数設計書考慮不要
            If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count > 0 Then
                ' Switches to the largest 積算ID; for example, IDs 1, 3 and 2 select 3. The Count >
                ' 0 guard matters because Max throws on an empty sequence.
                If Not change積算(_Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Select(Function(c) c.T031_L001_積算ID).Max) Then
                    MessageBox.Show("設計書の切り替えに失敗しました。")
                End If
            End If

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & " change積算 完了 ", EventLogEntryType.Warning, 1)
            End If

            発注者の選択チェック()
            RaiseEvent 表示準備完了()

            ' Automatic reading needs three things: a protection object, a nonzero ProYomi, and
            ' xdoc2txt.exe in the xdoc2txt folder under System_Path. If any one is missing, it is
            ' off.
            If Gloval_Protect Is Nothing OrElse Gloval_Protect.ProYomi = 0 OrElse Not IO.File.Exists(IO.Path.Combine(Global_Variable.System_Path, "xdoc2txt", "xdoc2txt.exe")) Then
                _bln新規設計書自動読込 = False
            Else
                ' This is the only branch that enables automatic reading. It also makes Tab_設計書読込
                ' visible.
                If 自動積算権限 Then
                    _bln新規設計書自動読込 = True
                    If Tab_設計書読込.Visibility <> Visibility.Visible Then
                        Tab_設計書読込.Visibility = Visibility.Visible
                    End If
                Else
                    ' Both branches of this null check behave the same way: reading stays off, and
                    ' the 単価契約 flag is set only with 自動読込権限 and district code "34370".
                    If Not _Kihon_ViewModel._ViewModel_環境設定 Is Nothing Then
                        _bln新規設計書自動読込 = False
                        If 自動読込権限 Then
                            If _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.HasTankaName地区コード("34370") Then
                                _bln広島市単価契約自動読込有効 = True
                            End If
                        End If
                    Else
                        _bln新規設計書自動読込 = False
                        If 自動読込権限 Then
                            If _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.HasTankaName地区コード("34370") Then
                                _bln広島市単価契約自動読込有効 = True
                            End If
                        End If
                    End If
                End If
            End If

            If Not _Kihon_ViewModel._ViewModel_環境設定 Is Nothing Then
                Checkbox_YomikomiVisible2.IsChecked = _Kihon_ViewModel._ViewModel_環境設定.IH_PDFYomikomiValueVisble
            End If

            ' The scan stops at the first ID starting with "134". If the list is Nothing,
            ' _bln広島県単価 keeps its previous value.
            If Not Select_View_ComboBox_Haccyuusya.ViewModel Is Nothing Then
                If Not Select_View_ComboBox_Haccyuusya.ViewModel.lstMeisai Is Nothing Then
                    For Each lst発注 In Select_View_ComboBox_Haccyuusya.ViewModel.lstMeisai
                        If lst発注.ID.StartsWith("134") Then
                            _bln広島県単価 = True
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The tooltip shows the selected 計算設定 ID as its original name. It appears only when
            ' the view model's selection equals the combo box's selected item.
            If _bln広島県単価 AndAlso _表示モード_新規or変更 = False Then
                If Not Select_View_ComboBox_KeisanSettei.SelectedItem Is Nothing Then
                    If Not _Kihon_ViewModel Is Nothing Then
                        If Not _Kihon_ViewModel.Selected_計算設定 Is Nothing Then
                            If _Kihon_ViewModel.Selected_計算設定.Equals(Select_View_ComboBox_KeisanSettei.SelectedItem) Then
                                Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & _Kihon_ViewModel.Selected_計算設定.ID)
                            End If
                        End If
                    End If
                End If
            End If

            ' All three conditions must hold: new mode, reading enabled, and the 単価契約 flag not
            ' set.
            If _表示モード_新規or変更 AndAlso _bln新規設計書自動読込 AndAlso Not _bln広島市単価契約自動読込有効 Then
                bln自動読込実行中 = True
                ' The window is disabled during the read. ContentRendered sees bln自動読込実行中 and
                ' keeps the window open instead of closing it. IsEnabled is not restored in this
                ' file.
                Me.IsEnabled = False
                ' KihonJohoYomikomi runs at Loaded priority, after this handler has returned. The
                ' running flag is cleared once it comes back.
                Me.Dispatcher.BeginInvoke(Sub()
                                              KihonJohoYomikomi(False)
                                              bln自動読込実行中 = False

                                              ' The 発注者 check is queued again at ApplicationIdle
                                              ' so it sees the state after the read. The 100 ms
                                              ' Sleep blocks the UI thread for that time.
                                              Me.Dispatcher.BeginInvoke(Sub()
                                                                            Try
                                                                                System.Threading.Thread.Sleep(100)


                                                                                ' Acts only when the 発注者 combo box is loaded and
                                                                                ' still has no selection.
                                                                                If Select_View_ComboBox_Haccyuusya.IsLoaded AndAlso Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                                                                                    If _bln未確定発注者_自動読込 Then
                                                                                        Dim strMessage As String = "発注者を自動で特定できませんでした。発注者を選択してください。"
                                                                                        If _pdfconvkihon Is Nothing Then
                                                                                            _pdfconvkihon = New PDFConv.KihonDataConverter
                                                                                        End If
                                                                                        ' Message choice: with no 定義ID, the default message
                                                                                        ' stays. Blank 基本情報 gives the basic-information
                                                                                        ' message. Otherwise GetErrorMessage is used, with
                                                                                        ' the 取得 key when 自動読込_発注者 is empty and the 確定 key
                                                                                        ' when it is not.
                                                                                        If Not String.IsNullOrEmpty(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動) Then
                                                                                            If String.IsNullOrWhiteSpace(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報) Then
                                                                                                strMessage = "工事名、単価適用日等の基本情報の読込みができませんでした。" & vbCrLf & "発注者を選択してください。"
                                                                                            Else
                                                                                                If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_発注者) Then
                                                                                                    strMessage = _pdfconvkihon.GetErrorMessage(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ取得エラー")
                                                                                                Else
                                                                                                    strMessage = _pdfconvkihon.GetErrorMessage(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込定義ID_自動, "発注者マスタ確定エラー")
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                        ' An empty result from GetErrorMessage falls back to
                                                                                        ' the default text.
                                                                                        If String.IsNullOrEmpty(strMessage) Then
                                                                                            strMessage = "発注者を自動で特定できませんでした。発注者を選択してください。"
                                                                                        End If
                                                                                        MessageBox.Show(Me, strMessage)

                                                                                        ' The tab jumps to 総括情報 only if the message contains
                                                                                        ' the selection phrase. Texts from GetErrorMessage
                                                                                        ' may not contain it.
                                                                                        If IsLayout_IH() Then
                                                                                            If strMessage.Contains("発注者を選択してください") Then
                                                                                                TabItem_SoukatuJyouhou.IsSelected = True
                                                                                            End If
                                                                                        End If
                                                                                    End If

                                                                                    ' Starts whenever no 発注者 is selected, whether or not
                                                                                    ' a message was shown.
                                                                                    tm_Haccyusya.Start()
                                                                                End If
                                                                            Catch ex As Exception
                                                                                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                                                                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                                                            End Try

                                                                        End Sub, DispatcherPriority.ApplicationIdle) 'Me.Dispatcher.BeginInvoke(Sub()

                                          End Sub, DispatcherPriority.Loaded)
            End If

            If _bln自動読込結果表示 Then
                GCSpreadGrid_自動読込値表示.ItemsSource = _Kihon_ViewModel.Get自動読込発注図書値(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報)
            Else
                If Not _表示モード_新規or変更 AndAlso Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報) Then
                    GCSpreadGrid_自動読込値表示.ItemsSource = _Kihon_ViewModel.Get自動読込発注図書値(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報)
                End If

            End If

            ' Two or more 表題 entries mean several design documents: the tab is shown and step
            ' labels become ④. Otherwise the labels use ③.
            If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題.Count >= 2 Then
                TabItem_複数設計書.Visibility = Visibility.Visible

                '複数設計書では表題で表示されるので ④(直工)としておく
                ButtonCyokko.Content = "④"
                If IsLayout_IH() Then
                    Button_Gasan.Visibility = Visibility.Visible
                    'IHで変更の場合、③になる前がある。(Visibility.Visible化の時だけにすると戻りでは表示できない)
                    If String.IsNullOrEmpty(TextBlock_GotoCyoko_IH.Text) OrElse TextBlock_GotoCyoko_IH.Text.Contains("③") Then
                        TextBlock_GotoCyoko_IH.Text = "④ 直 工"
                    End If

                    If String.IsNullOrEmpty(TextBlock_GotoKeihi_IH.Text) OrElse TextBlock_GotoKeihi_IH.Text.Contains("③") Then
                        TextBlock_GotoKeihi_IH.Text = "④ 経 費"
                    End If
                End If

            Else
                TabItem_複数設計書.Visibility = Visibility.Collapsed

                ButtonCyokko.Content = "③"
            End If

            ' The group appears only for exactly one 積算 in new mode. And evaluates both operands
            ' here.
            If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_設計書_積算.Count = 1 And _表示モード_新規or変更 Then
                Group_複数設計書.Visibility = Visibility.Visible
            Else
                Group_複数設計書.Visibility = Visibility.Collapsed
            End If

            ' This must follow the Content reset above, because it appends. For example, "③"
            ' becomes "③経費へ".
            ButtonCyokko_更新()

            If _表示モード_新規or変更 = False Then
                If _計算設定ComboboxDropOpen Then
                    ' Opens the drop-down after layout, at Loaded priority. The flag is cleared
                    ' right away, so the reopen happens once.
                    Me.Dispatcher.BeginInvoke(Sub()
                                                  Try
                                                      If Select_View_ComboBox_KeisanSettei.IsLoaded Then
                                                          Select_View_ComboBox_KeisanSettei.IsDropDownOpen = True
                                                      End If
                                                  Catch ex As Exception
                                                      myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                                      myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                                  End Try
                                              End Sub, DispatcherPriority.Loaded)
                    _計算設定ComboboxDropOpen = False
                End If
            Else
                If IsLayout_IH() Then
                    If TabItem_KojiInfo.IsSelected AndAlso _bln新規設計書自動読込 = False Then
                        Me.Dispatcher.BeginInvoke(Sub()
                                                      Try
                                                          If GcSpreadGrid_工事情報.IsLoaded Then
                                                              GcSpreadGrid_工事情報.Focus()
                                                              ' Puts the grid into edit mode at row 0, column 2.
                                                              GcSpreadGrid_工事情報.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, 2)
                                                              GcSpreadGrid_工事情報.BeginEdit()
                                                          End If
                                                      Catch ex As Exception
                                                          myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                                          myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                                      End Try
                                                  End Sub, DispatcherPriority.Loaded)
                    End If
                End If
            End If

            _blnLoaded = True

            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_Loaded 完了 ", EventLogEntryType.Warning, 1)
            End If
        Catch ex As Exception
            ' Any failure is logged, the window is marked to close, and it is disabled.
            ' ContentRendered then closes it.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            _blnWindowsShowFalse = True
            Me.IsEnabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns True or False as an untyped result. If the window is taller than the primary working
    ''' area, it becomes 1.02 times that height at Top -5; for example, 1040 becomes 1060.8.
    ''' </summary>
    Private Function 画面解像度によるウインドウサイズ調整(bln自動読み込み時 As Boolean)
        Try
            If Me.Height > Forms.Screen.PrimaryScreen.WorkingArea.Height Then
                Me.Height = Forms.Screen.PrimaryScreen.WorkingArea.Height * 1.02
                Me.Top = -5
            End If
            If Me.Visibility = Visibility.Visible AndAlso Not IsLayout_IH() Then
                ' Outside the IH layout, a visible window whose 総括情報 grid is shorter than 520 has
                ' the 設定内容 row shrunk by the shortfall; for example, 480 reduces the row by 40.
                Dim intAbsentHeight = Grid_総括情報.ActualHeight - 520
                If intAbsentHeight < 0 Then
                    RowDefinition_設定内容.Height = New GridLength(RowDefinition_設定内容.Height.Value + (intAbsentHeight))
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends to whatever Content holds. "経費へ" requires new mode and IsGr being False; every other
    ''' case appends "直工へ".
    ''' </summary>
    Private Function ButtonCyokko_更新() As Boolean
        If _表示モード_新規or変更 AndAlso Global_Variable.IsGr = False Then
            ButtonCyokko.Content &= "経費へ"
        Else
            ButtonCyokko.Content &= "直工へ"
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only writes a timing entry, when that is enabled.
    ''' </summary>
    Private Sub Kihon_View_SourceInitialized(sender As Object, e As EventArgs)
        If bln速度チェックログ書出し Then
            myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_SourceInitialized 開始 ", EventLogEntryType.Warning, 1)
        End If

    End Sub

    ''' <summary>
    ''' Only writes a timing entry, when that is enabled.
    ''' </summary>
    Private Sub Kihon_View_Activated(sender As Object, e As EventArgs)
        If bln速度チェックログ書出し Then
            myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_Activated 開始 ", EventLogEntryType.Warning, 1)
        End If
    End Sub

    Private Sub Kihon_View_ContentRendered(sender As Object, e As EventArgs)
        Try
            If bln速度チェックログ書出し Then
                myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_ContentRendered 開始 ", EventLogEntryType.Warning, 1)
            End If


            ' A disabled window is closed unless an automatic read is running and Loaded did not
            ' fail. For example, a failed Loaded with no read always closes it.
            If Not Me.IsEnabled Then
                If bln自動読込実行中 AndAlso Not _blnWindowsShowFalse Then
                    Exit Sub
                End If
                Me.Close()
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


End Class
