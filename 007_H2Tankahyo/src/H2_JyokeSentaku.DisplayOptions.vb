' Event handlers for the condition-selection window's display options, all reading and writing the
' shared settings dictionary _dic設定. The right-click handler syncs font-size menu check marks with
' the stored sizes. The checkbox handlers change the fraction-of-a-day correction flag, output
' options and two-line display, then redraw or re-search. The registered-unit-price grid is
' rebuilt from H2_SP_Yobidashi.gdic登録単価 through KisoKensaku against _lstKisoTanka.
' SetJyokenTabUnenable locks the condition tab and edit controls, and Dispose detaches the
' context-menu handler and empties the window's lists and dictionaries.
Imports H2.Tankahyo
#Region "Imports"

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports SkClasses.Common

#End Region

    Partial Public Class H2_JyokeSentaku
        Inherits System.Windows.Window

#Region "●【右クリックメニュー】"

        ''' <summary>
        ''' Before the menu opens, marks the font-size item matching the stored setting as checked
        ''' and clears the others. Nothing happens when the grid has no ContextMenu or the menu type
        ''' from get_フォントサイズ選択メニュー is blank.
        ''' </summary>
        Private Sub dgrJyoken_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
            '右クリックメニュー開
            'フォントサイズ
            ' 文字設定
            Dim vml As New H2_ViewModelClass
            Dim cmn As New Dictionary
            ' The menu type decides the menu's shape. For "グリッド＋コンボリスト" the font-size submenu
            ' holds two groups, 条件タイトル and 条件選択リスト, each with its own size items. For "グリッド" the
            ' submenu holds the size items directly.
            Dim str２段 As String = vml.get_フォントサイズ選択メニュー(_dic設定)
            Dim ContextMenu As MenuItem
            '２段表示グリッド＋コンボリスト
            '１段表示グリッドのみ
            If Not IsNothing(dgrJyoken.ContextMenu) AndAlso Not String.IsNullOrWhiteSpace(str２段) Then
                '２段表示の場合
                If StrConv(str２段, VbStrConv.Wide) = StrConv("グリッド＋コンボリスト", VbStrConv.Wide) Then
                    ContextMenu = GetFontMenuItemFromContextMenu(dgrJyoken.ContextMenu, "フォントサイズ")
                    If ContextMenu IsNot Nothing Then
                        For Each item As Object In ContextMenu.Items
                            If "条件タイトル" = item.Header Then
                                For Each item2 As Object In item.items
                                    ' If 条件グリッド_フォントサイズ is missing, every item in the group ends
                                    ' up unchecked.
                                    If _dic設定.ContainsKey("条件グリッド_フォントサイズ") _
                                        AndAlso _dic設定("条件グリッド_フォントサイズ").ToString() = item2.Header.ToString() Then
                                        item2.IsChecked = True
                                    Else
                                        item2.IsChecked = False
                                    End If
                                Next
                            ElseIf "条件選択リスト" = item.Header Then
                                ' The combo-list size is fetched through ValueGet with "12" as its
                                ' third argument. It is compared with each Header as a string.
                                Dim strFontsize As String = CStr(cmn.ValueGet(_dic設定, "条件コンボリスト_フォントサイズ", "12"))
                                For Each item2 As Object In item.items
                                    If strFontsize = item2.Header Then
                                        item2.IsChecked = True
                                    Else
                                        item2.IsChecked = False
                                    End If
                                Next
                            End If
                        Next
                    End If
                ElseIf (Not IsNothing(dgrJyoken.ContextMenu) AndAlso StrConv(str２段, VbStrConv.Wide) = StrConv("グリッド", VbStrConv.Wide)) Then
                    ContextMenu = GetFontMenuItemFromContextMenu(dgrJyoken.ContextMenu, "フォントサイズ")
                    If ContextMenu IsNot Nothing Then
                        For Each item As Object In ContextMenu.Items
                            If _dic設定.ContainsKey("条件グリッド_フォントサイズ") _
                               AndAlso _dic設定("条件グリッド_フォントサイズ").ToString() = item.Header.ToString() Then
                                item.IsChecked = True
                            Else
                                item.IsChecked = False
                            End If
                        Next
                    End If
                Else
                    ' Any other non-blank menu type shows this message, and no check marks are
                    ' changed.
                    MessageBox.Show("不正なメニュータイプが指定されています。➡" & str２段)
                End If

            End If

        End Sub

        '「１日未満補正」CheckBoxを変更時の初期化と再検索
        Private Sub CheckBox_１日未満補正_Click(sender As Object, e As RoutedEventArgs)
            '「集計発注先」を初期化して検索（再読込）
            If CheckBox_１日未満補正.IsChecked Then
                'チェックがオンになった瞬間
                Dim dic As New Dictionary

                '１日未満補正自動設定機能フラグをdic設定へ追加
                Dim for施工dic As New Dictionary(Of String, Object)
                ' When the box is checked, the parameter-center settings stored under
                ' パラメータセンタ設定_優先順 are deserialized into for施工dic. The flag is then copied from its
                ' 施工パッケージ設定 entry.
                dic.dicserializeReverce(0, for施工dic, CStr(_dic設定.Item("パラメータセンタ設定_優先順")))

                'dic設定へパラメータファイルに有った値に置き換え
                _dic設定("１日未満補正自動設定機能使用フラグ") = for施工dic("施工パッケージ設定")("１日未満補正自動設定機能使用フラグ")
            Else
                _dic設定("１日未満補正自動設定機能使用フラグ") = "有効にしない"
            End If

            ' Clearing starts at index 1, so row 0 keeps its condition. With only one row nothing
            ' is cleared before the re-search.
            For intJyoken As Integer = 1 To _lstJyokenMeisai.Count - 1
                _strJyoken(intJyoken) = ""
                'タブテーブルに格納した条件を初期化
                _lstJyokenMeisai(intJyoken).タイトル = ""
                _lstJyokenMeisai(intJyoken).選択条件 = ""
                _lstJyokenMeisai(intJyoken).詳細な指定 = ""
                _lstJyokenMeisai(intJyoken).備考 = ""
                _lstJyokenMeisai(intJyoken).選択番号 = ""
                ' Setting "Collapsed" hides the row's combo box until the re-search fills the row
                ' again.
                _lstJyokenMeisai(intJyoken).CbxDisp = "Collapsed"
            Next
            '単価表検索
            JyokenNext(_strHacyusya, 0, 0)

        End Sub

        Private Sub Button_表示幅保存_Click(sender As Object, e As RoutedEventArgs)
            Dim vml As New H2_ViewModelClass


            ' Stores the output grid layout together with the states of the three output
            ' checkboxes.
            vml.ControlConfigSave(GcSpreadGrid_出力, CheckBox_印刷タブ表示幅, CheckBox_条件出力, _CheckBox_計算式出力)
        End Sub

        Private Sub Button_表示幅読込_Click(sender As Object, e As RoutedEventArgs)
            Dim vml As New H2_ViewModelClass



            ' Restores the saved layout and checkbox states, then redraws the output so it matches
            ' them.
            vml.ControlConfigLoad(GcSpreadGrid_出力, CheckBox_印刷タブ表示幅, CheckBox_条件出力, _CheckBox_計算式出力)
            button_出力_表示()

        End Sub

        Private Sub CheckBox_条件出力_Click(sender As Object, e As RoutedEventArgs)
            button_出力_表示()
        End Sub

        Private Sub CheckBox_計算式出力_Click(sender As Object, e As RoutedEventArgs)
            button_出力_表示()
        End Sub

        Private Sub CheckBox_印刷タブ表示幅_Click(sender As Object, e As RoutedEventArgs)
            ' When checked, the saved layout is loaded instead of redrawing. This checkbox is
            ' passed into the load, so it is set back to checked afterwards. When unchecked, the
            ' output is redrawn with button_出力_表示.
            If TryCast(sender, System.Windows.Controls.CheckBox).IsChecked = True Then
                Dim vml As New H2_ViewModelClass


                vml.ControlConfigLoad(GcSpreadGrid_出力, CheckBox_印刷タブ表示幅, CheckBox_条件出力, _CheckBox_計算式出力)
                TryCast(sender, System.Windows.Controls.CheckBox).IsChecked = True

            Else
                button_出力_表示()
            End If

        End Sub

#End Region

#Region "【■登録単価】"

        Private Sub CheckBox_登録単価_Click(sender As Object, e As RoutedEventArgs)
            Dim lstKisotankaItiran_登録単価 As New List(Of KisoTanka)
            ' Passing the non-blank mode "変更" makes the rebuild always run. The new, empty list
            ' receives the rows.
            dgr登録単価ItemsSource("変更", CheckBox_登録単価.IsChecked.Value, lstKisotankaItiran_登録単価)

        End Sub
        ''' <summary>
        ''' Rebuilds the grid when strMode is non-blank, or when the grid has no source yet and base
        ''' prices are loaded. Rows are appended to the caller's list, which is passed ByRef.
        ''' Reusing a list therefore adds to its existing rows.
        ''' </summary>
        Private Sub dgr登録単価ItemsSource(strMode As String, blnCheck As Boolean, ByRef lstKisotankaItiran_登録単価 As List(Of KisoTanka))
            Dim vml As New H2_ViewModelClass

            If Not String.IsNullOrWhiteSpace(strMode) OrElse
               (IsNothing(dgr登録単価.ItemsSource) AndAlso _lstKisoTanka.Count > 0) Then
                Dim ttlCnt As Integer = 0
                For Each kvp As KeyValuePair(Of String, String) In H2_SP_Yobidashi.gdic登録単価
                    ' With the checkbox off, entries whose value is an empty string are skipped.
                    ' With it on, every key is searched.
                    If Not blnCheck AndAlso kvp.Value = "" Then Continue For
                    Dim lstResult = vml.KisoKensaku(kvp.Key, _lstKisoTanka, "", _dic設定)
                    ' A key is added only when the search returns exactly one match. ttlCnt
                    ' numbers the added rows consecutively. For example, with keys A, B and C
                    ' where B returns two matches, A gets 1 and C gets 2.
                    If Not IsNothing(lstResult) AndAlso lstResult.Count = 1 Then
                        ttlCnt += 1

                        lstKisotankaItiran_登録単価.Add(New KisoTanka(lstResult.First.A001, lstResult.First.コード, "", "", lstResult.First.名称_規格, lstResult.First.名称, lstResult.First.規格, lstResult.First.単位, 0, lstResult.First.比較単価, lstResult.First.dicNo, ttlCnt, lstResult.First.区分, lstResult.First.ユーザー, lstResult.First.タイプ, lstResult.First.備考,
                    lstResult.First.単価コード, lstResult.First.採用単価名, lstResult.First.資料名,
                                                                lstResult.First.M900,
                                                                lstResult.First.C014,
                                                                lstResult.First.並替項目,
                                                                lstResult.First.I020,
                                                                lstResult.First.M010,
                                                                lstResult.First.M011,
                                                                lstResult.First.M013,
                                                                lstResult.First.M014
                                        ))
                    End If
                Next
                dgr登録単価.ItemsSource = ""
                ' Under the gblnEH公土研 flag an empty result clears the grid to Nothing. Otherwise
                ' the list, even if empty, is bound.
                If H2_SP_Yobidashi.gblnEH公土研 AndAlso lstKisotankaItiran_登録単価.Count = 0 Then
                    dgr登録単価.ItemsSource = Nothing
                Else
                    dgr登録単価.ItemsSource = lstKisotankaItiran_登録単価

                End If
            End If
        End Sub
        Private Sub dgr登録単価_DoubleClick(sender As Object, e As EventArgs)
            If dgr登録単価.SelectedIndex <> -1 Then
                ' SelectedItem is late-bound here, so the row's A001 is read without a cast.
                Dim 選択行 As String = dgr登録単価.SelectedItem.A001
                置換呼び出し("", 選択行, "Button_置換_登録単価")
                CheckBox割増_再表示("", "")
                CheckBox割増_再表示("", "")
            End If
        End Sub

