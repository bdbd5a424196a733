' Switches the active 積算 row of the design document and then re-runs the dependent selection
' combos in a fixed order. change積算 makes the chosen row active, refreshes colours, buttons and
' input mode, and fills in default 単価適用日, 単価地区 and 計算設定 values. It then resolves the 単価地区 and 経費区分
' rows and calls changeCombo_広島佐賀 with index 1, so every stage runs. changeCombo_広島佐賀 runs a stage
' whenever the changed-combo index is at or below that stage's number, because each filter depends
' on the selections made before it. 発注者の選択チェック and 単価適用日の選択チェック enable or disable the later combos
' and set their hint messages.
Imports H2.Kihon
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog

Partial Public Class Kihon_View
    Inherits Window






#Region "mix1_積算インスタンス"

    ''' <summary>
    ''' Returns True in every case, including missing data and caught exceptions, so the return
    ''' value cannot tell a caller whether the switch worked.
    ''' </summary>
    Private Function change積算(積算ID As Integer) As Boolean
        Try
            ' Must run first: every later read goes through activeT031_設計書_積算, which this call
            ' points at the row for 積算ID.
            Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.積算Change(積算ID)

            update積算表現_背景色(積算ID)
            update積算追加削除ボタン()
            設計書入力モード切り替え(積算ID, Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_I012_入力支援モード)

            ' The UI refresh calls above have already run when this check fails; the method then
            ' stops after the message and still returns True.
            If IsNothing(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                MessageBox.Show("設計書の積算データが読み込まれていません。" + vbCrLf + "処理を中断します。")
                Return True
            End If
            '帳票で、発注者指定がない場合で、単価適用日の標準値があれば設定する
            If Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定.get_clt単価詳細設定_From設計書_積算(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算) Then
                ' With no 発注者 ID, the first 基礎 row whose TankaSyuruiNo is 2 supplies the defaults.
                ' Its TekiyouNengetu goes through CInt, so it must hold a numeric value.
                If String.IsNullOrEmpty(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get発注者マスター().ID) Then
                    Dim row As row_単価詳細設定 = Me._Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._clt単価詳細設定_基礎.Where(Function(c) c.TankaSyuruiNo = 2).FirstOrDefault
                    If Not IsNothing(row) Then
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A037_単価適用日 = CInt(row.TekiyouNengetu)
                        Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A039_単価地区 = row.Chiku
                    End If

                    ' Only when not in 新規or変更 display mode and no 計算設定 ID is stored yet. The 計算設定
                    ' combo entry whose Name equals the design document's 初期値名称 supplies both the
                    ' ID and the standard-user flag.
                    If Not Me._表示モード_新規or変更 Then
                        If Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_ID = "" Then
                            Dim row2 As Row_Select_Base = Me.Select_View_ComboBox_KeisanSettei.lstMeisai.Where(Function(c) c.Name = Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_A008_初期値名称).FirstOrDefault
                            If Not IsNothing(row2) Then
                                Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_標準ユーザー = row2.HyoujyunUser
                                Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A042_計算設定マスター_ID = row2.ID

                            End If

                        End If

                    End If

                End If

            End If

            ' Timing lines are written only when bln速度チェックログ書出し is set; each label names the step
            ' just started or finished.
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " changeCombo_広島佐賀　開始 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            ' Looks up the combo row for the stored 単価地区 value, which the 単価地区 stage uses as its
            ' preferred selection.
            Dim k2_ As New Kihon_ViewModel_単価地区
            Dim selected単価地区 As Row_Select_Base = k2_.get単価地区(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A039_単価地区)
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " get単価地区　完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            ' Copies the stored 工種別歩掛年度. A non-blank value enables the control, but a blank one
            ' leaves the enable flag as it was.
            Me._Kihon_ViewModel.Selected_工種別歩掛年度 = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_工種別歩掛年度
            If Not String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_工種別歩掛年度) Then
                Me._Kihon_ViewModel.Enable工種別歩掛年度 = True
            End If

            Dim selected経費区分 As Row_KeihikubunMaster
            ' When 複数設計書 明細 rows exist, 経費区分 comes from the 明細 row returned for this 積算ID and 0;
            ' if that lookup returns Nothing, or there are no rows, the active row's own master is
            ' used.
            If Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.lstT031_複数設計書_明細.Count > 0 Then
                Dim row As Row_T031_設計書_積算 = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.get複数設計書_明細(Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_L001_積算ID, 0)
                If row Is Nothing Then
                    selected経費区分 = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get経費区分マスター()
                Else
                    selected経費区分 = row.get経費区分マスター()
                End If
            Else
                selected経費区分 = Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get経費区分マスター()
            End If

            ' Index 1 runs every stage. True for 積算切り替え中 stops the 計算設定 stage from overwriting the
            ' row's stored values and is also passed to the 発注者 filter, the 単価地区 filter and
            ' 単価詳細設定の更新.
            Call changeCombo_広島佐賀(1, Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get発注者マスター(),
                                                    Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.get計算設定マスター(),
                                                    Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_A037_単価適用日,
                                                    selected単価地区,
                                                    Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_D000_歩掛年月日,
                                                    Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_週休補正区分,
                                                    selected経費区分,
                                                    Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.get帳票パターン(), True)
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " changeCombo_広島佐賀　完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
        Catch ex As Exception

            ' An exception is written as a Warning to both the event log and the file log. The
            ' steps after the failing line do not run, and the method still returns True.
            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' 変更の起きたComboIndex is the first stage to redo: 1 発注者, 2 計算設定, 3 単価適用日, 4 単価地区, 5 歩掛年月日, 6
    ''' display and 単価詳細 refresh, 7 週休, 8 経費区分 and 帳票パターン. For example, index 3 keeps the 発注者 and
    ''' 計算設定 combos as they are and redoes everything from 単価適用日 on. The selected* arguments are the
    ''' preferred values for each stage.
    ''' </summary>
    Private Function changeCombo_広島佐賀(変更の起きたComboIndex As Integer, selected発注者 As row_HaccyuusyaMaster, selected計算設定 As Row_KeisanSetteiMaster, selected単価適用日 As Integer, selected単価地区 As Row_Select_Base,
                                            selected歩掛年月日 As Date, selected週休補正区分 As String, selected経費区分 As Row_KeihikubunMaster, selected帳票パターン As Row_CyouhyouPatternMaster, 積算切り替え中 As Boolean) As Boolean
        ' Passed to each filter call; it starts True and is False whenever the automatic load
        ' succeeded.
        Dim blnWithInsatu_Seigyo As Boolean
        blnWithInsatu_Seigyo = True
        Try
            If Me._bln自動読込成功 = True Then
                blnWithInsatu_Seigyo = False
            End If

            ' A ja-JP culture that ignores user overrides and uses the Gregorian calendar. Only
            ' the 歩掛 list builder below uses it.
            Dim JpCalendar As New Globalization.CultureInfo("ja-JP", False)

            JpCalendar.DateTimeFormat.Calendar = New Globalization.GregorianCalendar

            If 変更の起きたComboIndex <= 1 Then
                Me.ComboBox_発注者マスター_filter_and_Select("", selected発注者, blnWithInsatu_Seigyo, 積算切り替え中)
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_発注者マスター_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 2 Then
                Me.発注者の選択チェック()
                ' Filters with the 発注者 passed in, not the view model's selection, so selected発注者
                ' must not be Nothing when this stage runs.
                Me.ComboBox_計算設定_filter_and_Select(selected発注者.KeisanSetteiRule, selected計算設定, blnWithInsatu_Seigyo)

                If 積算切り替え中 = False Then
                    ' Only on a user change, not while switching 積算: copies the newly selected
                    ' 計算設定's values into the active 積算 row.
                    Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.SetT031_設計書_積算From計算設定マスタ(Me._Kihon_ViewModel.Selected_計算設定, Me._Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算)
                End If
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " SetT031_設計書_積算From計算設定マスタ 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 3 Then
                Me.Validation_Info_計算設定()
                If Me._bln自動読込成功 = True Then
                    If selected単価適用日 = 0 Then
                        blnWithInsatu_Seigyo = False
                    Else
                        blnWithInsatu_Seigyo = False
                    End If
                End If
                Me.ComboBox_単価適用日_filter_and_Select("", selected単価適用日, blnWithInsatu_Seigyo)
                If Me._bln自動読込成功 = True Then
                    blnWithInsatu_Seigyo = False
                End If
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_単価適用日_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 4 Then

                ' Runs before the 単価地区 filter so the enable state matches the 単価適用日 that was just
                ' selected.
                Me.単価適用日の選択チェック()
                Me.ComboBox_単価地区_filter_and_Select(selected単価地区, blnWithInsatu_Seigyo, 積算切り替え中)
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_単価地区_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 5 Then
                Me.Validation_Info_単価地区()
                Dim r As (List(Of Row_歩掛年月日), Date?) = Nothing
                ' Builds the 歩掛年度 list for the current 発注者 and 単価適用日. A returned date replaces the
                ' requested 歩掛年月日 before selection. The combo and its view model get the same
                ' list.
                r = Me.Create歩掛年度表示リストAnd歩掛年月日(Me._Kihon_ViewModel.Selected_発注者マスター, selected単価適用日, selected歩掛年月日, JpCalendar)

                If IsNothing(r) Then
                    Return False
                End If
                If r.Item2.HasValue Then
                    selected歩掛年月日 = r.Item2.Value
                End If

                Me.ComboBox_歩掛年度.ItemsSource = r.Item1
                Me._Kihon_ViewModel_歩掛年月日.BukakariNedoItemSouce = r.Item1

                Me.ComboBox_歩掛年月日_filter_and_Select(selected歩掛年月日, blnWithInsatu_Seigyo)
            End If

            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_歩掛年月日_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 6 Then
                ' update表示設定 runs only after the window has loaded.
                If Me._blnLoaded = True Then

                    Me._Kihon_ViewModel.update表示設定()
                End If

                ' The 施工パッケージ text comes from the selected 歩掛年月日 and is cleared when none is
                ' selected.
                If IsNothing(Me._Kihon_ViewModel.Selected_歩掛年月日) Then
                    Me.TextBox_施工パッケージ設定.Text = ""
                Else
                    Me.TextBox_施工パッケージ設定.Text = Me._Kihon_ViewModel.get施工パッケージ基準名(Me._Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                End If

                Me.単価詳細設定の更新(積算切り替え中)

                Me.Validation_Info_歩掛年月日()

                If Not Me._Kihon_ViewModel_歩掛年月日 Is Nothing Then
                    If Not Me._Kihon_ViewModel.T030_設計書インスタンス Is Nothing Then
                        If Not Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書 Is Nothing Then

                            ' The design document's パラメータセンタ設定 takes priority; when it is blank,
                            ' the selected 発注者's setting is used.
                            If String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定) Then
                                Me._Kihon_ViewModel_歩掛年月日.CheckKosyuBetuBukakari(Me._Kihon_ViewModel.Selected_発注者マスター.パラメータセンタ設定, Me._Kihon_ViewModel.Selected_単価適用日)
                            Else
                                Me._Kihon_ViewModel_歩掛年月日.CheckKosyuBetuBukakari(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定, Me._Kihon_ViewModel.Selected_単価適用日)
                            End If
                        End If
                    End If
                End If
            End If

            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " 単価詳細設定の更新 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

            If 変更の起きたComboIndex <= 7 Then

                Me.ComboBox_週休2日の補正_filter_and_Select(selected週休補正区分, blnWithInsatu_Seigyo)
            End If

            If 変更の起きたComboIndex <= 8 Then
                ' Three choices for the 経費区分 filter. An auto-load keyword that is already
                ' confirmed wins. Next, in test auto-計上 mode with an empty combo and no auto-load
                ' 経費区分, GetJidoKeijoKeihiKubun is called, and if it returns True the confirmed
                ' keyword is used and the flag is cleared so this happens once. Otherwise the
                ' combo is filtered again.
                If Not String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.自動読込_経費区分_確定KeyWord) Then
                    Me.ComboBox_経費区分_filter_and_Select(Me._Kihon_ViewModel.自動読込_経費区分_確定KeyWord, selected経費区分, blnWithInsatu_Seigyo)
                ElseIf Me._blnTestModeJidoKeijo AndAlso IsNothing(Me.Select_View_ComboBox_経費区分.SelectedItem) AndAlso String.IsNullOrEmpty(Me._Kihon_ViewModel.自動読込_経費区分) AndAlso Me.GetJidoKeijoKeihiKubun(Me._Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込ファイル_自動, selected経費区分) Then
                    Me.ComboBox_経費区分_filter_and_Select(Me._Kihon_ViewModel.自動読込_経費区分_確定KeyWord, selected経費区分, blnWithInsatu_Seigyo)
                    Me._blnTestModeJidoKeijo = False
                ElseIf Not (変更の起きたComboIndex >= 7 And Not IsNothing(Me.Select_View_ComboBox_経費区分.SelectedItem)) Then
                    Dim strkeymoji As String = ""
                    ' The keyword is the 計算設定's 絞込キーワード, or the 発注者's KeihiKubunRule when no 計算設定
                    ' is selected or its keyword is blank.
                    If IsNothing(Me._Kihon_ViewModel.Selected_計算設定) OrElse String.IsNullOrWhiteSpace(Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード) Then
                        strkeymoji = Me._Kihon_ViewModel.Selected_発注者マスター.KeihiKubunRule
                    Else
                        strkeymoji = Me._Kihon_ViewModel.Selected_計算設定.経費区分_絞込キーワード
                    End If
                    Me.ComboBox_経費区分_filter_and_Select(strkeymoji, selected経費区分, blnWithInsatu_Seigyo)
                End If
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_経費区分_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            If 変更の起きたComboIndex <= 8 Then
                ' Filters by the 発注者's 帳票パターン rule and always passes False in place of
                ' blnWithInsatu_Seigyo.
                Me.ComboBox_帳票パターン_filter_and_Select(Me._Kihon_ViewModel.Selected_発注者マスター.帳票パターン_ルール, selected帳票パターン, False)
            End If
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " ComboBox_帳票パターン_filter_and_Select 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            ' Runs for every index, even when all numbered stages were skipped.
            Me.Validation_Info_帳票パターン()
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " Validation_Info_帳票パターン 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If
            ' Final step for every index; it runs after all the combo selections above are
            ' settled.
            Me.設定内容更新()
            If bln速度チェックログ書出し Then
                Me.myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & CStr(Now.Millisecond) & " 設定内容更新 完了 ", System.Diagnostics.EventLogEntryType.Warning, 1)
            End If

        Catch ex As Exception

            Me.myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning, 1)
        End Try
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Shows or hides the 単価地区 label, combo and image together.
    ''' </summary>
    Private Sub Set単価地区Visibiity(newVisibility As Visibility)

        Me.Label_TankaChiku.Visibility = newVisibility
        Me.Select_View_ComboBox_単価地区.Visibility = newVisibility

        Me.Image_単価地区.Visibility = newVisibility
    End Sub

    ''' <summary>
    ''' With no 発注者, disables 単価適用日 and 単価地区 and shows a hint that uses 工種 instead of 発注者 when IsGr
    ''' is set. With a 発注者, both combos are enabled only when its 基準_単価名 is empty; otherwise they
    ''' are disabled and cleared.
    ''' </summary>
    Private Function 発注者の選択チェック() As Boolean

        If IsNothing(Me.Select_View_ComboBox_Haccyuusya.SelectedItem) Then
            Dim hanteimoji As String = "発注者"
            If Me.Global_Variable.IsGr = True Then
                hanteimoji = "工種"
            End If

            Me.ComboBox_TankaTekiyoubi.IsEnabled = False
            Me.TextBlock_単価適用日_Message.Text = String.Format("{0}を選択しないと変更できません", hanteimoji)

            Me.Select_View_ComboBox_単価地区.IsEnabled = False
            Me.TextBlock_単価地区_Message.Text = String.Format("{0}を選択しないと変更できません", hanteimoji)

        Else
            If Me._Kihon_ViewModel.Selected_発注者マスター.get基準_単価名() = "" Then
                Me.ComboBox_TankaTekiyoubi.IsEnabled = True
                Me.Select_View_ComboBox_単価地区.IsEnabled = True
            Else
                Me.ComboBox_TankaTekiyoubi.IsEnabled = False
                Me.ComboBox_TankaTekiyoubi.SelectedItem = Nothing
                Me.Select_View_ComboBox_単価地区.IsEnabled = False
                Me.Select_View_ComboBox_単価地区.SelectedItem = Nothing

            End If
            Me.TextBlock_単価適用日_Message.Text = ""
            Me.TextBlock_単価地区_Message.Text = ""
        End If

        ' With IsGr set, the 単価地区 controls are hidden only for the one named 発注者; with no 発注者 or
        ' any other one, they stay visible.
        If Me.Global_Variable.IsGr = True Then
            Dim vis As Visibility = Visibility.Visible
            If Not IsNothing(Me.Select_View_ComboBox_Haccyuusya.SelectedItem) Then
                Dim tmp As String = Me.Select_View_ComboBox_Haccyuusya.SelectedItem.Name
                If Not String.IsNullOrEmpty(tmp) Then

                    If tmp = "IPHシステム（建築）" Then
                        vis = Visibility.Hidden
                    End If
                End If
            End If
            Me.Set単価地区Visibiity(vis)
        End If
    End Function

    Private Function 単価適用日の選択チェック() As Boolean
        ' 歩掛年度 stays enabled without a 単価適用日 when the 発注者 has a 基準_単価名, because those combos are
        ' cleared on purpose in that case.
        If Me.ComboBox_TankaTekiyoubi.SelectedItem Is Nothing And Me._Kihon_ViewModel.Selected_発注者マスター.get基準_単価名() = "" Then
            Me.ComboBox_歩掛年度.IsEnabled = False
            Me.TextBlock_歩掛年度_Message.Text = "単価適用日を選択しないと変更できません"
        Else
            Me.ComboBox_歩掛年度.IsEnabled = True
            Me.TextBlock_歩掛年度_Message.Text = ""
        End If

        ' With IsGr set, this replaces the 単価地区 enable state set by 発注者の選択チェック, making it depend
        ' only on whether a 単価適用日 is selected.
        If Me.Global_Variable.IsGr = True Then

            If Me.ComboBox_TankaTekiyoubi.SelectedItem Is Nothing Then
                Me.Select_View_ComboBox_単価地区.IsEnabled = False
                Me.TextBlock_単価地区_Message.Text = "歩掛年度を選択しないと変更できません"
            Else
                Me.Select_View_ComboBox_単価地区.IsEnabled = True
                Me.TextBlock_単価地区_Message.Text = ""
            End If
        End If

        Return True
    End Function

End Class
