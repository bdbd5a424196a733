' Applies per-row correction settings (surcharges, tyre wear, rental, loss-rate and rebar
' corrections, package aggregation) to the row selected in dgrMeisai, then recalculates and
' redraws the unit-price table. CheckBox割増 checks the row's unit-price kind, maps the control name
' to a correction name, and records the value either as あり/なし or as the combo value. It copies
' that value into matching condition rows, carries it over through the view model, and then calls
' CheckBox割増_再表示. The redisplay step runs Saikensan_sub with gstrMode set to "再計算" and
' _dic設定("最終計算") set to "True", restores both afterwards, and then rebuilds names and the grid.
' The other handlers toggle PDF auto-conditions, the ICT flag, the visibility of correction
' columns, and name/spec editing, all through the shared _dic設定 dictionary and H2_SP_Yobidashi
' globals.
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports H2.Tankahyo.Om
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_JyokeSentaku
    Inherits Window

#Region "変数"

    ''' <summary>発注者名</summary>
    ''' <summary>設定用辞書</summary>

#End Region

#Region "関数 "
    ''' <summary>
    ''' Returns False when there is no current row, when the row is locked, or when an exception is
    ''' caught, and True once the setting has been applied and redisplayed. strName is the sender
    ''' control's name, and objAtai is the checkbox state or the combo text.
    ''' </summary>
    Private Function CheckBox割増(strName As String, objAtai As Object) As Boolean
        Try
            If dgrMeisai.CurrentItem Is Nothing Then
                Return False
            End If
            ' m900 holds the row's key/value parameter string, and every later PrmGet for this row
            ' reads from it.
            Dim col_番号 As String = dgrMeisai.CurrentItem.m900
            ' The package-aggregation button skips the unit-price lock check entirely.
            If strName <> "Button_施工パッケージ明細集計" Then
                ' The Trim guard matters because String.Contains("") is True, so without it an
                ' empty spTanka would count as locked.
                If Trim(skData.PrmGet(col_番号, "spTanka")) <> "" Then
                    ' The containment runs in reverse: the test is whether the spTanka value is a
                    ' substring of the literal. "見積単価" or "直接単価入力" matches, and so does a shorter
                    ' fragment such as "単価".
                    If "見積単価　直接単価入力".Contains(skData.PrmGet(col_番号, "spTanka")) Then
                        '単価種類が"見積単価"または"直接単価入力"を含むものはロックする
                        If (Not _blnEnableTyokusetuNyuryokuAndHosei OrElse (strName <> "CheckBox_小型車割増" AndAlso strName <> "CheckBox_夜間割増")) Then
                            ' The lock is lifted only when _blnEnableTyokusetuNyuryokuAndHosei is
                            ' True and the control is the 小型車 or 夜間 surcharge checkbox. Every
                            ' other combination shows this message and returns False.
                            MessageBox.Show("この単価は、見積もり単価もしくは直接単価入力のため、自動で補正処理ができません。お手数ですが自身で補正後の単価を登録してください。")
                            Return False
                        End If
                    End If
                End If
            End If
            Dim clsViewModel As New H2_ViewModelClass
            Dim str補正名 As String = ""
            Dim str_設定値 As String

            ' Maps the control name to the correction name used below for the branch choice, for
            ' title matching in _lstJyokenMeisai and for the redisplay decision.
            Select Case strName
                Case "CheckBox_小型車割増"
                    str補正名 = "小型車割増"
                Case "CheckBox_夜間割増"
                    str補正名 = "夜間割増"
                Case "CheckBox_冬季割増"
                    str補正名 = "冬季割増"
                Case "CheckBox_山岳割増"
                    str補正名 = "山岳割増"
                Case "CheckBox_タイヤ損耗費"
                    str補正名 = "タイヤ損耗費"
                Case "ComboBox_賃料補正"
                    str補正名 = "賃料補正"
                Case "ComboBox_賃料長期補正"
                    str補正名 = "賃料長期補正"
                Case "ComboBox_損率補正"
                    str補正名 = "損率補正"
                Case "ComboBox_鉄筋工補正"
                    str補正名 = "鉄筋工補正"
                Case "Button_施工パッケージ明細集計"
                    str補正名 = "施工パッケージ明細集計"
                Case Else
                    MessageBox.Show("チェックボックスのコントロール名が不正です")
            End Select

            str_設定値 = ""
            ' "賃料長期補正" does not contain "賃料補正" because 長期 sits between the two halves, so the
            ' long-term combo falls through to the next test.
            If str補正名.Contains("賃料補正") Then
                Dim SPKijyun_Code As String = skData.PrmGet(col_番号, "SPKijyun_Code")

                ' The rental correction's display name comes from the view model's judgement on
                ' the row's SPKijyun_Code and replaces str補正名. That returned name, not "賃料補正", is
                ' what condition titles are matched against.
                Dim s As String = clsViewModel.Hosei賃料_hantei(SPKijyun_Code)

                str補正名 = s
                str_設定値 = objAtai.ToString
            ElseIf str補正名.Contains("賃料長期補正") Then
                Dim SPKijyun_Code As String = skData.PrmGet(col_番号, "SPKijyun_Code")

                Dim s As String = clsViewModel.Hosei賃料長期_hantei(SPKijyun_Code)

                str補正名 = s
                str_設定値 = objAtai.ToString
            ElseIf str補正名.Contains("損率補正") Then
                Dim SPKijyun_Code As String = skData.PrmGet(col_番号, "SPKijyun_Code")

                str_設定値 = objAtai.ToString
            ElseIf str補正名.Contains("鉄筋工補正") Then
                str_設定値 = objAtai.ToString
            ElseIf str補正名 = "施工パッケージ明細集計" Then
                str_設定値 = objAtai.ToString
                ' Package aggregation is handed straight to the view model with the zero-based row
                ' index (行 is one-based, so 行 3 gives "2"). It skips the condition sync below and
                ' goes only through the redisplay.
                clsViewModel.set自動割増等設定_T040("施工パッケージ明細集計", "", str_設定値, (dgrMeisai.CurrentItem.行 - 1).ToString, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定)
            Else
                ' Only the plain checkbox corrections (小型車, 夜間, 冬季, 山岳, タイヤ損耗費) reach this point,
                ' and their value becomes the text あり or なし.
                If objAtai = True Then
                    '設定値を真に
                    col_番号 = skData.PrmSet(col_番号, str補正名 & "=あり")
                    str_設定値 = "あり"
                Else
                    '設定値を偽に

                    col_番号 = skData.PrmSet(col_番号, str補正名 & "=なし")
                    str_設定値 = "なし"
                End If
            End If
            Dim intIndex As String = (dgrMeisai.CurrentItem.行 - 1).ToString

            If str補正名 <> "施工パッケージ明細集計" Then
                '条件集計

                '引継ぎされる単価がある場合、標示を合わせる。
                For Each clsJyken_Meisai In _lstJyokenMeisai
                    ' Every condition detail whose title contains the correction name is updated,
                    ' so one click can change several rows. For example, 小型車割増 set on matches any
                    ' title containing "小型車割増" and sets 選択条件 to "あり".
                    If clsJyken_Meisai.タイトル.Contains(str補正名) Then
                        clsJyken_Meisai.選択条件 = str_設定値
                    End If
                Next

                ' Carries the changed surcharge or wear setting over to other rows that inherit
                ' it, using the condition rows just updated.
                clsViewModel.割増_損耗費引継ぎ_sub(_dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken,
                                                  _dicSelectedJoken, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
            End If

            ' Runs for every branch, including package aggregation. Its Boolean result is
            ' discarded, so a failure there is reported only by its own message.
            Call CheckBox割増_再表示(str補正名, str_設定値)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox割増 に失敗しました " + vbCrLf + ex.Message)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' チェックボックス割増等の再表示
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckBox割増_再表示(str補正名 As String, str_設定値 As String) As Boolean
        ' Recalculates after a correction change and then rebuilds titles, name/spec/unit text,
        ' condition display and the grid, in that order.
        Try
            Dim clsViewModel As New H2_ViewModelClass
            ' The caller's mode is saved so that the Finally block can restore it even if the
            ' recalculation throws.
            Dim K As String = H2_SP_Yobidashi.gstrMode '変更前を保持
            H2_SP_Yobidashi.gstrMode = "再計算" '変更
            Try

            _dic設定("最終計算") = "True"
            clsViewModel.Saikensan_sub("", _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken,
                                              _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
            ' A second full recalculation runs only when package aggregation was just switched to
            ' a value containing "しない".
            If str補正名 = "施工パッケージ明細集計" And str_設定値.Contains("しない") Then
                clsViewModel.Saikensan_sub("", _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken,
                                              _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
            End If
            Finally
            ' Resetting the flag in Finally keeps later calculations from running in
            ' final-calculation mode after an exception. The exception itself still reaches the
            ' outer Catch.
            _dic設定("最終計算") = "False"

            H2_SP_Yobidashi.gstrMode = K '戻す
            End Try

            '表題
            clsViewModel.Make_MeisyoKikaku(_lstTankahyoHyodai, _lstJyokenMeisai, _lstTankahyoMeisai, _dic設定)

            ' Name, spec and unit are refreshed only after recalculation, so the text reflects the
            ' recalculated rows.
            clsViewModel.名称_規格_単位_再表示(H2_SP_Yobidashi.gdicGakusyu, _lstTankahyoMeisai, H2_SP_Yobidashi.gdicT040, _lstKisoTanka, _lstJyokenMeisai, _dic設定)

            VB6jyoken()

            Disp_dgr()

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox割増_再表示 に失敗しました " + vbCrLf + ex.Message)

            Return False
        End Try
    End Function
#End Region

#Region "イベント"
    ''' <summary>
    ''' pdf条件自動設定クリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_pdf条件自動設定_Click(sender As Object, e As RoutedEventArgs)

        ' Checking the box stores 1 and disables the manual condition panel stpJyoken. Unchecking
        ' stores 0, re-enables the panel and picks the selection priority from chkJyokenGakusyu.
        Try
            If CheckBox_pdf条件自動設定.IsChecked = True Then
                _dic設定("条件自動設定") = 1
                stpJyoken.IsEnabled = False
            Else
                _dic設定("条件自動設定") = 0
                stpJyoken.IsEnabled = True
                ' 2 gives learned unit prices priority and 0 gives conditions priority. While
                ' auto-setting is on, gintjyoukensentaku is left as it was.
                If chkJyokenGakusyu.IsChecked = True Then
                    '学習単価選択の単価優先
                    H2_SP_Yobidashi.gintjyoukensentaku = 2
                Else
                    '条件優先
                    H2_SP_Yobidashi.gintjyoukensentaku = 0

                End If
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox_pdf条件自動設定_Click に失敗しました " + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 単価表　明細欄　 列補正欄の表示・非表示
    ''' </summary>
    ''' <param name="strHosei"></param>
    ''' <param name="dic設定"></param>
    ''' <remarks></remarks>
    Private Sub hoseiretu_Cyousei(strHosei As String, dic設定 As Dictionary(Of String, Object))
        ' Column visibility depends on the correction names in strHosei and on the feature flags
        ' in the settings. Some tests read the dic設定 parameter and others read the _dic設定 field,
        ' so both must carry those keys or the Catch fires.
        Try
            '単価表　明細欄　 列補正欄

            Me.夜間.Visibility = Visibility.Collapsed
            ' All nine correction columns are collapsed first, so each call starts from hidden and
            ' shows only what the current row needs.
            Me.小型.Visibility = Visibility.Collapsed
            Me.冬季.Visibility = Visibility.Collapsed
            Me.山岳.Visibility = Visibility.Collapsed
            Me.損耗.Visibility = Visibility.Collapsed
            Me.賃料.Visibility = Visibility.Collapsed
            Me.長期.Visibility = Visibility.Collapsed
            Me.損率.Visibility = Visibility.Collapsed
            Me.鉄筋工.Visibility = Visibility.Collapsed

            ' A Nothing value is replaced with an empty string so that the Contains tests below
            ' return False instead of throwing.
            If IsNothing(strHosei) Then
                strHosei = ""
            End If
            '単価表明細補正列表示は1の時のみ表示する
            If _dic設定.ContainsKey("単価表明細補正列表示") Then
                ' Everything except the tyre-wear column depends on this flag being 1. The
                ' tyre-wear test below needs only the key to exist.
                If _dic設定("単価表明細補正列表示") = 1 Then
                    '夜間割増が引き継ぎ、または生コンの割増自動設定使用時は、夜間割増列を表示しない。
                    If strHosei.Contains("夜間") And _dic設定("夜間割増引継フラグ") <> "引継する" _
                            And Not StrConv(CStr(dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ")), VbStrConv.Wide, 0).Contains(StrConv("生コン割増挿入", VbStrConv.Wide, 0)) Then
                        ' Both sides are converted to full width before comparing, so half-width
                        ' katakana still matches. For example, a flag of "生ｺﾝ割増挿入" becomes
                        ' "生コン割増挿入" and keeps the night column hidden.
                        Me.夜間.Visibility = Visibility.Visible
                        ' A column the user shrank to zero width is reopened at a default width so
                        ' that making it visible actually shows it.
                        If Me.夜間.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.夜間.Width = New System.Windows.Controls.DataGridLength(30)
                        End If
                    End If

                    ' A "小型" correction whose name also contains "額" (for example 小型車割増額) does not
                    ' get this column.
                    If strHosei.Contains("小型") And strHosei.Contains("額") = False Then
                        Me.小型.Visibility = Visibility.Visible
                        If Me.小型.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.小型.Width = New System.Windows.Controls.DataGridLength(30)
                        End If
                    End If
                    If strHosei.Contains("冬季") Then
                        Me.冬季.Visibility = Visibility.Visible
                        If Me.冬季.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.冬季.Width = New System.Windows.Controls.DataGridLength(30)
                        End If
                    End If
                    If strHosei.Contains("山岳") Then
                        Me.山岳.Visibility = Visibility.Visible
                        If Me.山岳.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.山岳.Width = New System.Windows.Controls.DataGridLength(30)
                        End If
                    End If

                    ' The rental flag is satisfied either by "1" in the field or by text
                    ' containing "する" in the parameter.
                    If _dic設定("賃料補正自動設定機能使用フラグ") = "1" Or dic設定("賃料補正自動設定機能使用フラグ").contains("する") = True Then
                        If strHosei.Contains("賃料補正") Then
                            Me.賃料.Visibility = Visibility.Visible
                        End If
                        ' The width is restored whenever the feature is on, even if the column
                        ' stays collapsed because strHosei has no rental correction.
                        If Me.賃料.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.賃料.Width = New System.Windows.Controls.DataGridLength(80)
                        End If
                    End If

                    If _dic設定("賃料長期補正自動設定機能使用フラグ") = "1" Or dic設定("賃料長期補正自動設定機能使用フラグ").contains("する") = True Then
                        If strHosei.Contains("長期") Then
                            Me.長期.Visibility = Visibility.Visible
                        End If
                        If Me.長期.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.長期.Width = New System.Windows.Controls.DataGridLength(80)
                        End If
                    End If

                    ' These are shown unless the flag text contains "しない", so any other value,
                    ' including an empty one, counts as enabled.
                    If dic設定("損率補正自動設定機能使用フラグ").contains("しない") = False Then
                        If strHosei.Contains("損率") Then
                            Me.損率.Visibility = Visibility.Visible
                        End If
                        If Me.損率.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.損率.Width = New System.Windows.Controls.DataGridLength(80)
                        End If
                    End If

                    If _dic設定("鉄筋工補正自動設定機能使用フラグ").contains("しない") = False Then
                        If strHosei.Contains("鉄筋工") Then
                            Me.鉄筋工.Visibility = Visibility.Visible
                        End If
                        If Me.鉄筋工.Width = New System.Windows.Controls.DataGridLength(0) Then
                            Me.鉄筋工.Width = New System.Windows.Controls.DataGridLength(80)
                        End If
                    End If

                End If

                ' The tyre-wear column needs the automatic-setting feature on (1) and carry-over
                ' off (0).
                If _dic設定("タイヤ損耗費自動設定機能使用フラグ") = 1 And _dic設定("タイヤ損耗費引継フラグ") = 0 Then
                    If strHosei.Contains("損耗") Then
                        Me.損耗.Visibility = Visibility.Visible
                    End If
                    If Me.損耗.Width = New System.Windows.Controls.DataGridLength(0) Then
                        Me.損耗.Width = New System.Windows.Controls.DataGridLength(30)
                    End If
                End If
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("hoseiretu_Cyouseik に失敗しました " + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' CheckBox_ＩＣＴ活用クリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_ＩＣＴ活用_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The ICT flag is written first. Recalculation and redraw follow only while btnOK is
            ' enabled.
            CheckBox_ＩＣＴ活用Click()

            If btnOK.IsEnabled Then
                Dim clsViewModel As New H2_ViewModelClass

                _dic設定("最終計算") = "True"
                ' The final-calculation flag is raised only around HensuCal, in the same way as in
                ' the redisplay routine.
                clsViewModel.HensuCal("", _strHacyusya, _lstJyoken, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoShiki, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken,
                                      _dicSelectedJoken, _dicHosei, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)
                _dic設定("最終計算") = "False"

                Disp_dgr()
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox_ＩＣＴ活用_Click に失敗しました " + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' CheckBox_ＩＣＴ活用クリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckBox_ＩＣＴ活用Click()
        ' ＩＣＴ
        Dim col10 As String

        ' The global ICT flag is 1 for checked, and 0 for unchecked or indeterminate.
        If CheckBox_ＩＣＴ活用.IsChecked = True Then
            H2_SP_Yobidashi.gintＩＣＴ活用フラグ = 1
        Else
            H2_SP_Yobidashi.gintＩＣＴ活用フラグ = 0
        End If
        'Getで取る
        col10 = skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_0"), "M900", vbTab)

        If H2_SP_Yobidashi.gintＩＣＴ活用フラグ = 1 Then
            ' The same ICT key=value is written both into T040_0's M900 and into the first title
            ' row's M900 so that the two stay in step.
            col10 = skData.PrmSet(col10, H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "=する")
            _lstTankahyoHyodai(0).M900 = skData.PrmSet(_lstTankahyoHyodai(0).M900, H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "=する")
        Else
            col10 = skData.PrmSet(col10, H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "=しない")
            _lstTankahyoHyodai(0).M900 = skData.PrmSet(_lstTankahyoHyodai(0).M900, H2_SP_Yobidashi.gstrＩＣＴ活用文字列 & "=しない")
        End If

        ' The updated M900 is written back into the tab-separated T040_0 record.
        H2_SP_Yobidashi.gdicT040("T040_0") = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_0"), "M900=" & col10, vbTab)
    End Sub

    ''' <summary>
    ''' チェックボックス基準地区単価クリック処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckBox_基準単価変更_Click(sender As Object, e As RoutedEventArgs)
        Dim CheckBox = CType(sender, CheckBox)

        ' Checking only reopens a zero-width base-district price column at 100. Unchecking never
        ' hides it.
        If (CheckBox.IsChecked = True) And (基準地区単価.Width = New DataGridLength(0)) Then
            基準地区単価.Width = New DataGridLength(100)
        End If
    End Sub

    ''' <summary>
    ''' チェックボックス名称規格等変更時　イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_名称規格等変更_Click(sender As Object, e As RoutedEventArgs)
        Try
            '何を押したかを数字にして、変数に入れる
            H2_SP_Yobidashi.gint名称規格単位変更 = CInt(CType(sender, CheckBox).IsChecked)

            Dim clsViewModel As New H2_ViewModelClass
            '表題
            clsViewModel.Make_MeisyoKikaku(_lstTankahyoHyodai, _lstJyokenMeisai, _lstTankahyoMeisai, _dic設定)

            Disp_dgr()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox_名称規格等変更 に失敗しました " + vbCrLf + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 編集中？データグリッド名称　ダブルクリイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Label_名称_規格_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            ' The handler does nothing unless double-click editing is enabled and keyboard focus
            ' actually lands on the grid.
            If Not _blnDoubleClickF Then Return
            Keyboard.Focus(dgrMeisai)
            If Not dgrMeisai.IsFocused Then
                Return
            End If

            Dim clsViewModel As New H2_ViewModelClass
            '番号、名称、規格、区分、単位、歩掛、必須、自動作成　’0～7
            Dim idx As Integer = dgrMeisai.CurrentItem.行 - 1
            Dim col名称規格 As String = "名称_規格"
            clsViewModel.名称_規格_単位_編集(col名称規格, idx, _lstTankahyoMeisai, _lstKisoTanka, _lstJyokenMeisai, _dic設定)
            ' The condition list titles are rebuilt after the edit so that they pick up the
            ' changed name or spec.
            clsViewModel.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)

            ' The grid is redrawn only when col名称規格 reads "再表示" after the edit call.
            If col名称規格 = "再表示" Then '＃Saikensan_subで表再作成する用
                Disp_dgr()
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Label_名称_規格_MouseDoubleClic に失敗しました " + vbCrLf + ex.Message)
        End Try
    End Sub


#End Region

End Class
