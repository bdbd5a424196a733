' Builds the right-click menus for this window's grids and condition text boxes, runs the
' condition-setting check, carries surcharge and wear costs over, and fills the price-table grids.
' All of it reads and writes the window's shared state: the _dic設定 settings and the _lst…
' price-table and condition lists. menuItem追加 decides from a "|"-separated settings key list which
' font-size menus to build, and each one is wired to a shared click handler. Disp_dgr filters
' _lstTankahyoMeisai before binding it, while the calculation grids get the full lists. Each
' routine catches its own exceptions, logs them to both the event log and the file log, and
' reports failure through its return value or a message box.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports SkClasses
Imports SkClasses.WPF.ViewModel
Imports SkClasses.WPF.Windows

Imports H2.EntryClass
Imports SkClasses.Common.ValidationControl
Imports SkClasses.WPF
Imports System.Windows.Documents

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window
    Implements System.IDisposable



    ''' <summary>
    ''' Builds every context menu and returns True on success. On any exception it logs and returns
    ''' False, and menus assigned before the failure stay in place. The copy item is described by a
    ''' "name=…;heder=…;ischecked=…" string under key "1" and is built by Menuitem_Add.
    ''' </summary>
    Private Function menuItem追加() As Boolean

        Try

            Dim dic = New SkClasses.Common.Dictionary
            Dim contextMenu = New ContextMenu
            Dim lstArythmetic = New Dictionary(Of String, String)
            lstArythmetic.Add("1", "name=copy;heder=コピー;ischecked=false")

            Call Menuitem_Add(contextMenu, lstArythmetic)

            ' The setting is a "|"-separated list of menu keys. The same string also yields the
            ' attribute-name array used for every ParameterCenter値取出 lookup below.
            Dim fontSizeMenuData = CType(_dic設定("フォントサイズ選択メニューフラグ"), String)
            Dim fontSizeMenuKomoku = skData.ParameterCenter属性名配列(fontSizeMenuData)

            ' One flag per target area, set only when some key with the matching prefix passes all
            ' three filters.
            Dim blnJoken As Boolean = False

            Dim blnHatyusya As Boolean = False

            Dim blnHyodai As Boolean = False
            Dim blnMeisai As Boolean = False
            Dim blntankahyou As Boolean = False

            ' For each key, the applicable base price and product division are read for the
            ' current 歩掛年月. A key that fails any of the checks below is skipped.
            For Each strSelectKey In Split(fontSizeMenuData, "|")
                Dim 選択機能適用基準単価 = skData.ParameterCenter値取出(CType(_dic設定("歩掛年月"), String), strSelectKey, fontSizeMenuKomoku, "適用基準単価")
                Dim 選択機能適用製品区分 = skData.ParameterCenter値取出(CType(_dic設定("歩掛年月"), String), strSelectKey, fontSizeMenuKomoku, "適用製品区分")
                ' An empty 適用基準単価 applies to every base price. Otherwise it must contain the
                ' trimmed current 適用基準単価; for example, a value "A,B" with a current value "B"
                ' passes.
                If String.IsNullOrWhiteSpace(選択機能適用基準単価) OrElse 選択機能適用基準単価.Contains(_dic設定("適用基準単価").trim) Then
                Else
                    Continue For
                End If
                ' Skips the key only when its division, narrowed, trimmed and lower-cased, equals
                ' "ct" and gblnEH公土研 is True. An empty division never skips.
                If String.IsNullOrWhiteSpace(選択機能適用製品区分) OrElse LCase(StrConv(選択機能適用製品区分, VbStrConv.Narrow, 0)).Trim <> LCase("CT") OrElse Not H2_SP_Yobidashi.gblnEH公土研 Then
                Else
                    Continue For
                End If
                ' The mirror case skips the key when the division equals "eh" and gblnEH公土研 is
                ' False.
                If String.IsNullOrWhiteSpace(選択機能適用製品区分) OrElse LCase(StrConv(選択機能適用製品区分, VbStrConv.Narrow, 0)).Trim <> LCase("EH") OrElse H2_SP_Yobidashi.gblnEH公土研 Then
                Else
                    Continue For
                End If
                ' Only the first matching prefix counts. A key matching none of them is ignored,
                ' and several keys may set the same flag.
                Select Case True
                    Case strSelectKey.StartsWith("条件タブ")
                        blnJoken = True
                    Case strSelectKey.StartsWith("発注者条件")
                        blnHatyusya = True
                    Case strSelectKey.StartsWith("単価表_表題")
                        blnHyodai = True
                    Case strSelectKey.StartsWith("単価表_明細")
                        blnMeisai = True
                    Case strSelectKey.StartsWith("単価表_登録単価")
                        blntankahyou = True
                End Select
            Next


            ' Removing before adding keeps ContextMenu1_Closed subscribed at most once. On a
            ' freshly created menu the removal finds nothing to remove.
            RemoveHandler contextMenu.Closed, AddressOf ContextMenu1_Closed
            AddHandler contextMenu.Closed, AddressOf ContextMenu1_Closed

            ' _ContextMenu1 already holds the copy item, so the detail items appended below follow
            ' it in this order: 詳細, 表示幅, then font size.
            _ContextMenu1 = contextMenu

            '------------------------------------------------------------------
            '単価表
            '------------------------------------------------------------------
            Dim contextMenu_DGRHyodai = New ContextMenu

            ' The 表題 grid always gets 表示幅, and gets the font-size submenu only when blnHyodai is
            ' set.
            Dim menu_Dgrhyoudai = New MenuItem With {
                .Header = "表示幅"
            }

            RemoveHandler menu_Dgrhyoudai.Click, AddressOf DataGridHyojiHabaMenu_Click
            AddHandler menu_Dgrhyoudai.Click, AddressOf DataGridHyojiHabaMenu_Click
            contextMenu_DGRHyodai.Items.Add(menu_Dgrhyoudai)
            If blnHyodai Then
                Dim menu_DGRHyouhudai = New MenuItem With {
        .Header = "フォントサイズ"
    }

                ' Adds 13 children with headers "10" to "22", all initially checked.
                ' MenuItem.Click bubbles, so clicks on these children reach the handler attached
                ' to the parent.
                For i As Integer = 10 To 22
                    menu_DGRHyouhudai.Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                Next

                RemoveHandler menu_DGRHyouhudai.Click, AddressOf DataGridFontSize_Click
                AddHandler menu_DGRHyouhudai.Click, AddressOf DataGridFontSize_Click
                contextMenu_DGRHyodai.Items.Add(menu_DGRHyouhudai)
            End If

            ' The grid's previous context menu is replaced on every call.
            dgrHyodai.ContextMenu = contextMenu_DGRHyodai

            '------------------------------------------------------------------
            '単価表明細
            '------------------------------------------------------------------
            Dim Menu_Dgr_Meisai_Syosai = New MenuItem With {
                .Header = "詳細"
            }
            ' The CommandBinding routes the command to MeisaiSyosaiOpenCommandExecute.
            ' CanMeisaiSyosaiOpenExecute decides whether the 詳細 item is enabled, so the item needs
            ' no Click handler.
            Dim cb As CommandBinding = New CommandBinding(H2_JyokeSentaku.MeisaiSyosaiOpenCommand, AddressOf MeisaiSyosaiOpenCommandExecute, AddressOf CanMeisaiSyosaiOpenExecute)
            Me.CommandBindings.Add(cb)
            Menu_Dgr_Meisai_Syosai.Command = H2_JyokeSentaku.MeisaiSyosaiOpenCommand

            _ContextMenu1.Items.Add(Menu_Dgr_Meisai_Syosai)

            Dim menu_Dgr_Meisai_Hyoujiba = New MenuItem With {
                .Header = "表示幅"
            }

            RemoveHandler menu_Dgr_Meisai_Hyoujiba.Click, AddressOf DataGridHyojiHabaMenu_Click
            AddHandler menu_Dgr_Meisai_Hyoujiba.Click, AddressOf DataGridHyojiHabaMenu_Click

            _ContextMenu1.Items.Add(menu_Dgr_Meisai_Hyoujiba)

            If blnMeisai Then
                Dim menu_DGRMeishiFontSize = New MenuItem With {
                  .Header = "フォントサイズ"
              }

                For i As Integer = 10 To 22
                    menu_DGRMeishiFontSize.Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                Next

                RemoveHandler menu_DGRMeishiFontSize.Click, AddressOf DataGridFontSize_Click
                AddHandler menu_DGRMeishiFontSize.Click, AddressOf DataGridFontSize_Click
                _ContextMenu1.Items.Add(menu_DGRMeishiFontSize)

            End If
            ' When blntankahyou is False, dgr登録単価 keeps whatever ContextMenu it already had.
            If blntankahyou Then
                Dim contextMenu_dgr登録単価 = New ContextMenu
                Dim menu_dgr登録単価 = New MenuItem With {
               .Header = "フォントサイズ"
           }

                For i As Integer = 10 To 22
                    menu_dgr登録単価.Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                Next

                RemoveHandler menu_dgr登録単価.Click, AddressOf DataGridFontSize_Click
                AddHandler menu_dgr登録単価.Click, AddressOf DataGridFontSize_Click
                contextMenu_dgr登録単価.Items.Add(menu_dgr登録単価)

                dgr登録単価.ContextMenu = contextMenu_dgr登録単価
            End If
            '------------------------------------------------------------------
            '条件
            '------------------------------------------------------------------

            Dim clsViewMode As New H2_ViewModelClass
            ' Returns the condition font-size menu mode. A blank mode suppresses the condition
            ' menu even when blnJoken is set.
            Dim fontSizeMenuJoken = clsViewMode.get_フォントサイズ選択メニュー(_dic設定)
            If blnJoken AndAlso Not String.IsNullOrWhiteSpace(fontSizeMenuJoken) Then
                Dim contextMenu_dgr条件 As New ContextMenu
                Dim menuDgrJYoken = New MenuItem With {
             .Header = "フォントサイズ"
         }

                ' Both sides are widened and upper-cased, so a narrow "+" in the setting still
                ' matches the wide "＋" literal. This mode gives two levels: title and selection
                ' list, each with sizes 10–22.
                If UCase(StrConv(fontSizeMenuJoken, VbStrConv.Wide, 0)) = UCase(StrConv("グリッド＋コンボリスト", VbStrConv.Wide, 0)) Then
                    menuDgrJYoken.Items.Add(New MenuItem With {.Header = "条件タイトル"})
                    menuDgrJYoken.Items.Add(New MenuItem With {.Header = "条件選択リスト"})
                    Dim titleMenuItem As MenuItem = CType(menuDgrJYoken.Items.Item(0), MenuItem)
                    For i As Integer = 10 To 22
                        menuDgrJYoken.Items.Item(0).Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                    Next
                    For i As Integer = 10 To 22
                        menuDgrJYoken.Items.Item(1).Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                    Next

                ElseIf UCase(StrConv(fontSizeMenuJoken, VbStrConv.Wide, 0)) = UCase(StrConv("グリッド", VbStrConv.Wide, 0)) Then
                    'ﾌｫﾝﾄサイズ下位　1レベル
                    For i As Integer = 10 To 22
                        menuDgrJYoken.Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                    Next

                End If


                ' If the mode matches neither literal, the font-size item is still added but has
                ' no children.
                RemoveHandler menuDgrJYoken.Click, AddressOf DataGridFontSize_Click
                AddHandler menuDgrJYoken.Click, AddressOf DataGridFontSize_Click
                contextMenu_dgr条件.Items.Add(menuDgrJYoken)

                dgrJyoken.ContextMenu = contextMenu_dgr条件

            End If

            '------------------------------------------------------------------
            '発注者条件
            '------------------------------------------------------------------
            fontSizeMenuJoken = clsViewMode.get_フォントサイズ選択メニュー(_dic設定)
            ' One menu instance serves both condition text boxes, so any later change to its items
            ' shows on both.
            If blnHatyusya Then
                Dim contextMenu_発注者条件 As New ContextMenu
                Dim menu発注者条件 = New MenuItem With {
         .Header = "フォントサイズ"
     }

                For i As Integer = 10 To 22
                    menu発注者条件.Items.Add(New MenuItem With {.Header = i.ToString, .IsChecked = True})
                Next

                RemoveHandler menu発注者条件.Click, AddressOf TextBox_pdf条件FontSize_Click
                AddHandler menu発注者条件.Click, AddressOf TextBox_pdf条件FontSize_Click

                contextMenu_発注者条件.Items.Add(menu発注者条件)

                TextBox_pdf条件.ContextMenu = contextMenu_発注者条件
                TextBox_pdf条件_明細.ContextMenu = contextMenu_発注者条件
            End If

            menuItem追加 = True
        Catch ex As Exception
            ' Returns False after logging both to the event log and to the file log.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            menuItem追加 = False
        End Try

    End Function

    ''' <summary>
    ''' Returns True whenever no exception occurs, even when the check fails and only a message box
    ''' is shown. False means an exception was logged.
    ''' </summary>
    Private Function 条件設定検証() As Boolean
        Try

            Dim clsH2_JyokenJIdo As New H2_SP_JyokenJIdo
            Dim Switch_CheckResult As String
            Switch_CheckResult = ""
            ' Switch_CheckResult starts empty. Whatever it holds after the call is both displayed
            ' and stored below.
            If clsH2_JyokenJIdo.JyokenNext_条件設定検証(_strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, Switch_CheckResult) Then
                ' The result panel appears only when the flag contains "_表示". Storing the result
                ' below happens regardless of this flag.
                If _dic設定("条件設定チェックフラグ").contains("_表示") = True Then
                    Grid_条件check.Visibility = Visibility.Visible
                    TextBlock_条件Check.Text = Switch_CheckResult
                    ' Text containing the misselection warning is shown white on red; any other
                    ' result is shown black on yellow.
                    If TextBlock_条件Check.Text.Contains("条件の選択を誤っている可能性があります") Then
                        TextBlock_条件Check.Foreground = New SolidColorBrush(Colors.White)
                        TextBlock_条件Check.Background = New SolidColorBrush(Colors.Red)
                    Else
                        TextBlock_条件Check.Foreground = New SolidColorBrush(Colors.Black)
                        TextBlock_条件Check.Background = New SolidColorBrush(Colors.Yellow)
                    End If

                End If
                ' Stores the converted result as "条件チェック=…" in the M900 of the first 表題 row. An
                ' empty _lstTankahyoHyodai throws here and the method returns False.
                _lstTankahyoHyodai(0).M900 = skData.PrmSet(_lstTankahyoHyodai(0).M900, "条件チェック=" & skData.KeywordHenkanToWord(Switch_CheckResult))
                ' The T040_0 record is tab-separated. Its M900 field is pulled out, given the same
                ' 条件チェック entry, and then written back as "M900=…".
                Dim strM900エントリー As String = skData.PrmGet(H2_SP_Yobidashi.gdicT040("T040_0"), "M900", vbTab)
                strM900エントリー = skData.PrmSet(strM900エントリー, "条件チェック=" & skData.KeywordHenkanToWord(Switch_CheckResult))
                H2_SP_Yobidashi.gdicT040("T040_0") = skData.PrmSet(H2_SP_Yobidashi.gdicT040("T040_0"), "M900=" & strM900エントリー, vbTab)
            Else
                System.Windows.MessageBox.Show("条件設定検証に失敗しました。")
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Switches to the first tab while the carry-over runs, then restores the saved tab. The
    ''' restore happens only on success, so after an exception the first tab stays selected.
    ''' </summary>
    Public Function 割増_損耗費引継ぎ_準備(ByVal strItiranMode As String) As Boolean
        Try

            Dim 保存選択タブ = TabControl1.SelectedIndex
            TabControl1.SelectedIndex = 0
            Dim clsH2ViewModel As New H2_ViewModelClass
            clsH2ViewModel.割増_損耗費引継ぎ(strItiranMode, _dicHosei, _strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai, _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai, _
                                       _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dicShiki_Hosei_Moji, _dicAtaiKijyun, _dicAtaiTiku, _dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)

            TabControl1.SelectedIndex = 保存選択タブ

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the formula and 補正 label, then rebinds the five grids. On an exception it logs the
    ''' error and shows a message box.
    ''' </summary>
    Private Sub Disp_dgr()
        ''--dgr 表題に表示'''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Try
            Dim clsH2ViewModel As New H2_ViewModelClass
            clsH2ViewModel.MakeShiki(stp00, _lstTankahyoHensu, _dicShiki_Hosei_Moji, H2_SP_Yobidashi.gdicT040, _lstTankahyoHyodai, _dic設定)

            ' The label is cleared both when the 補正 key is missing and when its value is blank.
            If _dicShiki_Hosei_Moji.ContainsKey("補正") Then
                If Not String.IsNullOrWhiteSpace(_dicShiki_Hosei_Moji("補正")) Then
                    Label_補正.Content = "●補正_　　" & _dicShiki_Hosei_Moji("補正")
                Else
                    Label_補正.Content = ""
                End If
            Else
                Label_補正.Content = ""
            End If

            dgrMeisai.ItemsSource = ""
            dgrHyodai.ItemsSource = ""
            dgrKeisanMeisai.ItemsSource = ""
            dgrKeisanHensu.ItemsSource = ""
            dgrTikanMeisai.ItemsSource = ""

            Dim lstTankahyou_View_Meisai As List(Of Tankahyou_Meisai)

            ' Each literal drops its first four characters before the Contains test; for example,
            ' "B3K00006-310070-00" becomes "0006-310070-00".
            If H2_SP_Yobidashi.gstr単価表コード.Contains("B3K00006-310070-00".Substring(4)) OrElse H2_SP_Yobidashi.gstr単価表コード.Contains("B3K00001-211410-00".Substring(4)) OrElse H2_SP_Yobidashi.gstr単価表コード.Contains("B3K00002-223110-00".Substring(4)) Then '保守含む
                ' For these codes, rows with a zero 比較単価 are always dropped. When auto mode is 0
                ' and the hide flag is 1, rows without a 基準構成比 are dropped as well.
                If H2_SP_Yobidashi.gintautotan = 0 AndAlso _dic設定("その他行等非表示機能使用フラグ") = 1 Then
                    lstTankahyou_View_Meisai = (From A In _lstTankahyoMeisai
                                            Where A.基準構成比.HasValue And A.比較単価 <> 0
                                            Select A).ToList()
                Else
                    lstTankahyou_View_Meisai = (From A In _lstTankahyoMeisai
                                               Where A.比較単価 <> 0
                                               Select A).ToList()
                End If

            Else
                If H2_SP_Yobidashi.gintautotan = 0 AndAlso _dic設定("その他行等非表示機能使用フラグ") = 1 Then
                    ' And binds tighter than OrElse. A row is kept when it has both a 基準構成比 and a
                    ' nonzero 比較単価, or when its 区分 is "B".
                    lstTankahyou_View_Meisai = (From A In _lstTankahyoMeisai
                                               Where A.基準構成比.HasValue And A.比較単価 <> 0 OrElse A.区分 = "B"
                                               Select A).ToList()
                Else
                    ' Without the hide setting, the grids get a copy of the complete list.
                    lstTankahyou_View_Meisai = _lstTankahyoMeisai.ToList()
                End If
            End If
            ' A selected 1日未満補正 condition further narrows the rows by the SPkubun prefix in M900.
            ' 材料費のみ keeps Z and X; 機械費、労務費のみ keeps K, R and X; any other choice keeps the list as
            ' it is.
            If H2_SP_Yobidashi.gintautotan = 0 AndAlso (_dic設定("１日未満補正自動設定機能使用フラグ").contains("する") = True) Then
                For Each 条件明細 As Jyoken_Meisai In _lstJyokenMeisai
                    Dim Tankahyou_View_Meisai As List(Of Tankahyou_Meisai) = Nothing
                    If 条件明細.タイトル = "１日未満補正" Then
                        Tankahyou_View_Meisai = New List(Of Tankahyou_Meisai)
                        Tankahyou_View_Meisai.Clear()
                        Dim strSPKA As String = Nothing
                        If 条件明細.選択条件 = "材料費のみ" Then
                            For Each tanka明細 In lstTankahyou_View_Meisai
                                strSPKA = skData.PrmGet(tanka明細.M900, "SPkubun")
                                If strSPKA.StartsWith("Z") OrElse strSPKA.StartsWith("X") Then
                                    Tankahyou_View_Meisai.Add(tanka明細)
                                End If
                            Next
                        ElseIf 条件明細.選択条件 = "機械費、労務費のみ" Then
                            For Each tanka明細 In lstTankahyou_View_Meisai
                                strSPKA = skData.PrmGet(tanka明細.M900, "SPkubun")
                                If strSPKA.StartsWith("K") OrElse strSPKA.StartsWith("R") OrElse strSPKA.StartsWith("X") Then
                                    Tankahyou_View_Meisai.Add(tanka明細)
                                End If
                            Next
                        Else
                            Tankahyou_View_Meisai = lstTankahyou_View_Meisai
                        End If
                        lstTankahyou_View_Meisai = Tankahyou_View_Meisai
                        ' Only the first 1日未満補正 entry is applied.
                        Exit For
                    End If
                Next

            End If

            ' Both detail grids share the filtered list. The calculation grids below always bind
            ' to the unfiltered lists.
            dgrMeisai.ItemsSource = lstTankahyou_View_Meisai
            dgrTikanMeisai.ItemsSource = lstTankahyou_View_Meisai
            dgrHyodai.ItemsSource = _lstTankahyoHyodai
            dgrKeisanMeisai.ItemsSource = _lstTankahyoMeisai
            dgrKeisanHensu.ItemsSource = _lstTankahyoHensu
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Disp_dgrに失敗しました。")
        End Try

    End Sub

    ''' <summary>
    ''' Applies only while OK is disabled and _lstJyokenMeisai is non-empty. If any row with CbxDisp
    ''' "Visible" has a blank selection, it returns without acting. Otherwise it calls VB6jyoken and
    ''' writes a test log line.
    ''' </summary>
    Private Sub Border_MouseEnter(sender As Object, e As System.Windows.Input.MouseEventArgs)

        If Not IsNothing(_lstJyokenMeisai) Then
            If btnOK.IsEnabled = False Then
                If _lstJyokenMeisai.Count > 0 Then
                    For Each 選択_明細 In _lstJyokenMeisai
                        If 選択_明細.CbxDisp = "Visible" Then
                            If String.IsNullOrWhiteSpace(選択_明細.選択条件) = True Then
                                Exit Sub
                            End If
                        End If
                    Next
                    VB6jyoken()
                    If Not myFilelog Is Nothing Then
                        myFilelog.Append("TestLog　条件が選択済でも、OK　ボタンが　イネーブル," & Date.Now & "," & Date.Now.Millisecond, EventLogEntryType.Warning, 1)
                    End If
                End If
            End If
        End If

    End Sub
End Class