#End Region

#Region "【■２段表示】"

        ''' <summary>
        ''' クリックによる表示切替
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CheckBox_２段表示_Click(sender As Object, e As RoutedEventArgs)
            ' IsChecked is nullable. An indeterminate (Nothing) state falls to the Else branch and
            ' stores "使用しない".
            Dim blnIsChecked1 As Boolean? = TryCast(sender, System.Windows.Controls.CheckBox).IsChecked
            If blnIsChecked1 Then
                _dic設定("条件リスト改行") = "使用する"
            Else
                _dic設定("条件リスト改行") = "使用しない"
            End If
            Dim vml As New H2_ViewModelClass
            ' Reapplies the font size to the condition grid so the new line-break setting takes
            ' effect. The value is then written back through 更新パラメータ.
            vml.setフォントサイズ(_dic設定, dgrJyoken)
            更新パラメータ(_dic設定, "条件リスト改行", _dic設定("条件リスト改行"))

        End Sub
        ''' <summary>
        ''' Returns True only when 再作成要 holds "1", 1, -1 or "-1". A missing key, "", any other
        ''' value, a Nothing dictionary or an exception during the comparison all give False. For
        ''' example, stored -1 gives True and "0" gives False.
        ''' </summary>
        Private Function HanteiSaisakusei() As Boolean
            ' 再作成要項目
            If _dic設定 Is Nothing Then
                Return False
            End If
            Try
                If _dic設定.ContainsKey("再作成要") Then
                    Select Case _dic設定.Item("再作成要")
                        Case "1", 1, -1, "-1"
                            Return True
                        Case ""
                            Return False
                    End Select
                End If
            Catch ex As Exception

            End Try

            Return False
        End Function

#End Region

#Region "単価表取り込みしちゃった条件タブ使いなし"

        ''' <summary>
        ''' Passing True disables and hides the condition tab, relabels the detail tab, sets
        ''' _blnJyokenTabUnenable, and disables the edit checkbox and the replace buttons. The two
        ''' change checkboxes are disabled only when visible. Passing False clears the flag and
        ''' re-enables only the edit checkbox and the hidden tab. The replace buttons and the tab
        ''' header keep their current state.
        ''' </summary>
        Public Sub SetJyokenTabUnenable(blnUnenable As Boolean)

            ' ただし、「単価表を取り込んだけど単価表が手元から消えてしまった場合」も考慮
            If _dic設定 Is Nothing Then
                ' Without settings, neither branch runs, so the controls keep their state.
                Return
            End If
            If blnUnenable Then
                TabItem_条件.IsEnabled = False
                TabItem_条件.Visibility = Visibility.Hidden
                TabItem1.Header = "明細 (※単価表を削除し、計上し直してください。）"
                _blnJyokenTabUnenable = True
                ' MeisaiEditEnable を無効にしたら 
                If CheckBox_MeisaiEditable.IsEnabled = True Then
                    CheckBox_MeisaiEditable.IsEnabled = False
                    CheckBox_MeisaiEditable.SetValue(UIElement.IsEnabledProperty, False)
                End If
                '置換ボタンは消しておく

                Button_置換.IsEnabled = False
                Button_置換_登録単価.IsEnabled = False
                Button_置換_単価表.IsEnabled = False
                If CheckBox_名称規格単位変更.Visibility = Visibility.Visible Then
                    CheckBox_名称規格単位変更.IsEnabled = False
                End If
                If CheckBox_基準単価変更.Visibility = Visibility.Visible Then
                    CheckBox_基準単価変更.IsEnabled = False
                End If
            Else
                _blnJyokenTabUnenable = False


                Dim TemplateItem = DirectCast(Me.TryFindResource("MeisaiEditEnable"), Nullable(Of Boolean))
                If CheckBox_MeisaiEditable.IsEnabled = False Then
                    CheckBox_MeisaiEditable.IsEnabled = True

                End If
                If TabItem_条件.Visibility = Visibility.Hidden Then
                    TabItem_条件.IsEnabled = True
                    TabItem_条件.Visibility = Visibility.Visible
                End If
                If Not TabItem1.Header = "明細" Then

                End If

            End If

        End Sub

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Runs its cleanup once; disposedValue makes later calls do nothing. The cleanup detaches
        ''' ContextMenu1_Closed, drops the grid references and empties the lists and dictionaries.
        ''' The disposing argument is not consulted.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                RemoveHandler _ContextMenu1.Closed, AddressOf ContextMenu1_Closed

                dgrHyodai = Nothing
                dgrJyoken = Nothing
                dgrKeisanHensu = Nothing
                dgrKeisanMeisai = Nothing
                dgrKeisanSetei = Nothing
                dgrMeisai = Nothing
                dgrShiborikomi = Nothing
                dgrTikanMeisai = Nothing
                _lstJyoken.Clear()
                _lstJyokenMeisai.Clear()
                _lstKisoTanka.Clear()
                _lstKisotankaItiran.Clear()
                _lstTankahyoHensu.Clear()
                _lstTankahyoHyodai.Clear()
                _lstTankahyoMeisai.Clear()
                _lstTankahyoShiki.Clear()
                _dicAtaiKijyun.Clear()
                _dicAtaiTiku.Clear()
                _dicHikitugiJoken.Clear()
                _dicHosei.Clear()
                _dicSelectedJoken = Nothing
                _dicShiki_Hosei_Moji.Clear()
            End If
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' Calls the overload with True, then suppresses finalization of this object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class
