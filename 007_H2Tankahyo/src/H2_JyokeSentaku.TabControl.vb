' Drives the tabbed price-table window. It switches which buttons and panels are visible for each
' tab, rebuilds and rebinds the condition list when the conditions tab opens, and resizes the
' condition grid's columns at idle time. It also edits two kinds of settings text:
' "[改行]"-separated key=value lines kept in a settings dictionary, and "|"-separated per-row
' entries. Opening a detail row closes the window with a result string in _resultMode. _intClose
' is set to 1 before closing, and the resize and tab handlers check it so that queued work stops
' once the window is going away. Errors are mostly written to the event log and the file log
' instead of being thrown.
Option Explicit On

Imports skClasses.WPF.Gakusyu
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Automation
Imports System.Windows.Automation.Peers
Imports System.Windows.Automation.Provider
Imports H2.Tankahyo.H2_JyokeSentaku

Partial Public Class H2_JyokeSentaku

    ''' <summary>
    ''' Upserts one line into the "[改行]"-separated 更新パラメータ text of dic設定 and writes it back. A line
    ''' matches when its text before the first "=" equals strKey exactly. For example, "A=x[改行]B=y"
    ''' with strKey "B" and value "z" becomes "A=x[改行]B=z;設定レベル=システム". Returns True on success, or
    ''' False after logging.
    ''' </summary>
    Public Function 更新パラメータ(ByRef dic設定 As Dictionary(Of String, Object), strKey As String, strフォントサイズ変更文字列 As String) As Boolean
        Try
            Dim cDic As New SkClasses.Common.Dictionary
            Dim str更新パラメータ As String = cDic.ValueGet(dic設定, "更新パラメータ", "")
            Dim stra = Split(str更新パラメータ, "[改行]")
            Dim blnキーあり As Boolean = False
            For i = 0 To stra.Count - 1
                ' Blank entries are skipped but kept in the array, so the Join below keeps them in
                ' place.
                If String.IsNullOrWhiteSpace(stra(i)) = False Then
                    Dim strKey2 As String = Split(stra(i), "=")(0)
                    If strKey2 = strKey Then
                        ' The whole line is rewritten, so anything else after the old value is
                        ' dropped and the level is always set to システム. The loop does not exit, so
                        ' every line with the same key is replaced.
                        stra(i) = strKey & "=" & strフォントサイズ変更文字列 & ";設定レベル=システム"
                        blnキーあり = True
                    End If
                End If
            Next
            If blnキーあり = False Then
                ' The separator is added only when existing text is present, so a first entry
                ' never starts with "[改行]".
                If String.IsNullOrWhiteSpace(str更新パラメータ) = False Then str更新パラメータ = str更新パラメータ & "[改行]"
                str更新パラメータ = str更新パラメータ & strKey & "=" & strフォントサイズ変更文字列 & ";設定レベル=システム"
            Else
                str更新パラメータ = Join(stra, "[改行]")
            End If
            cDic.ValueSet(dic設定, "更新パラメータ", str更新パラメータ)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Refits columns 1–3 of the condition grid to their content. It does nothing when the
    ''' 条件選択表示幅調整機能 setting contains "しない", when the window is closing, when no row is current, or
    ''' when the previous row number is positive and lower than intGyo_Jyoken. For example, old 5
    ''' and new 7 exits, while old 0 always proceeds.
    ''' </summary>
    Private Sub 条件DataGrid_リサイズ(intGyo_Jyoken As Integer)
        Dim strTetxt As String = ""
        Try
            Dim jyken As New SkClasses.Common.Dictionary
            If Not String.IsNullOrWhiteSpace(jyken.ValueGet(_dic設定, "条件選択表示幅調整機能", "")) AndAlso jyken.ValueGet(_dic設定, "条件選択表示幅調整機能", "").contains("しない") Then Exit Sub '更新パラメータ

            If Me._intClose = 1 Then Exit Sub '閉じた場合

            If IsNothing(Me.dgrJyoken.CurrentItem) Then Exit Sub

            If _intGyo_Jyoken_old > 0 AndAlso _intGyo_Jyoken_old < intGyo_Jyoken Then
                Exit Sub
            End If

            'データグリッドの幅を最適値に変更
            strTetxt = strTetxt & "2_"
            ' Two chained SystemIdle passes run. The first pins each column to its current
            ' rendered width, and the second switches the column back to Auto and calls
            ' UpdateLayout. This makes the grid measure the column again from its present content.
            ' Both callbacks check _intClose again because the window may close before they run.
            Dispatcher.BeginInvoke(Sub()
                                       If Me._intClose = 0 Then
                                           Me.dgrJyoken.Columns(1).Width = CType(Me.dgrJyoken.Columns(1).ActualWidth, DataGridLength)
                                           Me.dgrJyoken.Columns(2).Width = CType(Me.dgrJyoken.Columns(2).ActualWidth, DataGridLength)
                                           Me.dgrJyoken.Columns(3).Width = CType(Me.dgrJyoken.Columns(3).ActualWidth, DataGridLength)
                                       End If


                                       Dispatcher.BeginInvoke(Sub()
                                                                  If Me._intClose = 0 Then
                                                                      Me.dgrJyoken.Columns(1).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                      Me.dgrJyoken.Columns(2).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                      Me.dgrJyoken.Columns(3).Width = New DataGridLength(1, DataGridLengthUnitType.Auto)
                                                                      Me.dgrJyoken.UpdateLayout()
                                                                  End If

                                                              End Sub, windows.Threading.DispatcherPriority.SystemIdle)
                                   End Sub, windows.Threading.DispatcherPriority.SystemIdle)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Scrolls the given element one large step to the left through its UI Automation scroll
    ''' pattern, and leaves the vertical position unchanged. It returns quietly when obj is Nothing,
    ''' when no peer exists, or when the peer has no scroll pattern. An obj that is not a UIElement
    ''' fails the DirectCast and ends up in the Catch.
    ''' </summary>
    Private Sub Scroll_制御(ByRef obj As Object)
        '    UIElementAutomationPeer           -- オブジェクトのプロパティを提供するペア
        '   IScrollProvider                   -- スクロール動作を提供するペア
        '           Scroll(ScrollAmount, ScrollAmount) -- スクロール動作が有効にされた場合に、値を横と縦にスクロールする
        Try
            '【参考】オートメーション ペアに関するセキュリティ - WPF .NET Framework | Microsoft Docs
            '【参考】https://docs.microsoft.com/ja-jp/dotnet/desktop/wpf/advanced/security-for-automation-peers?view=netframework-4.8
            If IsNothing(obj) Then Exit Sub
            Dim peer As AutomationPeer = UIElementAutomationPeer.CreatePeerForElement(DirectCast(obj, UIElement))
            If IsNothing(peer) Then Exit Sub
            Dim scroll As IScrollProvider = TryCast(peer.GetPattern(PatternInterface.Scroll), IScrollProvider)
            If IsNothing(peer) = False AndAlso IsNothing(scroll) = False Then
                scroll.Scroll(ScrollAmount.LargeDecrement, ScrollAmount.NoAmount)
            End If

        Catch ex As Exception
            ' An exception carrying exactly this message text is ignored. Any other exception is
            ' logged together with its stack trace.
            If ex.Message <> "操作を実行できません。" Then
                myEventlog.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message & vbCrLf & ex.StackTrace, EventLogEntryType.Warning, 1)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Updates one row's entry in a "|"-separated list where each entry starts with a row
    ''' attribute. If no entry starts with str行属性, one is first built as the attribute followed by
    ''' "[item]" for each item other than "-項目名-". For example, "明細" with items {"-項目名-","幅","色"}
    ''' appends "|明細[幅][色]", and with empty input the result starts with "|".
    ''' </summary>
    Private Function StringBuildr_設定値変更(strフォントサイズ変更文字列 As String, strフォントサイズ変更項目Array() As String, str行属性 As String, str項目名 As String, str項目値 As String)
        Try
            Dim tmp As String()
            tmp = Split(strフォントサイズ変更文字列, "|")
            Dim blnTrue As Boolean = False
            For i = 0 To tmp.Count - 1
                ' This is a prefix match, so an entry whose attribute only begins with str行属性 also
                ' counts as present.
                If String.IsNullOrWhiteSpace(tmp(i)) = False AndAlso tmp(i).StartsWith(str行属性) Then
                    blnTrue = True
                End If
            Next
            If blnTrue = False Then
                Dim strSTR As String = str行属性
                For Each strBuf In strフォントサイズ変更項目Array
                    '前段の処理で追加しているので判定してスキップする
                    If strBuf.Trim = "-項目名-" Then Continue For
                    strSTR &= "[" & strBuf & "]"
                Next
                strフォントサイズ変更文字列 = strフォントサイズ変更文字列 & "|" & strSTR
                ' Splits again so the loop below can see the entry that was just appended.
                tmp = Split(strフォントサイズ変更文字列, "|")
            End If

            For i = 0 To tmp.Count - 1
                If String.IsNullOrWhiteSpace(tmp(i)) = False AndAlso tmp(i).StartsWith(str行属性) Then
                    '１行を取得
                    Dim strBuf As String = tmp(i)

                    ' Passes the 歩掛年月 setting and the whole entry to skData. The first non-blank
                    ' result replaces that entry and ends the search. A blank result leaves the
                    ' entry as it is and moves on to the next matching entry.
                    Dim strtmp = skData.ParameterCenter値更新(CStr(_dic設定("歩掛年月")), strBuf, strフォントサイズ変更項目Array, str項目名, str項目値)
                    If String.IsNullOrWhiteSpace(strtmp) = False Then
                        Dim str置換えBuf = strtmp
                        tmp(i) = str置換えBuf
                        Exit For
                    End If

                End If
            Next
            Return Join(tmp, "|")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On failure this returns the string as it stood at that point, including any entry
            ' already appended above.
            Return strフォントサイズ変更文字列
        End Try
    End Function

    ''' <summary>
    ''' Handles the context-menu command that sets display widths for a grid. The window's x:Name is
    ''' used as the key, or the class name when x:Name is empty. The code finds which DataGrid the
    ''' menu was opened on and passes that grid to DataGridHyojiHabaKanri with an empty screen name
    ''' and the default config source.
    ''' </summary>
    Private Sub DataGridHyojiHabaMenu_Click(sender As Object, e As RoutedEventArgs)
        Dim strThis As String
        If String.IsNullOrEmpty(Me.Name) Then
            '未設定の時はクラス名
            strThis = Me.GetType().Name
        Else
            'XAMLで指定のx:Nameを取得する
            strThis = Me.Name
        End If
        Dim strGamen As String = ""
        ' sender が Controlクラスや ContextMenuオブジェクトなのか分からないので
        ' 一番内側のコントロールからコンテキスト メニューを特定する
        Dim obj As DependencyObject = DirectCast(e.OriginalSource, DependencyObject)
        ' A ContextMenu lives in its own popup, so the logical tree is used to climb from the
        ' clicked item to the menu. If no menu is found, nothing happens.
        While obj IsNot Nothing AndAlso Not (TypeOf obj Is ContextMenu)
            obj = LogicalTreeHelper.GetParent(obj)
        End While
        If obj IsNot Nothing Then
            Dim menu As ContextMenu = DirectCast(obj, ContextMenu)

            ' コンテキスト メニューから PlacementTarget を取得する
            Dim target As UIElement = menu.PlacementTarget
            ' target が何のコントロールか分からないので DataGrid が見つかるまでさかのぼる
            While target IsNot Nothing AndAlso Not (TypeOf target Is DataGrid)
                ' Climbs the visual tree from the placement target. When there is no DataGrid
                ' ancestor, target becomes Nothing and nothing is applied.
                target = DirectCast(VisualTreeHelper.GetParent(target), UIElement)
            End While
            If target IsNot Nothing AndAlso TypeOf target Is DataGrid Then
                Dim dgr As DataGrid = CType(target, DataGrid)
                Dim cSei As New skClasses.WPF.Gakusyu.DataGridHyojiHabaKanri
                Dim blnRtn = cSei.DataGridHyojiHabaSettei(strThis, strGamen, dgr, _defultConfigSource)

                ' After the settings call, the detail grid's 明細ユーザー集計区分 visibility is recomputed.
                ' It is shown when any of the three feature flags is "表示する", unless gblnEH公土研 is
                ' set, in which case it is collapsed. It is collapsed when none of the flags is
                ' "表示する".
                If dgr Is dgrMeisai Then
                    If _dic設定("明細ユーザー集計区分機能使用フラグ") = "表示する" OrElse
                       _dic設定("経費率対象設定機能使用フラグ") = "表示する" OrElse
                       _dic設定("管理費区分設定機能使用フラグ") = "表示する" Then
                        If H2_SP_Yobidashi.gblnEH公土研 = True Then  'V3で追加
                            Me.明細ユーザー集計区分.Visibility = Visibility.Collapsed
                        Else
                            If Me.明細ユーザー集計区分.Visibility <> System.Windows.Visibility.Visible Then
                                Me.明細ユーザー集計区分.Visibility = System.Windows.Visibility.Visible
                            End If
                        End If
                    Else
                        If Me.明細ユーザー集計区分.Visibility = System.Windows.Visibility.Visible Then _
                        Me.明細ユーザー集計区分.Visibility = System.Windows.Visibility.Collapsed
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' The open-detail command runs the same path as a double-click on the detail grid.
    ''' </summary>
    Private Sub MeisaiSyosaiOpenCommandExecute(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        '実行
        Me.dgrMeisai_DoubleClick(sender, e)
    End Sub
    ''' <summary>
    ''' The command is enabled only when the detail grid has both a selected item and a current
    ''' item.
    ''' </summary>
    Private Sub CanMeisaiSyosaiOpenExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        '選択
        If Me.dgrMeisai.SelectedItem Is Nothing Then
            e.CanExecute = False
            Return
        End If
        If Me.dgrMeisai.CurrentItem Is Nothing Then
            e.CanExecute = False
            Return
        End If

        '活性化
        e.CanExecute = True

    End Sub
    Private Sub dgrMeisai_DoubleClick(sender As Object, e As EventArgs)

        ' The row, when one is current, is read before the null check below. Rows whose 施工パッケージ明細集計 value contains "する"
        ' cannot be opened.
        Dim tmp As String = If(Me.dgrMeisai.CurrentItem Is Nothing, "", skData.PrmGet(CStr(Me.dgrMeisai.CurrentItem.M900), "施工パッケージ明細集計"))
        If tmp.Contains("する") Then
            System.Windows.MessageBox.Show("支給品などが指定された明細行の単価は変更できません。")
            Exit Sub
        End If


        Try
            If Me.dgrMeisai.CurrentItem Is Nothing Then
                System.Windows.MessageBox.Show(Me, "明細を選択してください。", "確認")
            Else
                ' While _blnJyokenTabUnenable is True, double-clicks are ignored without any
                ' message.
                If _blnJyokenTabUnenable = True Then Exit Sub
                ' The row's 行 value becomes the ID. A current item of another type fails the CType
                ' and is logged by the Catch.
                Dim strID As String = CStr(CType(Me.dgrMeisai.CurrentItem, Tankahyou_Meisai).行)
                Call dgrMeisaiDoubleClick(strID)
            End If
        Catch ex As Exception
            If Not myFilelog Is Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Ends the dialog with a result such as "syousai:T040=12" for row "12". _intClose is set
    ''' before Close so that idle callbacks and handlers firing during closing exit early.
    ''' </summary>
    Private Sub dgrMeisaiDoubleClick(strDicNo As String)
        Me._resultMode = "syousai:T040=" & strDicNo
        Me._intClose = 1
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets up the controls for the tab that was chosen. Index 0 is the price-table tab with
    ''' replace and registered-price controls, 1 shows the condition controls and rebinds the
    ''' condition grid, 2 hides the tool controls, and 4 is the output tab. Any other index leaves
    ''' visibility unchanged apart from the condition border.
    ''' </summary>
    Private Sub TabControl1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim strTetxt As String = ""
        Try
            If Me._blnConbobox_keyDown = True Then Exit Sub

            If Me._intClose = 1 Then Exit Sub '閉じた場合

            ' SelectionChanged also bubbles up from inner selectors such as DataGrids and
            ' ComboBoxes. Comparing with the stored index filters out those events, and events
            ' where the tab did not change.
            If Me.TabControl1.SelectedIndex = Me._intTabControl1_SelectedIndex_Old Then Exit Sub
            Me._intTabControl1_SelectedIndex_Old = Me.TabControl1.SelectedIndex

            Dim cView As New H2_ViewModelClass

            Dim intTabIndex As Integer = Me.TabControl1.SelectedIndex
            Select Case intTabIndex
                Case 0
                    Me.Button_置換.Visibility = System.Windows.Visibility.Visible
                    '単価表のみで利用するため追加
                    Me.Button_置換_単価表.Visibility = System.Windows.Visibility.Hidden    '単価表のみで利用するため追加
                    Me.Border_基準単価変更.Visibility = System.Windows.Visibility.Visible
                    Me.Border_名称規格単位変更.Visibility = Windows.Visibility.Visible
                    Me.Border_１日未満補正.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅保存.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅読込.Visibility = Windows.Visibility.Collapsed
                    Me.CheckBox_２段表示.Visibility = Windows.Visibility.Collapsed

                    ' The registered-price replace button and grid appear only when registered
                    ' prices exist. Its label and visibility depend on gint登録単価表示.
                    If H2_SP_Yobidashi.gdic登録単価.Count > 0 Then
                        Select Case H2_SP_Yobidashi.gint登録単価表示
                            Case H2_SP_Yobidashi.TorokuTankaHyoji.広島非表示
                                Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed
                            Case H2_SP_Yobidashi.TorokuTankaHyoji.広島見積単価
                                Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Visible
                                Me.Button_置換_登録単価.Content = "見積単価へ置換"
                            Case Else
                                Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Visible
                        End Select

                        If _dic設定("登録単価一覧機能使用フラグ") = "有効にする" Then
                            Dim lstKiso As New List(Of KisoTanka)
                            ' Fills dgr登録単価. Under gblnEH公土研, the panel and button are hidden when
                            ' this leaves ItemsSource as Nothing.
                            Call dgr登録単価ItemsSource("", Me.CheckBox_登録単価.IsChecked, lstKiso)
                            If H2_SP_Yobidashi.gblnEH公土研 = True AndAlso IsNothing(Me.dgr登録単価.ItemsSource) = True Then
                                Me.grd登録単価.Visibility = Visibility.Collapsed
                                Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed
                            Else
                                Me.grd登録単価.Visibility = Windows.Visibility.Visible  '整合性テストで標準単価に表示するため
                                Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Visible
                            End If

                        Else
                            Me.grd登録単価.Visibility = Windows.Visibility.Collapsed
                        End If

                    Else
                        Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed '2019.08.15追加
                        Me.grd登録単価.Visibility = Windows.Visibility.Collapsed
                    End If

                    If H2_SP_Yobidashi.gblnEH公土研 = True Then  'V3で追加
                        Me.Button_出力.Visibility = Windows.Visibility.Collapsed
                        Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Collapsed
                        Me.Border_計算式出力.Visibility = Windows.Visibility.Collapsed
                        Me.Border_条件出力.Visibility = Windows.Visibility.Collapsed
                    Else
                        Me.Button_出力.Visibility = System.Windows.Visibility.Visible
                        Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Collapsed
                        Me.Border_計算式出力.Visibility = Windows.Visibility.Collapsed
                        Me.Border_条件出力.Visibility = Windows.Visibility.Collapsed
                    End If

                    If Me._dic設定.ContainsKey("単価表_表題_フォントサイズ") Then
                        If IsNumeric(Me._dic設定("単価表_表題_フォントサイズ")) Then
                            '最初の判定にあるのでここ倍は無し
                        End If
                    End If
                    If Me._dic設定.ContainsKey("単価表_明細_フォントサイズ") Then
                        If IsNumeric(Me._dic設定("単価表_明細_フォントサイズ")) Then
                            ' Row height is the numeric font-size setting times 4, so 12 gives 48.
                            Me.dgrMeisai.RowHeight = CType(CInt(Me._dic設定("単価表_明細_フォントサイズ")) * 4, Double)
                        End If
                    End If
                    If Me._dic設定.ContainsKey("単価表_登録単価_フォントサイズ") Then
                        If IsNumeric(Me._dic設定("単価表_登録単価_フォントサイズ")) Then
                            Me.dgr登録単価.RowHeight = CType(CInt(Me._dic設定("単価表_登録単価_フォントサイズ")) * 4, Double)
                        End If
                    End If

                    ' Resets the stored detail row number to -1 each time this tab is entered.
                    Me._intMeisaiGyo = -1
                Case 1
                    Me.Button_出力.Visibility = System.Windows.Visibility.Hidden
                    Me.Button_置換.Visibility = System.Windows.Visibility.Collapsed
                    '単価表のみで利用するため追加
                    Me.Button_置換_単価表.Visibility = System.Windows.Visibility.Collapsed    '単価表のみで利用するため追加
                    Me.Border_基準単価変更.Visibility = System.Windows.Visibility.Collapsed
                    Me.Border_名称規格単位変更.Visibility = Windows.Visibility.Collapsed
                    Me.Border_１日未満補正.Visibility = Windows.Visibility.Visible
                    Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Collapsed
                    Me.Border_計算式出力.Visibility = Windows.Visibility.Collapsed
                    Me.Border_条件出力.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅保存.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅読込.Visibility = Windows.Visibility.Collapsed
                    Me.CheckBox_２段表示.Visibility = Windows.Visibility.Visible
                    Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed   '2019.08.15
                Case 2
                    Me.Button_出力.Visibility = System.Windows.Visibility.Hidden
                    Me.Button_置換.Visibility = System.Windows.Visibility.Collapsed
                    '単価表のみで利用するため追加
                    Me.Button_置換_単価表.Visibility = System.Windows.Visibility.Collapsed    '単価表のみで利用するため追加
                    Me.Border_基準単価変更.Visibility = System.Windows.Visibility.Collapsed
                    Me.Border_名称規格単位変更.Visibility = Windows.Visibility.Collapsed
                    Me.Border_１日未満補正.Visibility = Windows.Visibility.Collapsed
                    Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Collapsed
                    Me.Border_計算式出力.Visibility = Windows.Visibility.Collapsed
                    Me.Border_条件出力.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅保存.Visibility = Windows.Visibility.Collapsed
                    Me.Button_表示幅読込.Visibility = Windows.Visibility.Collapsed
                    Me.CheckBox_２段表示.Visibility = Windows.Visibility.Collapsed
                    Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed   '2019.08.15
                Case 4
                    If H2_SP_Yobidashi.gblnEH公土研 = True Then  'V3で追加
                        Me.Button_出力.Visibility = Windows.Visibility.Collapsed
                        Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Collapsed
                        Me.Border_計算式出力.Visibility = Windows.Visibility.Collapsed
                        Me.Border_条件出力.Visibility = Windows.Visibility.Collapsed
                        Me.Button_表示幅保存.Visibility = Windows.Visibility.Collapsed
                        Me.Button_表示幅読込.Visibility = Windows.Visibility.Collapsed
                    Else
                        Me.Button_出力.Visibility = System.Windows.Visibility.Visible
                        Me.Border_印刷タブ表示幅.Visibility = Windows.Visibility.Visible
                        Me.Border_計算式出力.Visibility = Windows.Visibility.Visible
                        Me.Border_条件出力.Visibility = Windows.Visibility.Visible
                        Me.Button_表示幅保存.Visibility = Windows.Visibility.Visible
                        Me.Button_表示幅読込.Visibility = Windows.Visibility.Visible
                    End If
                    Me.Button_置換.Visibility = System.Windows.Visibility.Collapsed
                    '単価表のみで利用するため追加
                    Me.Button_置換_単価表.Visibility = System.Windows.Visibility.Collapsed    '単価表のみで利用するため追加
                    Me.Border_基準単価変更.Visibility = System.Windows.Visibility.Collapsed
                    Me.Border_名称規格単位変更.Visibility = Windows.Visibility.Collapsed
                    Me.Border_１日未満補正.Visibility = Windows.Visibility.Collapsed
                    Me.CheckBox_２段表示.Visibility = Windows.Visibility.Collapsed
                    Me.Button_置換_登録単価.Visibility = System.Windows.Visibility.Collapsed   '2019.08.15
                    ' Loads the output grid's saved settings into the three checkboxes, then
                    ' refreshes the output button.
                    Call cView.ControlConfigLoad(Me.GcSpreadGrid_出力, Me.CheckBox_印刷タブ表示幅, Me.CheckBox_条件出力, CheckBox_計算式出力)
                    Call button_出力_表示()
            End Select


            If Me.TabControl1.SelectedIndex = 1 Then
                Me.JyokenBorder.Visibility = Visibility.Visible '明細タブでのみ表示するため追加
                ' The condition list is rebuilt only while _int条件再設定F is 0.
                If Me._int条件再設定F = 0 Then
                    Call cView.JyokenMeiasi_Itiran追加(Me._lstJyoken, -1, Me._lstJyokenMeisai, Me._lstTankahyoMeisai, _
                                                  Me._lstTankahyoHyodai, Me._lstKisoTanka, Me._dic設定, H2_SP_Yobidashi.gstr条件_発注者)
                End If
                '条件タブに移動するときに実行（必要？）
                For Each aBuf In Me._lstJyokenMeisai
                    H2_SP_Yobidashi.gbln選択条件F = True
                    aBuf.選択条件 = aBuf.選択条件
                    H2_SP_Yobidashi.gbln詳細な指定_データF = True
                    aBuf.詳細な指定 = aBuf.詳細な指定
                    Dim str詳細な指定_データ As String = aBuf.詳細な指定_データ
                    aBuf.選択番号 = aBuf.選択番号
                Next
                H2_SP_Yobidashi.gbln選択条件F = False
                H2_SP_Yobidashi.gbln詳細な指定_データF = False

                strTetxt = strTetxt & "3_"
                ' Clearing ItemsSource first makes the grid rebind even though the same list
                ' instance is assigned again.
                dgrJyoken.ItemsSource = ""
                ' strTetxt collects step markers such as "3_", so the error box shows how far the
                ' handler got.
                dgrJyoken.ItemsSource = _lstJyokenMeisai
            Else
                Me.JyokenBorder.Visibility = Visibility.Collapsed  '明細タブでのみ表示するため追加
            End If

            If Me.btnOK.IsEnabled = True Then
                ' Focus moves to btnOK only after the tab switch has settled at idle. IsEnabled is
                ' checked again because it can change before the callback runs.
                Dispatcher.BeginInvoke(Sub()

                                           If Me.btnOK.IsEnabled = True Then
                                               Me.btnOK.IsEnabled = True
                                               Me.btnTokutan.IsEnabled = True
                                               Me.btnOK.Focus()
                                           End If

                                       End Sub, windows.Threading.DispatcherPriority.SystemIdle)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("TabControl1_SelectionChanged:" & strTetxt & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles a click on a condition checkbox. The くま取 value counts only while its panel is
    ''' visible, and is treated as False otherwise. A Nothing value in either nullable makes the
    ''' first test False.
    ''' </summary>
    Private Sub chkJyoken_Click(sender As Object, e As RoutedEventArgs)
        Dim blnくま取Chk As Boolean? = If(Me.CheckBox_pdf条件自動設定.IsChecked Is Nothing, Nothing,
                                          Me.CheckBox_pdf条件自動設定.IsChecked) 'V3.0.2.3追加
        Dim blnくま取Visibility As Boolean = CType(Me.StackPanel_pdf条件自動設定.Visibility = Visibility.Visible, Boolean) 'V3.0.3.4追加
        Dim blnくま取 As Boolean? = If(blnくま取Visibility = True, blnくま取Chk, False) 'V3.0.2.3追加
        Dim blnGakusyu As Boolean? = If(chkJyokenGakusyu.IsChecked Is Nothing, Nothing, chkJyokenGakusyu.IsChecked) 'V3.0.0.71追加 V3.0.2.3更新
        ' When both くま取 and learning mode are on, the no-learning box is checked and chkJyoken_Sub
        ' is not called.
        If blnくま取 AndAlso blnGakusyu Then
            Me.chkJyokenGakusyuNashi.IsChecked = True
        ElseIf _dic設定("条件指定による明細自動置換機能使用フラグ") = 1 Or
                _dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1 Then
            ' With either auto-replace flag equal to 1, 通常モード forces the no-learning box on and
            ' shows a message. Any other mode goes on to chkJyoken_Sub with the sender's name,
            ' which is read late-bound.
            If H2_SP_Yobidashi.gintgakusyujoken = EnumGakusyuKenti.通常モード Then
                Me.chkJyokenGakusyuNashi.IsChecked = True
                System.Windows.MessageBox.Show("この単価表では学習モードは選択できません")
            Else
                chkJyoken_Sub(sender.name)
            End If
        Else
            chkJyoken_Sub(sender.name)
        End If
    End Sub

End Class
