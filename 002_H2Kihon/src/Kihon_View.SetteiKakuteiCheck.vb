' Confirms and saves the settings chosen on the basic-input window, and handles the icon clicks
' that reset the calculation setting and the 歩掛 year to their defaults. Both icon handlers ask for
' confirmation and then pass the changed value, together with the other current selections, to
' changeCombo_広島佐賀. Saving runs in a fixed order: 積算の保存チェック, then 帳票関連初期化, then Update_複数設計書, then
' save設計書. The direct-cost button and the Closing handler both go through 積算保存, and the Closing
' prompt is skipped once DialogResult has been set. Ctrl+clicking the 歩掛年月日 label switches the
' developer controls on and off.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Threading
Imports H2.Master.Report.Master
Imports H2.Settings
Imports H2.ViewModel
Imports H2Classes.Common
Imports H2Classes.Model

Partial Public Class Kihon_View
    Inherits Window

    ''' <summary>
    ''' Handles a click on the calculation-setting icon and branches on whether the current setting
    ''' is customized. If it is, the setting is reset to the row selected in the combo. If it is
    ''' not, the setting is set back to the one stored on the selected ordering party (発注者). After a
    ''' reset, the detail rows are refreshed only when the multi-design-book list has entries or the
    ''' cost grid has more than one row; because the condition uses Or rather than OrElse, both
    ''' sides are always evaluated.
    ''' </summary>
    Private Sub Image_計算設定_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' カスタマイズされている is read on the currently selected setting, so that selection must not be
        ' Nothing when this handler runs.
        If _Kihon_ViewModel.Selected_計算設定.カスタマイズされている Then

            Dim msg As String
            '①を押したときのメッセージ
            msg = "計算設定は初期値から変更されています。" + vbCrLf
            ' The name shown in the prompt is the current setting's name, read before any reset.
            msg += "「" + _Kihon_ViewModel.Selected_計算設定.Name + "」の初期値に戻します。" + vbCrLf
            msg += vbCrLf
            msg += "よろしいですか？"
            ' The default button is No, so pressing Enter without choosing leaves everything
            ' unchanged.
            If MessageBox.Show(Me, msg, "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                '計算設定マスターのリストの中から、選択された計算設定を探してくる
                Dim vm_計算設定 = TryCast(Select_View_ComboBox_KeisanSettei.SelectedItem, Row_KeisanSetteiMaster)

                ' When the combo has no selection, or its item is not a Row_KeisanSetteiMaster,
                ' TryCast returns Nothing and the confirmed reset does nothing at all.
                If vm_計算設定 IsNot Nothing Then
                    '初期値をビューモデルに設定
                    _Kihon_ViewModel.Selected_計算設定 = vm_計算設定
                    '二回実行の可能性があるためスタートの年度を退避しておく
                    Dim start年度 As Date
                    ' When no 歩掛年月日 is selected, start年度 keeps the Date default value (0001-01-01)
                    ' and that value is passed on to changeCombo_広島佐賀.
                    If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                        start年度 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
                    End If
                    '初期値にコンボの値設定
                    '歩掛年度は未設定
                    changeCombo_広島佐賀(change_kind.計算設定, _Kihon_ViewModel.Selected_発注者マスター,
                                _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日,
                                _Kihon_ViewModel.Selected_単価地区, start年度, _Kihon_ViewModel.Selected_週休補正区分,
                                _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)

                    '一覧取得完了チェック
                    If _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細.Count > 0 _
                        Or Kihon_View_工事費1.ExGcSpreadGrid1.Rows.Count > 1 Then
                        '設計書に内容が取得できている場合

                        '複数設計書の計算設定ID　先頭をトリム
                        For Each r In _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細
                            ' Leading '-' characters are stripped from every row's setting ID; for
                            ' example "--A1" becomes "A1". The tab display and the reload of the
                            ' 工事費 control then follow.
                            r.T031_A042_計算設定マスター_ID =
                                r.T031_A042_計算設定マスター_ID.TrimStart("-"c)
                        Next

                        '択一工事タブの表示
                        複数工事Tab表示()

                        '更新された請負工事書を再読込する
                        Kihon_View_工事費1.Update_複数設計書()
                    Else
                        '取得内容無し
                        '請負工事書に直接変更内容を反映
                        '詳細データがない

                    End If
                End If
            End If
        Else
            '初期値でない、元に戻す処理
            If _Kihon_ViewModel.Selected_発注者マスター.get計算設定.ID <> "" Then
                '発注者の実行請負区分を部分的に取得して、undo　する
                Dim cup = From c In Select_View_ComboBox_KeisanSettei.lstMeisai Where c.HyoujyunUser = _Kihon_ViewModel.Selected_発注者マスター.get計算設定.HyoujyunUser And c.ID = _Kihon_ViewModel.Selected_発注者マスター.get計算設定.ID
                ' The LINQ query is lazy, so FirstOrDefault is what runs it; it yields Nothing
                ' when no combo row matches both HyoujyunUser and ID, and in that case no prompt
                ' is shown.
                Dim r = cup.FirstOrDefault
                If Not r Is Nothing Then
                    '①を押したときのメッセージ
                    Dim msg As String
                    msg = "計算設定を、発注者に設定されている" + vbCrLf
                    msg += "「" + r.Name + "」へ戻します。" + vbCrLf
                    msg += vbCrLf
                    msg += "よろしいですか？"
                    ' Confirmation again defaults to No.
                    If MessageBox.Show(Me, msg, "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                        Dim start年度 As Date
                        If _Kihon_ViewModel.Selected_歩掛年月日 IsNot Nothing Then
                            start年度 = _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日
                        End If
                        ' Clearing the setting that was loaded from the saved design book changes
                        ' 積算の保存チェック: an empty calculation-setting combo is then reported as
                        ' missing even in the change-existing mode.
                        If _LoadedSekkeisyoSelectedKeisanSetteiMaster IsNot Nothing Then
                            _LoadedSekkeisyoSelectedKeisanSetteiMaster = Nothing  '設計書初期起動時に選択されていた計算設定　(設計書に保存されている計算設定マスター）を解除
                        End If
                        ' The ordering party's own setting, not the combo row found above, is what
                        ' is passed as the new calculation setting.
                        changeCombo_広島佐賀(change_kind.計算設定, _Kihon_ViewModel.Selected_発注者マスター,
                                _Kihon_ViewModel.Selected_発注者マスター.get計算設定, _Kihon_ViewModel.Selected_単価適用日,
                                _Kihon_ViewModel.Selected_単価地区, start年度, _Kihon_ViewModel.Selected_週休補正区分,
                                _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)

                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Resets the 歩掛 year to the value produced by the ordering party's year rules, after asking
    ''' the user to confirm.
    ''' </summary>
    Private Sub Image_歩掛年度_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' This flag lets other code suppress the handler entirely, for example while the combos
        ' are being rebuilt.
        If _bln歩掛年度_MouseUp_無効 Then Exit Sub
        Dim msg As String
        '①を押したときのメッセージ
        msg = "発注者に設定されている歩掛年度に戻します。" + vbCrLf
        msg += vbCrLf
        msg += "よろしいですか？"
        ' Nothing changes unless the user answers Yes.
        If MessageBox.Show(Me, msg, "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
            '変化時　工種別歩掛年度取得
            If Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.Selected_工種別歩掛年度) Then
                ' The per-work-type 歩掛 year is cleared first, so the rule lookup below starts from
                ' the ordering party's own year and not from the previously chosen work-type year.
                _Kihon_ViewModel.Selected_工種別歩掛年度 = Nothing
            End If
            Dim bln年度取得Flag As Boolean
            ' The rule call receives the current 歩掛年月日 together with the party's year, year rule,
            ' month rule, display rule, ID and keyword, and returns whether a date was obtained.
            bln年度取得Flag = _Kihon_ViewModel_歩掛年月日.ルールによる歩掛年月日の取得(_Kihon_ViewModel.Selected_歩掛年月日, _
                            _Kihon_ViewModel.Selected_発注者マスター.歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.歩掛年度ルール,
                            _Kihon_ViewModel.Selected_発注者マスター.歩掛年月ルール, _Kihon_ViewModel.Selected_単価適用日,
                            _Kihon_ViewModel.Selected_発注者マスター.表示設定_ルール, False, _Kihon_ViewModel.Selected_発注者マスター.ID, _Kihon_ViewModel.Selected_工種別歩掛年度, _Kihon_ViewModel.Selected_発注者マスター.KeyWord)
            If bln年度取得Flag Then
                ' Selected_歩掛年月日 is read again after the rule call, so whatever that call leaves
                ' in the selection is the date applied. A False result from the call leaves the
                ' combos untouched.
                changeCombo_広島佐賀(change_kind.歩掛年度, _Kihon_ViewModel.Selected_発注者マスター, _Kihon_ViewModel.Selected_計算設定, _Kihon_ViewModel.Selected_単価適用日, _Kihon_ViewModel.Selected_単価地区, _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日, _Kihon_ViewModel.Selected_週休補正区分, _Kihon_ViewModel.Selected_経費区分, _Kihon_ViewModel.Selected_帳票パターン, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows or clears the report-pattern warning icon and its tooltip, and records a comment on
    ''' the ordering party. It returns False only when an exception is logged.
    ''' </summary>
    Private Function Validation_Info_帳票パターン(strMessage As String) As Boolean
        Try
            '警告アイコンsourceを設定eventは呼ばい
            Dim toolTip As New Controls.ToolTip
            ' A null or empty message means there is no mismatch: the same empty value is stored
            ' as the comment and the icon's tooltip and image are cleared.
            If String.IsNullOrEmpty(strMessage) Then
                _Kihon_ViewModel.Selected_発注者マスター.Comments_CyouhyouPattern = strMessage
                toolTip.Content = strMessage
                'ToolTipの色
                toolTip.ClearValue(Controls.Control.BackgroundProperty)
                '警告Viewが表示されない時ToolTipのclear
                Image_CyouhyouPattern.ClearValue(FrameworkElement.ToolTipProperty)
                '警告アイコンのsourceをclear
                Image_CyouhyouPattern.Source = Nothing
            Else
                ' With a message, the stored comment is a fixed mismatch text, while the tooltip
                ' shows the caller's message on a light-pink background.
                _Kihon_ViewModel.Selected_発注者マスター.Comments_CyouhyouPattern = "帳票パターンが違います。"
                toolTip.Content = strMessage
                toolTip.Background = New Media.SolidColorBrush(Media.Colors.LightPink)
                Image_CyouhyouPattern.ToolTip = toolTip
                Dim c As New ResourceManager
                ' The attention icon is built by ResourceManager from the resource name
                ' "attention_32px".
                Image_CyouhyouPattern.Source = c.CreateBitmapSource("attention_32px")
            End If
            Return True
        Catch ex As Exception
            ' Failures are written to both the event log and the file log as warnings, and are not
            ' shown to the user.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the design book and closes the window with DialogResult True; a failed save keeps the
    ''' window open.
    ''' </summary>
    Private Sub ButtonCyokko_Click(sender As Object, e As RoutedEventArgs)
        ' 積算保存 has already shown its own messages, so no further message is needed on failure.
        If Not 積算保存() Then Exit Sub
        ' The progress display moves on to the "経費" step only when all three flags hold: new or
        ' change mode, a successful auto-read, and the progress animation already showing.
        If _表示モード_新規or変更 AndAlso
           _bln自動読込成功 AndAlso
           _bln進捗アニメ表示 Then
            KihonJohoYomikomiProgressShow(
                "経費",
                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報,
                Nothing)
        End If
        ' DialogResult is set before Close so that Kihon_View_Closing sees HasValue and does not
        ' show its save prompt a second time.
        DialogResult = True
        Close()
    End Sub

    ''' <summary>
    ''' 請負工事(設計書)に設定された情報を保存する
    ''' </summary>
    Private Function 積算保存() As Boolean
        ' Returns True only when validation, the detail refresh and save設計書 all succeed. An
        ' exception is logged and ends at the final Return False.
        Try
            ' Validation shows its own message, so returning here keeps the window open with no
            ' further dialog.
            If Not 積算の保存チェック() Then Return False
            帳票関連初期化()

            '積算保存 コンボ値に設定されている値を設計書にコピー
            'SSOT
            Kihon_View_工事費1._T030_設計書インスタンス = _Kihon_ViewModel.T030_設計書インスタンス
            ' The 工事費 control is first given the same design-book instance as the view model, so
            ' the refresh writes into the object that save設計書 persists.
            If Not Kihon_View_工事費1.Update_複数設計書() Then Return False

            '工種別歩掛年度反映
            If _Kihon_ViewModel.Enable工種別歩掛年度 Then
                ' When the per-work-type year feature is enabled, an empty or missing list saves a
                ' blank per-work-type year.
                If _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari Is Nothing OrElse
                    _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari.Count = 0 Then
                    _Kihon_ViewModel.Selected_工種別歩掛年度 = ""
                Else
                    ' When the combo is enabled and the selected date equals the list's first
                    ' entry, blank is saved as well. Any other case stores KosyubetuBukakariNendo.
                    If _Kihon_ViewModel_歩掛年月日.IsBukakariComboEnable AndAlso
                        _Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日 = _Kihon_ViewModel_歩掛年月日.ListKosyubetuBukakari(0).歩掛年月日 Then
                        _Kihon_ViewModel.Selected_工種別歩掛年度 = ""
                    Else
                        _Kihon_ViewModel.Selected_工種別歩掛年度 = _Kihon_ViewModel_歩掛年月日.KosyubetuBukakariNendo

                    End If
                End If
            End If
            ' The save receives the basic and rental unit-price detail settings, the 歩掛 year
            ' history, the display mode and the selected input mode.
            If _Kihon_ViewModel.save設計書(_Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎,
                                          _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_損料,
                                          _Kihon_ViewModel_歩掛年月日.lst歩掛年度_履歴, _表示モード_新規or変更, ComboBox_設計書入力モード.SelectedValue) Then
                Return True
            Else
                ' Only a False return from save設計書 produces this message; exceptions are logged
                ' silently.
                MessageBox.Show(Me, "設計書の保存に失敗しました。")
                Return False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try
        Return False
    End Function

    '確定ボタンを押す前に、エラーチェックを行う
    Private Function 設定確定チェック(ByRef strErrorMessage As String, ByRef strKomoku As String) As Boolean
        ' Checks each setting in a fixed order and stops at the first one that is missing:
        ' ordering party, calculation setting, unit-price date, price district, 歩掛 year, the
        ' auto-read year, weekly-holiday correction, then expense class. Error text is appended to
        ' whatever strErrorMessage already holds, and strKomoku names the failing item.
        Try
            strKomoku = ""
            ' A Nothing message is normalised to "" so the concatenations below and the
            ' IsNullOrEmpty tests work.
            If strErrorMessage Is Nothing Then strErrorMessage = ""

            ' The ordering party is required only in new or change mode; this is also the only
            ' failure that leaves strKomoku blank.
            If _表示モード_新規or変更 Then
                If Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                    strErrorMessage = strErrorMessage & (Label_Haccyuusya.Content & vbCrLf & "を設定してください。")
                    Return False
                End If
            End If


            If Select_View_ComboBox_KeisanSettei.SelectedItem Is Nothing Then
                strErrorMessage = strErrorMessage + TextBlock_計算設定.Text + vbCrLf + "を設定してください。"
                strKomoku = TextBlock_計算設定.Text
                Return False
            End If

            ' The date check applies only while the combo is enabled; And evaluates both sides,
            ' but both are simple property reads.
            If ComboBox_TankaTekiyoubi.SelectedItem Is Nothing And ComboBox_TankaTekiyoubi.IsEnabled Then

                If _pdfconvkihon Is Nothing Then
                    _pdfconvkihon = New PDFConv.KihonDataConverter
                End If

                ' When the design book carries an auto-read definition ID, the converter supplies
                ' the message text. A 自動読込_単価適用日 of 0 selects the acquisition-error text, and any
                ' other value selects the confirmation-error text.
                If String.IsNullOrEmpty(_Kihon_ViewModel.
                                        T030_設計書インスタンス._T030_設計書.
                                        T030_M900_自動読込定義ID_自動) _
                                            = False Then
                    If _Kihon_ViewModel.自動読込_単価適用日 = 0 Then
                        strErrorMessage =
                            strErrorMessage +
                            _pdfconvkihon.GetErrorMessage(
                                _Kihon_ViewModel.
                                    T030_設計書インスタンス.
                                        _T030_設計書.
                                        T030_M900_自動読込定義ID_自動,
                                "単価適用日取得エラー")
                    Else
                        strErrorMessage =
                            strErrorMessage +
                            _pdfconvkihon.GetErrorMessage(
                                _Kihon_ViewModel.
                                    T030_設計書インスタンス.
                                        _T030_設計書.
                                        T030_M900_自動読込定義ID_自動,
                                "単価適用日確定エラー")
                    End If
                End If
                ' The generic "please set" text is added only when the message is still empty,
                ' that is when no auto-read text was added and the caller passed nothing in.
                If String.IsNullOrEmpty(strErrorMessage) Then
                    strErrorMessage = strErrorMessage + TextBlock_単価適用日.Text + vbCrLf + "を設定してください。"
                End If
                strKomoku = TextBlock_単価適用日.Text
                Return False
            End If

            If Select_View_ComboBox_単価地区.SelectedItem Is Nothing And Select_View_ComboBox_単価地区.IsEnabled Then
                If _pdfconvkihon Is Nothing Then
                    _pdfconvkihon = New PDFConv.KihonDataConverter
                End If

                If String.IsNullOrEmpty(_Kihon_ViewModel.
                                        T030_設計書インスタンス._T030_設計書.
                                        T030_M900_自動読込定義ID_自動) _
                                            = False Then
                    If String.IsNullOrEmpty(_Kihon_ViewModel.自動読込_単価地区) Then
                        strErrorMessage =
                            strErrorMessage +
                            _pdfconvkihon.GetErrorMessage(
                                _Kihon_ViewModel.
                                    T030_設計書インスタンス.
                                        _T030_設計書.
                                        T030_M900_自動読込定義ID_自動,
                                "単価地区取得エラー")
                    Else
                        strErrorMessage =
                            strErrorMessage +
                            _pdfconvkihon.GetErrorMessage(
                                _Kihon_ViewModel.
                                    T030_設計書インスタンス.
                                        _T030_設計書.
                                        T030_M900_自動読込定義ID_自動,
                                "単価地区確定エラー")
                    End If
                End If
                If String.IsNullOrEmpty(strErrorMessage) Then
                    strErrorMessage = strErrorMessage + TextBlock_単価地区.Text + vbCrLf + "を設定してください。"
                End If
                strKomoku = TextBlock_単価地区.Text
                Return False
            End If

            If ComboBox_歩掛年度.SelectedItem Is Nothing Then
                strErrorMessage = strErrorMessage + TextBlock_歩掛年度.Text + vbCrLf + "を設定してください。"
                strKomoku = TextBlock_歩掛年度.Text
                Return False
            End If
            ' The auto-read year checks run only when 自動読込_歩掛年度チェック is set. Blank and non-numeric
            ' values give the same not-loaded message, and a value that differs from the selected
            ' date adds the book's 積算基準書 edition.
            If _Kihon_ViewModel IsNot Nothing Then
                With _Kihon_ViewModel
                    If .自動読込_歩掛年度チェック _
                        Then

                        If String.IsNullOrWhiteSpace(.自動読込_歩掛年月日) Then
                            strErrorMessage = strErrorMessage +
                                "設計書の積算基準書適用年版の読込が出来ていません。"
                            strKomoku = TextBlock_歩掛年度.Text
                            Return False
                        End If
                        If IsNumeric(.自動読込_歩掛年月日) = False Then
                            strErrorMessage = strErrorMessage +
                                "設計書の積算基準書適用年版の読込が出来ていません。"
                            strKomoku = TextBlock_歩掛年度.Text
                            Return False
                        End If
                        ' Selected_歩掛年月日 is dereferenced here; the 歩掛年度 combo check above is on a
                        ' different control, so that check does not guard against a Nothing
                        ' selection here.
                        If _Kihon_ViewModel.Check自動読込歩掛年度(.Selected_歩掛年月日.歩掛年月日,
                            .自動読込_歩掛年月日) = False Then
                            strErrorMessage = strErrorMessage + TextBlock_歩掛年度.Text + vbCrLf + "歩掛年度が読込した設計書の積算基準適用年版と異なります。"
                            strErrorMessage = strErrorMessage + vbCrLf + "　読込した設計書の積算基準書適用年版：　" + .自動読込_積算基準書適用年版
                            strKomoku = TextBlock_歩掛年度.Text
                            ' Exit Function in a Boolean function returns the default False, so
                            ' this behaves like the Return False used elsewhere.
                            Exit Function
                        End If
                    End If
                End With
            End If

            If Select_View_ComboBox_週休2日補正.SelectedItem Is Nothing Then
                strErrorMessage = strErrorMessage + TextBlock_週休2日の補正.Text + vbCrLf + "を設定してください。"
                strKomoku = TextBlock_週休2日の補正.Text
                ' This is another Exit Function returning False, here when no weekly-holiday
                ' correction is selected.
                Exit Function
            End If

            ' The expense-class check appends its own text. On failure, the automatic jump to the
            ' expense screen after an auto-read is turned off so the user stays here to fix it.
            If _
                    設定確定チェック_経費区分(strErrorMessage) _
                = False Then
                strKomoku = TextBlock_経費区分.Text
                If _Kihon_ViewModel IsNot Nothing AndAlso
                        _Kihon_ViewModel._ViewModel_環境設定 IsNot Nothing Then
                    _Kihon_ViewModel._ViewModel_環境設定.自動読込後自動経費遷移解除(True)
                End If
                Return False
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
        ' True is reached only when every check above has passed.
        Return True
    End Function

    ''' <summary>
    ''' Reports a missing expense class only when the combo has no selection and it is required.
    ''' Because AndAlso binds tighter than OrElse, it is required when the combo is visible, or when
    ''' the layout is IH and the mode is new or change.
    ''' </summary>
    Private Function 設定確定チェック_経費区分(
            ByRef strErrorMessage As String) As Boolean
        Try
            If Select_View_ComboBox_経費区分.SelectedItem Is Nothing Then

                If Select_View_ComboBox_経費区分.IsVisible OrElse
                        IsLayout_IH() AndAlso _表示モード_新規or変更 Then
                    If _pdfconvkihon Is Nothing Then
                        _pdfconvkihon = New PDFConv.KihonDataConverter
                    End If


                    ' As with the unit-price date, an auto-read definition ID makes the converter
                    ' supply the text: an empty 自動読込_経費区分 selects the acquisition error, and a
                    ' non-empty value selects the confirmation error.
                    If String.IsNullOrEmpty(_Kihon_ViewModel.
                                            T030_設計書インスタンス._T030_設計書.
                                            T030_M900_自動読込定義ID_自動) _
                                                = False Then

                        If String.IsNullOrEmpty(
                        _Kihon_ViewModel.自動読込_経費区分) Then
                            strErrorMessage =
                                strErrorMessage + _pdfconvkihon.
                                        GetErrorMessage(
                                            _Kihon_ViewModel.
                                                T030_設計書インスタンス.
                                                    _T030_設計書.
                                                    T030_M900_自動読込定義ID_自動,
                                            "経費区分取得エラー")
                        Else
                            strErrorMessage =
                                strErrorMessage +
                                _pdfconvkihon.GetErrorMessage(
                                    _Kihon_ViewModel.
                                        T030_設計書インスタンス.
                                            _T030_設計書.
                                            T030_M900_自動読込定義ID_自動,
                                    "経費区分確定エラー")
                        End If
                    End If

                    ' The generic text is added only when nothing else is in the message yet.
                    If String.IsNullOrEmpty(strErrorMessage) Then
                        strErrorMessage = strErrorMessage + TextBlock_経費区分.Text + vbCrLf + "を設定してください。"
                    End If
                    Return False
                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
        ' True is reached when an item is selected, or when the combo is not required under the
        ' condition above.
        Return True
    End Function


    '集計保存を押した時に、エラーチェックを行う
    Private Function 積算の保存チェック() As Boolean
        ' Runs before saving and, unlike 設定確定チェック, collects every missing item into one list, one
        ' label per line. The exception is a missing 歩掛年月日, which shows its own message at once.
        ' On success it resets unregistered unit-price detail IDs to unset.
        Try
            Dim strMsg As String = ""

            If _表示モード_新規or変更 Then
                If Select_View_ComboBox_Haccyuusya.SelectedItem Is Nothing Then
                    strMsg = strMsg & (Label_Haccyuusya.Content & vbCrLf)
                End If
            End If

            If Select_View_ComboBox_KeisanSettei.SelectedItem Is Nothing Then

                ' An empty calculation-setting combo is allowed only in the change-existing mode,
                ' and only while the view model still holds a setting and the design book's loaded
                ' setting has not been cleared.
                If _表示モード_新規or変更 OrElse
                        _Kihon_ViewModel.Selected_計算設定 Is Nothing OrElse
                        _LoadedSekkeisyoSelectedKeisanSetteiMaster Is Nothing Then

                    strMsg = strMsg + TextBlock_計算設定.Text + vbCrLf
                End If
            End If

            ' The unit-price date and the price district count as missing only while their combos
            ' are enabled.
            If ComboBox_TankaTekiyoubi.SelectedItem Is Nothing And ComboBox_TankaTekiyoubi.IsEnabled Then
                strMsg = strMsg + TextBlock_単価適用日.Text + vbCrLf
            End If

            If Select_View_ComboBox_単価地区.SelectedItem Is Nothing And Select_View_ComboBox_単価地区.IsEnabled Then
                strMsg = strMsg + TextBlock_単価地区.Text + vbCrLf
            End If

            If ComboBox_歩掛年度.SelectedItem Is Nothing Then
                strMsg = strMsg + TextBlock_歩掛年度.Text + vbCrLf
            End If

            ' The message refers to the item numbers shown in each layout: ② in the IH layout and
            ' ① otherwise. It returns before any other missing items are reported.
            If ComboBox_歩掛年月日.SelectedItem Is Nothing Then
                If IsLayout_IH() Then
                    MessageBox.Show(Me, _
                        "「②-５ 歩掛年度」 を変更する場合は、「②-1 発注者」を選択してください。" & vbCrLf &
                        "「単価詳細」を変更しない場合は、「×」ボタンでこの画面を閉じてください。",
                        "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    MessageBox.Show(Me, _
                        "「①-５ 歩掛年度」 を変更する場合は、「①-1 発注者」を選択してください。" & vbCrLf &
                        "「単価詳細」を変更しない場合は、「×」ボタンでこの画面を閉じてください。",
                        "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If

                Return False
            End If

            If Select_View_ComboBox_週休2日補正.Visibility = Visibility.Visible And
              Select_View_ComboBox_週休2日補正.SelectedItem Is Nothing Then
                strMsg = strMsg + TextBlock_週休2日の補正.Text + vbCrLf
            End If

            ' In the IH layout the expense class counts as set when it has either display text or
            ' a selected item; other layouts require a selected item.
            If Select_View_ComboBox_経費区分.Visibility = Visibility.Visible Then
                If IsLayout_IH() Then
                    If String.IsNullOrWhiteSpace(
                        Select_View_ComboBox_経費区分.SelectedItem_表示文字) AndAlso
                        Select_View_ComboBox_経費区分.SelectedItem Is Nothing Then
                        strMsg = strMsg + TextBlock_経費区分.Text + vbCrLf
                    End If
                Else
                    If Select_View_ComboBox_経費区分.SelectedItem Is Nothing Then
                        strMsg = strMsg + TextBlock_経費区分.Text + vbCrLf
                    End If
                End If
            End If

            ' Any missing item aborts the save. A running auto-read progress display is switched
            ' to "中断" first.
            If strMsg <> "" Then
                If _bln自動読込成功 Then
                    KihonJohoYomikomiProgressShow(
                        "中断", "", "")
                End If
                ' In the IH layout the summary tab is brought forward so that the listed fields
                ' are visible behind the dialog.
                If IsLayout_IH() AndAlso
                    TabItem_SoukatuJyouhou.IsSelected = False Then
                    TabItem_SoukatuJyouhou.IsSelected = True
                End If
                MessageBox.Show(Me, _
                    strMsg + vbCrLf + "が選択されていません", "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return False
            End If

            '未設定時の単価詳細設定のIDを設定無しにもどす
            _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.set未登録単価を未設定に()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
        ' True is reached when nothing was missing and the unit-price reset completed without an
        ' exception.
        Return True
    End Function

    ''' <summary>
    ''' Closing
    ''' </summary>
    Private Sub Kihon_View_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        ' Runs on every close attempt, but prompts only when the window is enabled and
        ' DialogResult is still unset, which is the case for the first close by the × button.
        ' Closes that follow ButtonCyokko_Click skip the prompt.
        Try
            If Me.IsEnabled Then
                ' Any pending cell edit in the work-information grid is committed first so that a
                ' Yes answer saves what the user last typed.
                If Not DialogResult.HasValue Then
                    'ウィンドウが操作可能かつDialogResultがNothing(最初)なら
                    GcSpreadGrid_工事情報.CommitCellEdit(True)
                    '最初の一度だけ「×」ボタンが押されたときの処理
                    Dim msgStr = "設定した内容を保存しますか？" + vbCrLf
                    ' The Yes and No descriptions depend on the mode: new or change leads on to
                    ' the expense screen, while the other mode returns to the direct-cost screen.
                    If _表示モード_新規or変更 Then
                        msgStr += vbCrLf + "はい       ：保存して経費画面へ進む"
                        msgStr += vbCrLf + "いいえ     ：破棄して設計書選択画面に戻る"
                    Else
                        msgStr += vbCrLf + "はい       ：保存して直工画面へ戻る"
                        msgStr += vbCrLf + "いいえ     ：破棄して直工画面へ戻る"
                    End If
                    msgStr += vbCrLf + "キャンセル：基本入力画面に戻る"

                    ' Cancel is the default button, so Enter or Esc keeps the window open.
                    Select Case MessageBox.Show(
                                Owner:=Me,
                                messageBoxText:=msgStr,
                                caption:="確認",
                                button:=Windows.MessageBoxButton.YesNoCancel,
                                icon:=Windows.MessageBoxImage.Question,
                                defaultResult:=Windows.MessageBoxResult.Cancel)
                            '結果によって、処理分岐
                        Case Windows.MessageBoxResult.Yes
                            ' Yes saves the book. A failed save cancels the close so the user can
                            ' correct the input.
                            If 積算保存() Then
                                DialogResult = True

                                If _表示モード_新規or変更 AndAlso
                                        _bln進捗アニメ表示 Then

                                    ' The progress display moves to the "経費" step only in new or
                                    ' change mode while the animation is showing.
                                    KihonJohoYomikomiProgressShow(
                                        "経費",
                                        _Kihon_ViewModel.
                                            T030_設計書インスタンス._T030_設計書.
                                                T030_M900_自動読込基本情報,
                                        "")
                                End If

                            Else
                                e.Cancel = True
                            End If
                        Case Windows.MessageBoxResult.No
                            ' No discards the changes and lets the close proceed; a progress
                            ' display started by a successful auto-read is ended here.
                            If _bln進捗アニメ表示 AndAlso
                                _bln自動読込成功 Then

                                Dim vm進捗 As New H2Classes.View.H2ProgressViewManager
                                vm進捗.ProgressEnd()
                            End If
                        Case Windows.MessageBoxResult.Cancel
                            ' Cancel keeps the window open and returns the user to basic input.
                            e.Cancel = True
                        Case Else
                            'Nothing
                    End Select
                End If
            End If
        Catch ex As Exception
            ' Exceptions are only logged, and e.Cancel is not set, so the window still closes.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Windowが完全に閉じられた後に行われる処理
    ''' </summary>
    Private Sub Kihon_View_Unloaded(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Toggles the developer controls, using the visibility of the unit-price list button as the
    ''' current state. When that button is collapsed, everything is shown, including that button;
    ''' otherwise the controls are hidden again.
    ''' </summary>
    Private Sub デバッグモードと一般モードの切り替え()
        ' Showing the button on this branch is what makes the next call take the hiding branch.
        If RibbonButton_単価の種類_単価名の一覧確認.Visibility = Visibility.Collapsed Then
            '通常モード

            TextBlock_歩掛年月日.Text = "歩掛年月日"
            ComboBox_歩掛年月日.Visibility = Visibility.Visible
            Label_経費区分.Visibility = Visibility.Visible
            Select_View_ComboBox_経費区分.Visibility = Visibility.Visible
            RibbonTab_開発.Visibility = Visibility.Visible

            RibbonButton_単価の種類_単価名の一覧確認.Visibility = Visibility.Visible
        Else
            'デバッグモード
            If Global_Variable.Program_Mode = 1 Then
                ' On the hiding branch, the 歩掛年月日 label and combo stay visible only when
                ' Program_Mode equals 1.
                TextBlock_歩掛年月日.Text = "歩掛年月日"
                ComboBox_歩掛年月日.Visibility = Visibility.Visible
            Else
                TextBlock_歩掛年月日.Text = ""
                ComboBox_歩掛年月日.Visibility = Visibility.Collapsed
            End If

            ' The expense-class controls are hidden only outside new or change mode and outside
            ' the IH layout, so the checks above that depend on their visibility stay unchanged in
            ' those modes.
            If (_表示モード_新規or変更) = False And
                    IsLayout_IH() = False Then
                Label_経費区分.Visibility = Visibility.Collapsed
                Select_View_ComboBox_経費区分.Visibility = Visibility.Collapsed
            End If
            RibbonTab_開発.Visibility = Visibility.Collapsed

            RibbonButton_単価の種類_単価名の一覧確認.Visibility = Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' A plain click on the 歩掛年月日 label does nothing; only a Ctrl+click switches modes.
    ''' </summary>
    Private Sub TextBlock_歩掛年月日_MouseUp(sender As Object,
              e As Input.MouseButtonEventArgs)

        ' The And is a bitwise test on the modifier flags, so it also matches when Shift or Alt is
        ' held together with Ctrl.
        If ((Input.Keyboard.Modifiers And Input.ModifierKeys.Control) > 0) Then
            デバッグモードと一般モードの切り替え()
        End If

    End Sub


End Class
