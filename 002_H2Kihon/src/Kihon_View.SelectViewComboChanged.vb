' Handles the user's selection changes on the basic-information window's combo boxes for
' calculation setting, price application date, price district, weekly two-day correction and
' expense category. It also holds the routines that filter the orderer and calculation-setting
' combos and select an item in them from code. Each handler acts only while its combo has keyboard
' focus and writes the choice into _Kihon_ViewModel. It then hands control to changeCombo_自動読み込み
' when an auto-read is pending or has succeeded, or otherwise to changeCombo_広島佐賀 with a step
' number that identifies which combo changed. The filter routines detach their combo's
' SelectionChanged handler while they set the selection and re-attach it through the Dispatcher.
' The guard flags for the date and correction combos are released at Loaded priority, after work
' queued at higher priorities such as data binding and rendering has run.
Imports System.Windows
Imports H2.Select

Partial Public Class Kihon_View
    Inherits System.Windows.Window

#Region "Fields And Properties (Models And Services)"

    ''' <summary>
    ''' ビューモデル(基本情報)のインスタンス
    ''' </summary>
    ''' <remarks>
    ''' 2019/10/01
    ''' vs 16 対応
    ''' </remarks>
    ''' <summary>
    ''' 表示モードを新規または変更とする
    ''' </summary>
    ''' <remarks></remarks>


#End Region

#Region "Fields And Properties (UI)"


#End Region

#Region "Fields And Properties (Innner Datas)"





    ''' <summary>
    ''' 計算設定保管バックアップ Uesd 広島改修
    ''' </summary>
    ''' <remarks></remarks>



#End Region

    ''' <summary>
    ''' Picking the setting that is already active only refreshes the tooltip. A different setting
    ''' replaces Selected_計算設定, rewrites the active estimate row, and is propagated to every
    ''' multi-design title when there are at least two. Control then continues on the auto-read path
    ''' at step 2 or into the cascade at step 3.
    ''' </summary>
    Private Sub Select_View_ComboBox_KeisanSettei_SelectionChanged(sender As Object, e As EventArgs)
        Try
            If Select_View_ComboBox_KeisanSettei.IsKeyboardFocusWithin = False Then
            Else
                Dim select_Instance As H2Classes.Model.Row_KeisanSetteiMaster = TryCast(Select_View_ComboBox_KeisanSettei.SelectedItem, H2Classes.Model.Row_KeisanSetteiMaster)
                ' This branch also absorbs the SelectionChanged raised when the confirmation below
                ' puts the previous setting back, so that revert triggers nothing but a tooltip
                ' update.
                If _Kihon_ViewModel.Selected_計算設定 IsNot Nothing AndAlso _Kihon_ViewModel.Selected_計算設定.Equals(select_Instance) Then

                    If _bln広島県単価 Then
                        ' When _bln広島県単価 is set, the tooltip shows the setting's ID after a fixed
                        ' label and is kept in step with every selection.
                        Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & select_Instance.ID)
                    End If
                Else

                    Dim Selected As H2Classes.Model.Row_KeisanSetteiMaster
                    Selected = TryCast(Select_View_ComboBox_KeisanSettei.SelectedItem, H2Classes.Model.Row_KeisanSetteiMaster)
                    ' Without a previous setting there is nothing to lose, so the confirmation and
                    ' the tooltip update below are both skipped and the new choice is applied
                    ' directly.
                    If _Kihon_ViewModel.Selected_計算設定 IsNot Nothing Then
                        ' The question is asked only when the current setting is marked as
                        ' customized, because AndAlso stops the dialog from appearing otherwise.
                        ' Its default result is No, so dismissing it keeps the old setting.
                        If _Kihon_ViewModel.Selected_計算設定.カスタマイズされている = True AndAlso
                            MessageBox.Show(Me, "「" & _Kihon_ViewModel.Selected_計算設定.Name & "」の計算設定は初期値から変更されています。" & vbCrLf & _
                            "「" & Selected.Name & "」の計算設定に変更します。" & vbCrLf & vbCrLf & _
                            "よろしいですか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then

                            ' Declining puts the previous item back in the combo and returns
                            ' before any model state changes, so Selected_計算設定 stays untouched.
                            Select_View_ComboBox_KeisanSettei.SelectedItem = _Kihon_ViewModel.Selected_計算設定
                            If _bln広島県単価 Then
                                Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & _Kihon_ViewModel.Selected_計算設定.ID)
                            End If
                            Return
                        End If

                        If _bln広島県単価 Then
                            Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & Selected.ID)
                        End If

                    End If

                    ' The newly chosen master gets its customized flag reset to False, so
                    ' switching away from it later will not prompt until something sets that flag
                    ' again.
                    _Kihon_ViewModel.Selected_計算設定 = Selected
                    _Kihon_ViewModel.Selected_計算設定.カスタマイズされている = False

                    ' Any setting remembered from a loaded design document is discarded once the
                    ' user picks one by hand.
                    If _LoadedSekkeisyoSelectedKeisanSetteiMaster IsNot Nothing Then _LoadedSekkeisyoSelectedKeisanSetteiMaster = Nothing

                    '選択したコンボ情報を設計書情報に反映する
                    _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.SetT031_設計書_積算From計算設定マスタ(_Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算)

                    ' With two or more multi-design titles, the sub-view first receives the
                    ' current design instance, both combos' view models and filter rules, the tab
                    ' header and the display mode. Each title is then updated by index; for a
                    ' Count of 3, dispUpdate計算設定 runs for indices 0, 1 and 2.
                    If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題.Count >= 2 Then
                        'すでに複数設計書が生成されていた場合は、計算設定の変更を通知する
                        Me.Kihon_View_工事費1._T030_設計書インスタンス = _Kihon_ViewModel.T030_設計書インスタンス
                        Me.Kihon_View_工事費1.Select_経費区分_ViewModel = Me.Select_View_ComboBox_経費区分.ViewModel
                        Me.Kihon_View_工事費1.Select_経費区分_filterRule = Me.Select_View_ComboBox_経費区分.filterRule
                        Me.Kihon_View_工事費1.Select_計算設定_ViewModel = Me.Select_View_ComboBox_KeisanSettei.ViewModel
                        Me.Kihon_View_工事費1.Select_計算設定_filterRule = Me.Select_View_ComboBox_KeisanSettei.filterRule
                        Me.Kihon_View_工事費1.Tag = TabItem_複数設計書.Header
                        Me.Kihon_View_工事費1._表示モード_新規or変更 = _表示モード_新規or変更
                        For Cnt1 As Integer = 0 To _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_表題.Count - 1
                            Me.Kihon_View_工事費1.dispUpdate計算設定(Cnt1, _Kihon_ViewModel.Selected_計算設定, False)
                        Next
                    End If

                    ' A setting is selected at this point, so the ribbon button for editing it is
                    ' enabled; the auto-read filter routine below disables it when nothing is
                    ' selected.
                    RibbonButton_計算設定.IsEnabled = True

                    ' While an auto-read is pending for an unconfirmed orderer, or has succeeded,
                    ' the auto-read handler continues from step 2 using the stored auto-read date
                    ' and district. If it reports failure, 設定確定チェック decides whether everything is
                    ' set anyway; otherwise the summary tab is brought forward, its message is
                    ' shown and the combo it names is opened.
                    If _bln未確定発注者_自動読込 OrElse _bln自動読込成功 Then
                        If changeCombo_自動読み込み(2, "手動設定", _Kihon_ViewModel.自動読込_単価適用日, _Kihon_ViewModel.自動読込_単価地区) = True Then
                            KihonYomikomiCompleteCheck()
                            ' Clearing the pending flag ends the unconfirmed-orderer auto-read
                            ' once it has completed; _bln自動読込成功 is left as it is.
                            _bln未確定発注者_自動読込 = False
                        Else
                            Dim Message As String = ""
                            Dim comboboxName As String
                            If 設定確定チェック(Message, comboboxName) = True Then
                                'すべての設定ができた
                                KihonYomikomiCompleteCheck()
                            Else
                                If IsLayout_IH() Then
                                    '統合版レイアウトの場合　TabItem_SoukatuJyouhouを選択状態にする
                                    TabItem_SoukatuJyouhou.IsSelected = True
                                End If
                                MessageBox.Show(Me, Message)
                                ComboBoxDropDownOpen(comboboxName)
                            End If

                        End If
                        ' Returning here means the step-3 cascade below runs only outside
                        ' auto-read mode.
                        Return
                    End If

                    ' Step 3 passes the current orderer, setting, date, district, weekly
                    ' correction category, expense category and form pattern, with Nothing in the
                    ' sixth position. The weekly-correction handler fills that slot with the
                    ' current 歩掛年月日 instead.
                    changeCombo_広島佐賀(3,
                                            _Kihon_ViewModel.Selected_発注者マスター,
                                            _Kihon_ViewModel.Selected_計算設定,
                                            _Kihon_ViewModel.Selected_単価適用日,
                                            _Kihon_ViewModel.Selected_単価地区,
                                            Nothing,
                                            _Kihon_ViewModel.Selected_週休補正区分,
                                            _Kihon_ViewModel.Selected_経費区分,
                                            _Kihon_ViewModel.Selected_帳票パターン, False)
                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a newly chosen price application date and recomputes the 歩掛 date from the orderer's
    ''' rules. It then continues either auto-read at step 3 or the cascade at step 4.
    ''' </summary>
    Private Sub ComboBox_TankaTekiyoubi_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Try
            If ComboBox_TankaTekiyoubi.IsKeyboardFocusWithin = False Then
            Else


                ' blnComboBox_TankaTekiyoubi切り替え中 blocks re-entry while the work below changes
                ' other combos. It is cleared through the Dispatcher at Loaded priority, so
                ' selection changes raised by that work are still ignored. It is cleared at once
                ' in the Catch block, so the combo keeps responding after an exception.
                If blnComboBox_TankaTekiyoubi切り替え中 = True Then Return
                blnComboBox_TankaTekiyoubi切り替え中 = True

                ' The old date is kept to detect a real change. Moving to a different date clears
                ' the chosen 工種別歩掛年度 and re-enables that choice, while re-selecting the same date
                ' keeps it.
                Dim int前回単価適用日 As Integer = _Kihon_ViewModel.Selected_単価適用日
                _Kihon_ViewModel.Selected_単価適用日 =
                    DirectCast(ComboBox_TankaTekiyoubi.SelectedItem, H2Classes.Model.Kihon_Model.row_単価適用日_ComboBox).int単価適用日
                If int前回単価適用日 <> _Kihon_ViewModel.Selected_単価適用日 Then
                    _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing
                    _Kihon_ViewModel.Enable工種別歩掛年度 = True
                End If

                ' The 歩掛 date is derived from the orderer master's year, year rule, month rule,
                ' display rule, ID and keyword. It also uses the new price date and the current
                ' 工種別歩掛年度, which the step above may just have set to Nothing.
                _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(
                    _Kihon_ViewModel.Selected_歩掛年月日,
                    _Kihon_ViewModel.Selected_発注者マスター.歩掛年度,
                    _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール,
                    _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール,
                    _Kihon_ViewModel.Selected_単価適用日,
                    _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール,
                    False,
                    _Kihon_ViewModel.Selected_発注者マスター.ID,
                    _Kihon_ViewModel.Selected_工種別歩掛年度,
                    _Kihon_ViewModel.Selected_発注者マスター.KeyWord
                    )

                ' Auto-read continues at step 3. Unlike the calculation-setting handler, it passes
                ' the newly selected price date rather than the stored auto-read date. The guard
                ' flag is still released through the Dispatcher before returning.
                If _bln未確定発注者_自動読込 OrElse _bln自動読込成功 Then
                    If changeCombo_自動読み込み(3, "手動設定", _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.自動読込_単価地区) = True Then
                        KihonYomikomiCompleteCheck()
                        _bln未確定発注者_自動読込 = False
                    Else
                        Dim Message As String = ""
                        Dim comboboxName As String = ""
                        If 設定確定チェック(Message, comboboxName) = True Then
                            'すべての設定ができた
                            KihonYomikomiCompleteCheck()
                        Else
                            If IsLayout_IH() Then
                                '統合版レイアウトの場合　TabItem_SoukatuJyouhouを選択状態にする
                                TabItem_SoukatuJyouhou.IsSelected = True
                            End If
                            MessageBox.Show(Me, Message)
                            ComboBoxDropDownOpen(comboboxName)
                        End If

                    End If
                    Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                             blnComboBox_TankaTekiyoubi切り替え中 = False
                                                         End Sub), System.Windows.Threading.DispatcherPriority.Loaded)
                    Return
                End If

                ' When _表示モード_新規or変更 is True, the expense category comes from the orderer master,
                ' and a category without an ID falls back to the one already selected. When it is
                ' False, the current selection is used unchanged.
                Dim select_Instance As H2Classes.Model.Row_KeihikubunMaster
                If _表示モード_新規or変更 Then
                    '変更の場合は経費区分を変更しない
                    Dim order発注日 As Date = #3/1/2014#
                    select_Instance = _Kihon_ViewModel.Selected_発注者マスター.get経費区分()
                    Dim _viewModel_発注区分 As H2Classes.ViewModel.ViewModel_Keihikubun = New H2Classes.ViewModel.ViewModel_Keihikubun(order発注日)

                    If select_Instance.ID = Nothing Then
                        select_Instance = _Kihon_ViewModel.Selected_経費区分
                    Else
                        ' getItemRow looks up the expense row by ID at the current 歩掛 date; when
                        ' no row is found, the name taken from the orderer master stays.
                        Dim selected経費区分マスタ As H2Classes.Model.Row_Select_Base = Select_View_ComboBox_経費区分.ViewModel.getItemRow(select_Instance.ID, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                        If selected経費区分マスタ IsNot Nothing Then select_Instance.Name = selected経費区分マスタ.Name
                    End If
                Else
                    select_Instance = _Kihon_ViewModel.Selected_経費区分
                End If


                ' Step 4 passes "前回選択" in the weekly-correction slot instead of a category object,
                ' together with the expense category worked out above.
                changeCombo_広島佐賀(4,
                                        _Kihon_ViewModel.Selected_発注者マスター,
                                        _Kihon_ViewModel.Selected_計算設定,
                                        _Kihon_ViewModel.Selected_単価適用日,
                                        _Kihon_ViewModel.Selected_単価地区,
                                        Nothing,
                                        "前回選択",
                                        select_Instance,
                                        _Kihon_ViewModel.Selected_帳票パターン, False)

                ' After a date change, the price detail settings are no longer marked as manually
                ' updated, both on the active estimate row and in the detail view model.
                _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False

                Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                         blnComboBox_TankaTekiyoubi切り替え中 = False
                                                     End Sub), System.Windows.Threading.DispatcherPriority.Loaded)
            End If
        Catch ex As Exception
            blnComboBox_TankaTekiyoubi切り替え中 = False
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen price district and shows the district filter button only while a district
    ''' is selected and the price detail expander is open. It then continues auto-read at step 4 or
    ''' the cascade at step 5.
    ''' </summary>
    Private Sub Select_View_ComboBox_単価地区_SelectionChanged(sender As Object, e As EventArgs)
        Try
            If Select_View_ComboBox_単価地区.IsKeyboardFocusWithin = False Then
            Else
                _Kihon_ViewModel.Selected_単価地区 = Select_View_ComboBox_単価地区.SelectedItem
                If Select_View_ComboBox_単価地区.SelectedItem Is Nothing Then
                    Button_地区で絞る.Visibility = Windows.Visibility.Collapsed
                Else
                    If Expander_単価詳細設定.IsExpanded = True Then Button_地区で絞る.Visibility = Windows.Visibility.Visible
                End If

                If _bln未確定発注者_自動読込 OrElse _bln自動読込成功 Then
                    ' The district is passed by Name, or as Nothing when the selection was
                    ' cleared, so a cleared district reaches auto-read without dereferencing
                    ' Nothing.
                    If changeCombo_自動読み込み(4, "手動設定", _Kihon_ViewModel.Selected_単価適用日, If(_Kihon_ViewModel.Selected_単価地区 Is Nothing, Nothing, _Kihon_ViewModel.Selected_単価地区.Name)) = True Then
                        KihonYomikomiCompleteCheck()
                        _bln未確定発注者_自動読込 = False
                    Else
                        Dim Message As String = ""
                        Dim comboboxName As String = ""
                        If 設定確定チェック(Message, comboboxName) = True Then
                            'すべての設定ができた
                            KihonYomikomiCompleteCheck()
                        Else
                            If IsLayout_IH() Then
                                '統合版レイアウトの場合　TabItem_SoukatuJyouhouを選択状態にする
                                TabItem_SoukatuJyouhou.IsSelected = True
                            End If
                            MessageBox.Show(Me, Message)
                            ComboBoxDropDownOpen(comboboxName)
                        End If

                    End If
                    Return
                End If

                '広島県単価：選択した単価地区コンボボックスの中にMemoプロパティがあればそこに単価適用日を保持する
                If Select_View_ComboBox_単価地区.SelectedItem IsNot Nothing Then Select_View_ComboBox_単価地区.SelectedItem.Memo = _Kihon_ViewModel.Selected_単価適用日

                ' With a district selected, cascade step 5 runs only after its Memo holds the current price date.
                changeCombo_広島佐賀(5,
                        _Kihon_ViewModel.Selected_発注者マスター,
                        _Kihon_ViewModel.Selected_計算設定,
                        _Kihon_ViewModel.Selected_単価適用日,
                        _Kihon_ViewModel.Selected_単価地区,
                        Nothing,
                        "前回選択",
                        _Kihon_ViewModel.Selected_経費区分,
                        _Kihon_ViewModel.Selected_帳票パターン, False)

                ' As with a date change, a district change drops the manual-update marks on the
                ' price detail settings.
                _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
                _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False

            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Select_View_ComboBox_週休2日補正_SelectionChanged(sender As Object, e As EventArgs)
        ' Unlike the other handlers, the focus and re-entry checks run before the Try. The guard
        ' flag is set before any work, so the cascade's own selection changes are ignored until
        ' the Loaded-priority reset.
        If Select_View_ComboBox_週休2日補正.IsKeyboardFocusWithin = False Then Return
        If blnComboBox_週休2日の補正_切り替え中 = True Then Return
        blnComboBox_週休2日の補正_切り替え中 = True
        Try
        ' GetSelected週休2日補正 may return Nothing. In that case the cascade is skipped, but the
        ' auto-read check below still runs.
        Dim select_Instance As H2Classes.Model.Global_Const_発注者マスター.週休補正 = Select_View_ComboBox_週休2日補正.GetSelected週休2日補正()
        If select_Instance Is Nothing = False Then
            ' Step 7 is the only cascade call in these handlers that passes the current 歩掛年月日. It
            ' takes the expense category fresh from the orderer master rather than from the stored
            ' selection.
            changeCombo_広島佐賀(7,
                                            _Kihon_ViewModel.Selected_発注者マスター,
                                            _Kihon_ViewModel.Selected_計算設定,
                                            _Kihon_ViewModel.Selected_単価適用日,
                                            _Kihon_ViewModel.Selected_単価地区,
                                            _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日,
                                            select_Instance.週休補正区分,
                                            _Kihon_ViewModel.Selected_発注者マスター.get経費区分(),
                                            _Kihon_ViewModel.Selected_帳票パターン, False)

        End If

        ' In auto-read mode, the step-7 cascade has already run and auto-read then continues at
        ' step 4 with the stored auto-read district.
        If _bln未確定発注者_自動読込 OrElse _bln自動読込成功 Then
            If changeCombo_自動読み込み(4, "手動設定", _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.自動読込_単価地区) = True Then
                KihonYomikomiCompleteCheck()
                _bln未確定発注者_自動読込 = False
            Else
                Dim Message As String = ""
                Dim comboboxName As String = ""
                If 設定確定チェック(Message, comboboxName) = True Then
                    'すべての設定ができた
                    KihonYomikomiCompleteCheck()
                Else
                    If IsLayout_IH() Then
                        '統合版レイアウトの場合　TabItem_SoukatuJyouhouを選択状態にする
                        TabItem_SoukatuJyouhou.IsSelected = True
                    End If
                    MessageBox.Show(Me, Message)
                    ComboBoxDropDownOpen(comboboxName)
                End If

            End If
            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                     blnComboBox_週休2日の補正_切り替え中 = False
                                                 End Sub), System.Windows.Threading.DispatcherPriority.Loaded)
            Return
        End If

        ' Outside auto-read mode, the flag is released the same way once higher-priority queued
        ' work has run.
        Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                 blnComboBox_週休2日の補正_切り替え中 = False
                                             End Sub), System.Windows.Threading.DispatcherPriority.Loaded)
        Catch ex As Exception
            ' Both Dispatcher resets are queued as the last step of their paths, so an exception
            ' before them would otherwise leave the flag set.
            blnComboBox_週休2日の補正_切り替え中 = False
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a new expense category chosen by the user, clears its Comments, copies it into the
    ''' active estimate row and hides the popup message. When the parameter-center setting enables
    ''' automatic multi-design display, it also refreshes the multi-design tab. Choosing the same
    ''' category again does nothing.
    ''' </summary>
    Private Sub Select_View_ComboBox_経費区分_SelectionChanged(sender As Object, e As EventArgs)
        Try
            If Select_View_ComboBox_経費区分.IsKeyboardFocusWithin = False Then
            Else
                Dim select_Instance As H2Classes.Model.Row_KeihikubunMaster = TryCast(Select_View_ComboBox_経費区分.SelectedItem, H2Classes.Model.Row_KeihikubunMaster)
                If _Kihon_ViewModel.Selected_経費区分 IsNot Nothing AndAlso _Kihon_ViewModel.Selected_経費区分.Equals(select_Instance) Then
                Else
                    ' TryCast yields Nothing for an item of another type. The model then holds
                    ' Nothing, and only the estimate update is skipped.
                    _Kihon_ViewModel.Selected_経費区分 = TryCast(Select_View_ComboBox_経費区分.SelectedItem, H2Classes.Model.Row_KeihikubunMaster)
                    If _Kihon_ViewModel.Selected_経費区分 IsNot Nothing Then
                        _Kihon_ViewModel.Selected_経費区分.Comments = ""
                        _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.SetT031_設計書_積算From経費区分マスタ(_Kihon_ViewModel.Selected_経費区分,
                                            _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算)

                    End If

                    'ポップアップメッセージを消す
                    Border_PopupMessage.Visibility = Windows.Visibility.Collapsed

                    ' The setting is read from the design's serialized parameter-center string,
                    ' under section 直工機能設定 and key 複数設計書自動表示.
                    Dim S As String = New SkClasses.Common.SkStringMath.SkStringData().Get_dicserializeValue(
                        _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定,
                        "直工機能設定", "複数設計書自動表示")

                    ' Either "有効" or "有効にする" turns on the tab refresh; any other value, including
                    ' an empty one, leaves the tab alone.
                    If S = "有効" Or
                                S = "有効にする" Then

                        updateTabItem_複数設計書(False)

                    End If

                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


    ''' <summary>
    ''' 発注者コンボボックスのアイテムソースをセットする
    ''' </summary>
    ''' <param name="フィルタ条件"></param>
    ''' <param name="selectInstance"></param>
    ''' <param name="DropDownOpen"></param>
    ''' <param name="積算切り替え中"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComboBox_発注者マスター_filter_and_Select(フィルタ条件 As String,
                                        selectInstance As H2Classes.Model.row_HaccyuusyaMaster,
                                         ByRef DropDownOpen As Boolean,
                                        積算切り替え中 As Boolean) As Boolean

        ' Returns True only when the combo accepted selectInstance; in every other case
        ' Selected_発注者マスター ends up as a new empty row. The ByRef DropDownOpen is reset to False
        ' when it was requested and the filter left items to choose from, which tells the caller
        ' the request was taken over here.
        Dim ret As Boolean = False

        Try
            ' Detaching first means that setting filterRule and SelectedItem below cannot start
            ' the orderer handler.
            RemoveHandler Select_View_ComboBox_Haccyuusya.SelectionChanged, AddressOf Select_View_ComboBox_Haccyuusya_SelectionChanged

            Select_View_ComboBox_Haccyuusya.filterRule = フィルタ条件

            If selectInstance IsNot Nothing Then
                ' SelectedItem is read back after the assignment, so ret becomes True only if the
                ' combo actually holds an item afterwards.
                Select_View_ComboBox_Haccyuusya.SelectedItem = selectInstance
                If Select_View_ComboBox_Haccyuusya.SelectedItem IsNot Nothing Then
                    _Kihon_ViewModel.Selected_発注者マスター = TryCast(Select_View_ComboBox_Haccyuusya.SelectedItem, H2Classes.Model.row_HaccyuusyaMaster)
                    ret = True
                End If
            End If

            If Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                ' With items available but none selected, the model gets an empty orderer row.
                ' With no items at all, the Else branch does the same without touching the
                ' drop-down request.
                If Select_View_ComboBox_Haccyuusya.DispMeisai_Count > 0 Then
                    Select_View_ComboBox_Haccyuusya.SelectedItem = Nothing
                    _Kihon_ViewModel.Selected_発注者マスター = New H2Classes.Model.row_HaccyuusyaMaster
                    If DropDownOpen = True Then

                        'システムで表示された設計書を、エクセルプレビューで開いて保存する操作を繰り返したときに発生する
                        '「InvalidOperationException」を回避するために、
                        '「Loaded_Base()に移動する]
                        '併せて、
                        'tm_Haccyusyaタイマーの引数にあるDispatcherPriorityを
                        'ApplicationIdleに変更する
                        If _表示モード_新規or変更 Then
                            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                                     Try
                                                                         ' At ApplicationIdle, tm_Haccyusya is started only
                                                                         ' if the combo is still loaded, visible and empty
                                                                         ' and no auto-read is running, because any of these
                                                                         ' may have changed while the call was queued.
                                                                         If Select_View_ComboBox_Haccyuusya.IsLoaded = True And _
                                                                             Select_View_ComboBox_Haccyuusya.IsVisible = True AndAlso _
                                                                             Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing AndAlso _
                                                                             bln自動読込実行中 = False Then
                                                                             tm_Haccyusya.Start()
                                                                         End If
                                                                     Catch ex As Exception
                                                                         myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                                                         myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                                                     End Try
                                                                 End Sub), System.Windows.Threading.DispatcherPriority.ApplicationIdle)
                        End If

                        DropDownOpen = False
                    End If
                Else
                    _Kihon_ViewModel.Selected_発注者マスター = New H2Classes.Model.row_HaccyuusyaMaster
                End If
            End If
            ' The orderer name display is refreshed on every path, including when nothing was
            ' selected.
            Update画面上の発注者名表示(積算切り替え中)

            ' The handler is re-attached later through the Dispatcher rather than at once.
            ' Removing it before adding it keeps a single subscription, even if this routine runs
            ' again before the queued call.
            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                     RemoveHandler Select_View_ComboBox_Haccyuusya.SelectionChanged, AddressOf Select_View_ComboBox_Haccyuusya_SelectionChanged
                                                     AddHandler Select_View_ComboBox_Haccyuusya.SelectionChanged, AddressOf Select_View_ComboBox_Haccyuusya_SelectionChanged
                                                 End Sub), System.Windows.Threading.DispatcherPriority.Loaded)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' 画面上の発注者名表示を更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Update画面上の発注者名表示(積算切り替え中 As Boolean)
        ' InitializeAsync is called first on every refresh. Then, when an orderer is selected and
        ' no estimate switch is in progress, the first 工事情報 row named 発注者名 receives the auto-read
        ' orderer name if one is set, otherwise the master's 工事情報_発注者名. The orderer's Comments are
        ' cleared even during a switch.
        InitializeAsync()
        If _Kihon_ViewModel.Selected_発注者マスター Is Nothing = False Then
            If 積算切り替え中 = False Then
                Dim r =
                    _Kihon_ViewModel._clt工事情報.Where(Function(c) c.工事情報_項目名 = "発注者名").FirstOrDefault
                If r Is Nothing = False Then
                    If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_発注者名) = False Then
                        r.工事情報_項目値 = _Kihon_ViewModel.自動読込_発注者名
                    Else
                        r.工事情報_項目値 = _Kihon_ViewModel.Selected_発注者マスター.工事情報_発注者名
                    End If
                End If
            End If
            _Kihon_ViewModel.Selected_発注者マスター.Comments = ""

        End If
    End Sub

    ''' <summary>
    ''' コンボボックスのアイテムソースをセットする
    ''' </summary>
    ''' <param name="フィルタ条件"></param>
    ''' <param name="selectInstance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComboBox_計算設定_filter_and_Select_自動読込み(フィルタ条件 As String, selectInstance As H2Classes.Model.Row_KeisanSetteiMaster) As Boolean
        ' Filters the calculation-setting combo for auto-read and picks an item. It chooses the
        ' only remaining item when exactly one matches; otherwise it builds a copy of
        ' selectInstance with leading '-' characters stripped from its ID, provided the filter
        ' still admits that copy. Returns True when one of these was selected.
        Dim ret As Boolean = False
        Dim NewInstance As H2Classes.Model.Row_KeisanSetteiMaster
        Try

            ' Detached so that the selection made here does not run the user-change handler's
            ' confirmation and cascade; it is re-attached later through the Dispatcher.
            RemoveHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged

            Select_View_ComboBox_KeisanSettei.filterRule = フィルタ条件

            '計算設定は基本的にいくつもない
            'そのため、１つに絞られたらSelectedItemはそれにする
            If Select_View_ComboBox_KeisanSettei.DispMeisai_Count > 0 Then
                If Select_View_ComboBox_KeisanSettei.DispMeisai_Count = 1 Then

                    Select_View_ComboBox_KeisanSettei.SelectedItem = Select_View_ComboBox_KeisanSettei.DispMeisais.First
                    If _bln広島県単価 Then
                        Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & Select_View_ComboBox_KeisanSettei.DispMeisais.First.ID)
                    End If
                    ret = True
                ElseIf selectInstance IsNot Nothing AndAlso selectInstance.HyoujyunUser IsNot Nothing Then

                    NewInstance = New H2Classes.Model.Row_KeisanSetteiMaster
                    NewInstance.HyoujyunUser = selectInstance.HyoujyunUser
                    ' TrimStart removes every leading hyphen, so an ID of "--12" becomes "12".
                    ' Only HyoujyunUser and ID are copied to the new row.
                    NewInstance.ID = selectInstance.ID.TrimStart("-"c)
                    ' Exists_filterRule_Now checks the stripped row against the current filter. If
                    ' the row is absent, nothing is selected and ret stays False.
                    If Select_View_ComboBox_KeisanSettei.Exists_filterRule_Now(NewInstance) Then
                        Select_View_ComboBox_KeisanSettei.SelectedItem = NewInstance
                        If _bln広島県単価 Then
                            Select_View_ComboBox_KeisanSettei.SetToolTipText("元名称：" & NewInstance.ID)
                        End If
                        ret = True
                    End If

                End If
                ' With several items and no match, the selection is cleared rather than left on
                ' whatever was chosen before.
                If ret = False Then
                    Select_View_ComboBox_KeisanSettei.SelectedItem = Nothing
                End If
            Else
                Select_View_ComboBox_KeisanSettei.SelectedItem = Nothing
            End If

            ' The model and the ribbon button follow the combo. No selection clears Selected_計算設定
            ' and disables editing; a selection is stored, and its customization state is loaded
            ' through set計算設定カスタマイズ.
            If Select_View_ComboBox_KeisanSettei.SelectedItem Is Nothing Then
                _Kihon_ViewModel.Selected_計算設定 = Nothing
                RibbonButton_計算設定.IsEnabled = False
            Else
                _Kihon_ViewModel.Selected_計算設定 = Select_View_ComboBox_KeisanSettei.SelectedItem
                _Kihon_ViewModel.set計算設定カスタマイズ(_Kihon_ViewModel.Selected_計算設定)
                RibbonButton_計算設定.IsEnabled = True
            End If

            ' As in the orderer routine, removing before adding leaves exactly one subscription.
            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                     RemoveHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged
                                                     AddHandler Select_View_ComboBox_KeisanSettei.SelectionChanged, AddressOf Select_View_ComboBox_KeisanSettei_SelectionChanged
                                                 End Sub), System.Windows.Threading.DispatcherPriority.Loaded)


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

        Return ret
    End Function


End Class
