' Code-behind for the condition-selection window: it fills and opens the detail-choice comboboxes
' in the dgrJyoken grid, makes grid cells enter edit mode on a single click, auto-fills the first
' condition row when the grid loads, and handles the OK, cancel, 特単 and replacement buttons.
' Conditions in 選択条件 are strings whose fields are separated by "[,]", and the handlers index into
' them by position. Every closing path sets _resultMode and _intClose = 1 before Close, and
' dgrJyoken_Loaded reads both. The replacement path moves entries in gdicGakusyu to "退避_" keys,
' rewrites matching conditions, calls Chikan_Jiko, and closes the window only when _resultMode
' becomes "chikan".
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports H2Classes.Model
Imports H2Classes.WPF
Imports SkClasses.WPF.Windows.Controls
Imports Microsoft.Win32
Imports SkClasses.Common
Imports SkClasses.Common.Dictionary
Imports SkClasses.WPF
Imports System.Windows.Threading

Partial Public Class H2_JyokeSentaku
    Inherits Window

#Region "メンバー変数宣言。"

#End Region

#Region "コンボボックスドロップダウンリスト表示"

    ''' <summary>
    ''' Builds the dropdown items for the current row's detail combobox. When gblnEH公土研 is set and
    ''' field 9 is non-blank, it restores the saved text and returns without touching ItemsSource.
    ''' Rows beyond _intMaxRow_Jyoken jump straight to binding with an empty list, so the box shows
    ''' nothing and the dropdown stays closed.
    ''' </summary>
    Private Sub 詳細な指定_cbx_GotFocus(sender As Object, e As RoutedEventArgs)

        Dim myVM = New H2_ViewModelClass
        Dim strSyousai = ""
        Dim intIndex = -1
        Dim lst_詳細な指定 = New List(Of ListClass)
        If dgrJyoken.CurrentItem IsNot Nothing Then
            Dim intGyou As Integer = dgrJyoken.CurrentItem.行
            If gblnEH公土研 Then
                ' More than 9 fields guarantees that index 9 exists; for example, a string with
                ' ten "[,]"-separated fields has indices 0 to 9.
                If Split(_lstJyokenMeisai(dgrJyoken.CurrentItem.行).選択条件, "[,]").Count > 9 Then
                    'また、詳細な指定に入力した値をセットしておかないと違う値が入る・・
                    If String.IsNullOrWhiteSpace(Split(_lstJyokenMeisai(dgrJyoken.CurrentItem.行).選択条件, "[,]")(9)) = False Then
                        ' Returning here keeps the previously bound items, so the restored text is
                        ' not replaced by the list rebuild below.
                        CType(sender, ComboBox).Text = _lstJyokenMeisai(dgrJyoken.CurrentItem.行).詳細な指定_データ
                        Return
                    End If
                End If
            End If


            '選択項目はスキップして、「次の選択項目」を入力・選択するためのダブルクリック処理。
            If intGyou > _intMaxRow_Jyoken Then GoTo gt_List小型車割増
            ' strSyousai is only read outside gblnEH公土研 mode; otherwise it stays "" and no
            ' matching item is searched for later.
            If gblnEH公土研 = False Then
                strSyousai = _lstJyokenMeisai(intGyou).詳細な指定
            End If

            '川崎市・尾道市基準単価設定時：小型車割増対応2017/04/11
            If _dic設定("適用基準単価") = "川崎市" OrElse _dic設定("発注者マスター名") = "尾道市" Then
                ' Both titles are converted to full-width before comparing, so a half-width "ｺﾝ"
                ' in the title still matches.
                If dgrJyoken.Items(intGyou).選択条件.Contains("あり") = True Then
                    If StrConv(_lstJyokenMeisai(intGyou).タイトル, VbStrConv.Wide).Contains(StrConv("生ｺﾝ", vbWide)) = True _
                        Or StrConv(_lstJyokenMeisai(intGyou).タイトル, VbStrConv.Wide).Contains(StrConv("アスファルト", vbWide)) = True Then
                        lst_詳細な指定 = Me.List小型車割増(dgrJyoken.Items(intGyou).タイトル, dgrJyoken.Items(intGyou).選択条件)
                    Else
                        ' A row marked "あり" whose title matches neither word leaves the combobox
                        ' exactly as it was.
                        Exit Sub
                    End If
                    ' Skips the visibility switch and the ViewModel fill, because List小型車割増 has
                    ' already produced the items.
                    GoTo gt_List小型車割増
                End If
            End If
            ' Conditions with fewer than five fields have no detail choice, so the box is hidden.
            If Split(dgrJyoken.Items(intGyou).選択条件, "[,]").Count < 5 Then
                ' The ComboBox is assumed to be the sender; a different sender type would throw
                ' here.
                CType(sender, ComboBox).Visibility = System.Windows.Visibility.Collapsed
                CType(sender, ComboBox).IsEditable = False  'falseにしないとCombobox内のTextboxがフォーカスを取りnullになる。
                Exit Sub
            Else
                CType(sender, ComboBox).Visibility = System.Windows.Visibility.Visible
                CType(sender, ComboBox).IsEditable = True
            End If
            ' Reading index 4 is safe because the branch above guarantees at least five fields.
            Dim strKijyun = Split(dgrJyoken.Items(intGyou).選択条件, "[,]")(4)
            '基準となる項目が削除されている場合の対応
            If Split(dgrJyoken.Items(intGyou).選択条件, "[,]")(0).Contains("不要") Then
                ' Exits after the box was made visible and editable, but before any items are
                ' loaded for it.
                Exit Sub
            End If

            ' lst_詳細な指定 is the list bound below, so whatever items this call adds to it become the
            ' dropdown entries.
            myVM.詳細な指定_ComboBoxList(intGyou, lst_詳細な指定, strKijyun, dgrJyoken.CurrentItem.選択条件, dgrJyoken.CurrentItem.タイトル, _lstTankahyoMeisai, _dic設定, _lstKisoTanka)
            Dim myJy As Jyoken_Meisai = dgrJyoken.Items(intGyou)
            ' If 備考 holds a numeric 直接単価入力 value, opening the detail list resets that parameter to
            ' empty, dropping the directly entered price.
            If IsNumeric(skData.PrmGet(myJy.備考, "直接単価入力")) Then
                myJy.備考 = skData.PrmSet(myJy.備考, "直接単価入力=")
            End If
gt_List小型車割増:
            CType(sender, ComboBox).ItemsSource = lst_詳細な指定
            If lst_詳細な指定.Count > 0 Then
                If String.IsNullOrEmpty(strSyousai) = False Then
                    Dim item0212 As ListClass = Nothing
                    ' If several items share the same Disp, the loop keeps the last one, so
                    ' intIndex points at the last match.
                    For Each item As ListClass In lst_詳細な指定

                        If item.Disp = strSyousai Then
                            item0212 = item
                        End If
                    Next
                    If Not item0212 Is Nothing Then
                        intIndex = lst_詳細な指定.IndexOf(item0212)
                    End If
                End If

                ' The dropdown only opens when there is something to choose; an empty list just
                ' clears the items.
                CType(sender, ComboBox).IsDropDownOpen = True
            End If

            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                 End Sub
                                              ), DispatcherPriority.SystemIdle)
        End If


    End Sub
    Private Sub 詳細な指定_cbx_PreviewLostKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs)
        Dim cbx As ComboBox = TryCast(sender, ComboBox)
        ' When focus leaves a combobox that has items while the current row's 詳細な指定 is still
        ' blank, the row's condition is wiped. An empty combobox never clears the row.
        If cbx IsNot Nothing AndAlso cbx.Items.Count <> 0 AndAlso dgrJyoken.CurrentItem IsNot Nothing AndAlso String.IsNullOrWhiteSpace(dgrJyoken.CurrentItem.詳細な指定) = True Then
            '選択項目はクリアする。
            dgrJyoken.CurrentItem.選択条件 = ""
        End If
    End Sub
    Private Sub DataGrid_GotFocus(sender As Object, e As RoutedEventArgs)
        ' GotFocus bubbles up from child elements; only focus landing on a cell itself starts
        ' editing, so one click is enough to edit.
        If e.OriginalSource.GetType() = GetType(DataGridCell) Then
            Dim grid As DataGrid = CType(sender, DataGrid)
            grid.BeginEdit(e)
        End If
    End Sub
    ''' <summary>
    ''' Makes a single click on a non-editing, writable cell focus it and select it. It selects the
    ''' cell or its whole row depending on the grid's SelectionUnit.
    ''' </summary>
    Private Sub DataGridCell_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        Dim cell As DataGridCell = TryCast(sender, DataGridCell)
        If cell Is Nothing OrElse cell.IsEditing OrElse cell.IsReadOnly Then
            Return
        End If

        ' DataGridCell以外のコントロールをクリックした場合に
        ' 親コントロールの DataGridCell にフォーカスを移す。
        If Not cell.IsFocused Then
            cell.Focus()
        End If

        Dim dataGrid As DataGrid = FindVisualParent(Of DataGrid)(cell)
        If dataGrid IsNot Nothing Then
            If dataGrid.SelectionUnit <> DataGridSelectionUnit.FullRow Then
                ' DataGridCellをクリックした時に DataGridCell を選択
                If Not cell.IsSelected Then
                    cell.IsSelected = True
                End If
            Else
                Dim row As DataGridRow = FindVisualParent(Of DataGridRow)(cell)
                If row IsNot Nothing AndAlso Not row.IsSelected Then
                    ' DataGridCellをクリックした時に DataGridRow を選択
                    row.IsSelected = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks up the visual tree starting with the element itself and returns the first match. The
    ''' walk ends with Nothing at the root, or at a parent that is not a UIElement, because the
    ''' TryCast then yields Nothing.
    ''' </summary>
    Private Shared Function FindVisualParent(Of T As UIElement)(element As UIElement) As T
        Dim parent As UIElement = element
        While parent IsNot Nothing
            Dim correctlyTyped As T = TryCast(parent, T)
            If correctlyTyped IsNot Nothing Then
                Return correctlyTyped
            End If

            parent = TryCast(VisualTreeHelper.GetParent(parent), UIElement)
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Like FindVisualParent, but it accepts any DependencyObject, so non-UIElement visuals do not
    ''' end the walk early. It returns Nothing when no ancestor of type T exists.
    ''' </summary>
    Private Shared Function FindParentObjectByType(Of T As Class)(targetObject As DependencyObject) As T
        Dim parentObject As DependencyObject = targetObject
        'ターゲットコントロールのVisualParentの参照を取得
        While (parentObject IsNot Nothing) AndAlso (TypeOf parentObject Is T = False)
            parentObject = VisualTreeHelper.GetParent(parentObject)
        End While
        'ターゲットタイプのオブジェクトに出会ったか親がなくなるまで上記操作を繰り返し
        Return TryCast(parentObject, T)

    End Function
    Private Sub dgrJyoken_Loaded(sender As Object, e As RoutedEventArgs) Handles dgrJyoken.Loaded
        '新規開始で、Jyoken_Meisai.選択条件が未設定なら、
        '選択項目に該当項目が１項目しかない場合にはセットする、
        '選択項目が複数の場合には「設定不要」を選択してしまう。
        If _intClose = 1 Or (_resultMode IsNot Nothing AndAlso (_resultMode = "chikan" Or _resultMode.Contains("syousai"))) Then
            Exit Sub
        End If
        If _int新規開始 = 1 Then Exit Sub

        ' If the first row is empty but there is more than one 選択項目, neither branch runs and the
        ' row stays empty.
        If _lstJyokenMeisai.Count > 0 AndAlso _lstJyokenMeisai(0).選択条件 = "" Then
            If _lstJyoken.Count = 1 Then
                _lstJyokenMeisai(0).選択条件 = _lstJyoken(0).J1_data
                _lstJyokenMeisai(0).選択番号 = "0"
                Exit Sub
            End If
        ElseIf gstrMode = "新規" And _lstJyoken.Count > 1 Then
            Dim myVM = New H2_ViewModelClass
            If myVM.Check_List_選択項目値設定(_lstJyoken, _lstJyokenMeisai) = False Then
                ' JyokenNext starts from row 0 only when the ViewModel check reports that the
                ' values are not yet set.
                JyokenNext(_strHacyusya, 0, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the dropdown on keyboard focus and records it as the current combobox with no
    ''' highlighted index (-1). Boxes without items are left alone.
    ''' </summary>
    Private Sub Atai_cbx_GotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs)
        If CType(sender, ComboBox).Items.Count > 0 Then
            CType(sender, ComboBox).IsDropDownOpen = True
            _combobox_Current = TryCast(sender, ComboBox)
            _intComboboxIndex = -1
            Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                  End Sub
                                         ), DispatcherPriority.SystemIdle)
        End If
    End Sub

    ''' <summary>
    ''' Same as the 値 handler, but it also queues Combobox_ListColor_Sub(-1) at SystemIdle so it
    ''' runs after the dropdown has rendered. Any exception is swallowed.
    ''' </summary>
    Private Sub 詳細な指定_cbx_GotKeyboardFocus(sender As Object, e As KeyboardFocusChangedEventArgs)
        Try
            If CType(sender, ComboBox).Items.Count > 0 Then
                CType(sender, ComboBox).IsDropDownOpen = True
                _combobox_Current = TryCast(sender, ComboBox)
                _intComboboxIndex = -1
                Me.Dispatcher.BeginInvoke(New Action(Sub()
                                                         Combobox_ListColor_Sub(-1)
                                                     End Sub
                                          ), DispatcherPriority.SystemIdle)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "ボタン押し下げ時の処理"
    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        'ResultMode()で処理したのと同じ。
        Dim btn As Button = sender
        Dim myVM = New H2_ViewModelClass
        ' Names and specs are rebuilt before the Tag is read, so this runs whichever button Tag is
        ' set.
        myVM.Make_MeisyoKikaku(_lstTankahyoHyodai, _lstJyokenMeisai, _lstTankahyoMeisai, _dic設定)
        _resultMode = btn.Tag
        If _resultMode = "ok" Then
            ' In 変更 mode, a single header whose 合計, 単位当たり and M900 still equal the values saved at
            ' start (the *Ini fields), and whose formula uses 明細単価, counts as unchanged. The
            ' result is then downgraded to "cancel".
            If gstrMode = "変更" AndAlso _lstTankahyoHyodai IsNot Nothing AndAlso _lstTankahyoHyodai.Count = 1 AndAlso _lstTankahyoHyodai(0).合計 = _decHyodaiGokeiIni AndAlso _lstTankahyoHyodai(0).単位当たり = _decHyodaiTankaIni _
                AndAlso String.IsNullOrWhiteSpace(_lstTankahyoHyodai(0).単価計算式) = False AndAlso _lstTankahyoHyodai(0).単価計算式.Contains("明細単価") AndAlso _lstTankahyoHyodai(0).M900 = _strHyodaiM900Ini Then
                _resultMode = "cancel"
            End If
        End If
        ' _intClose must be 1 before Close so that dgrJyoken_Loaded skips its auto-fill.
        _intClose = 1
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = sender
        btnCancel_sub(btn.Tag)
    End Sub
    Private Sub btnCancel_sub(ByRef strMode As String)
        ' OK is disabled first so it cannot fire again while the window closes with the Tag as its
        ' result.
        btnOK.IsEnabled = False
        _resultMode = strMode
        _intClose = 1
        Me.Close()
    End Sub

    Private Sub btnTokutan_Click(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = sender
        Dim myVM = New H2_ViewModelClass
        Dim result As MessageBoxResult =
            MessageBox.Show(btnTokutan.Content & "に変換します。" & vbCrLf & "※明細に固定で計上されている材料等を削除するには、単価欄をダブルクリックして「0」にします。" & vbCrLf & vbTab & btnTokutan.Content & "にはしません。" & vbCrLf & vbCrLf & vbTab & btnTokutan.Content & "のへの変換を実行しますか？",
                       btnTokutan.Content & "への変換", MessageBoxButton.YesNo)
        If result = MessageBoxResult.Yes Then
            Dim dicT040 As New Dictionary(Of String, String)
            Dim myDictionary As New Dictionary
            ' The loop enumerates the copy and removes from gdicT040, because removing from a
            ' dictionary while enumerating it throws.
            myDictionary.dicCopy(dicT040, gdicT040)

            If gdic設定("その他行等非表示機能使用フラグ") = 1 Then
                For Each kvp As KeyValuePair(Of String, String) In dicT040
                    Dim strM900 As String = skData.PrmGet(kvp.Value, "M900", vbTab)
                    If skData.PrmGet(strM900, "SPKubun").Contains("Xr") Then
                        ' The IsNumeric guard keeps non-numeric or missing C012 values from being
                        ' compared with 0; only a quantity of exactly zero under an "Xr" SPKubun
                        ' is removed.
                        If IsNumeric(skData.PrmGet(kvp.Value, "C012", vbTab)) Then
                            If skData.PrmGet(kvp.Value, "C012", vbTab) = 0 Then
                                gdicT040.Remove(kvp.Key) '削除基準は数量０、一旦「Xrを削除」から仕様を変更。
                            End If
                        End If
                    End If
                Next
            End If

            ' Runs after the optional zero-quantity removal and regardless of the flag, and before
            ' the window closes with the Tag as its result.
            myVM.T040_１日未満補正明細削除(gdicT040, _lstTankahyoHyodai)

            _resultMode = btn.Tag
            _intClose = 1
            Me.Close()
        End If

    End Sub

    Private Sub Button_置換_Click(sender As Object, e As RoutedEventArgs)
        gintjyoukentab = 0 'ver1.1.14
        ' The 登録単価 refresh only happens when the replacement call returns True; it returns False
        ' on failed validation or an exception.
        If 置換呼び出し(, , sender.name) = True Then
            If sender.name = "Button_置換_登録単価" Then
                'コード追加検証中のため、追加後に再表示する。
                If _dic設定("登録単価一覧機能使用フラグ") = "有効にする" Then
                    Me.CheckBox割増_再表示("", "")
                    Me.CheckBox割増_再表示("", "")
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Resolves the target detail row, chooses _resultMode and the option text, stores that text in
    ''' gdicGakusyu("明細置換"), moves learned entries for the row's base code to "退避_" keys, rewrites
    ''' matching conditions, and then calls Chikan_Jiko. Returns False on a validation message or an
    ''' exception, and True otherwise, including when no row is chosen.
    ''' </summary>
    Private Function 置換呼び出し(Optional strShiteiA004 As String = "", Optional strShiteiA001 As String = "", Optional str置換ボタン As String = "置換ボタン") As Boolean
        Try
            Dim myVM = New H2_ViewModelClass
            Dim intRow As Integer = -1

            Dim strMode = "選択"
            If TabControl1.SelectedIndex = 0 Then
                intRow = _intMeisaiGyo
            ElseIf TabControl1.SelectedIndex = 3 Then
                '退避工の指定なし用
                If dgrTikanMeisai.SelectedIndex = -1 Then
                    intRow = -1
                Else
                    ' The grid's 行 is 1-based, so 行 3 maps to index 2 of _lstTankahyoMeisai. On
                    ' any tab other than 0 and 3, intRow stays -1.
                    intRow = dgrTikanMeisai.Items(dgrTikanMeisai.SelectedIndex).行 - 1
                    strMode = dgrTikanMeisai.Items(dgrTikanMeisai.SelectedIndex).タイトル
                End If
            End If
            Dim strSyuturyokuzyoukenOptional = ""
            Dim clsSK_Dictionary As New Dictionary
            If str置換ボタン = "Button_置換_登録単価" Then
                '「登録単価一覧_選択項目_数量計算画面」の「置き換え」ボタン用追加。
                'すでに選択された行があること、登録単価一覧が表示されていることを確認する。
                Dim message As String = ""
                ' Both messages are collected first so the user sees every missing selection at
                ' once.
                If IsNothing(dgrMeisai) = False Then '明細行を選択していなければエラーメッセージを表示する。
                    If dgrMeisai.SelectedIndex = -1 Then
                        message = "登録単価へ置き換える明細行を選択してください。" & vbCrLf
                    End If
                End If
                If IsNothing(dgr登録単価) = False Then
                    If grd登録単価.Visibility = Visibility.Visible Then
                        If dgr登録単価.SelectedIndex > -1 Then
                            strShiteiA001 = dgr登録単価.SelectedItem.A001
                        Else
                            message &= "画面下の登録単価をマウスでクリックして指定してください。" & vbCrLf
                        End If
                    End If
                End If
                If String.IsNullOrWhiteSpace(message) = False Then
                    MessageBox.Show(message, "確認", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return False
                End If

                ' With no 登録単価 picked (the list hidden), _resultMode is cleared and the option
                ' text is empty. Otherwise "(階層表示)" after a tab is used, as in the other branches.
                If String.IsNullOrWhiteSpace(strShiteiA001) = True Then
                    _resultMode = ""
                    strSyuturyokuzyoukenOptional = ""
                Else
                    _resultMode = str置換ボタン
                    strSyuturyokuzyoukenOptional = vbTab & "(階層表示)"
                End If
            Else
                If String.IsNullOrWhiteSpace(strShiteiA004) = True Then
                    _resultMode = str置換ボタン
                    strSyuturyokuzyoukenOptional = vbTab & "(階層表示)"
                Else
                    _resultMode = "コード指定"
                    strSyuturyokuzyoukenOptional = vbTab & "(階層表示)"
                End If
            End If

            ' This is stored before the row check, so it is written even when the method then
            ' stops at the no-row message.
            If gdicGakusyu.ContainsKey("明細置換") Then
                gdicGakusyu("明細置換") = strSyuturyokuzyoukenOptional
            Else
                gdicGakusyu.Add("明細置換", strSyuturyokuzyoukenOptional)
            End If

            If intRow < 0 Then
                System.Windows.MessageBox.Show("置換する明細が指定されていません。置換する明細をマウスでクリックしてから、再度置換ボタンをクリックしてください。")
                ' True is returned here too, so the caller's refresh still runs.
                Return True
            End If
            Dim strA001 = _lstTankahyoMeisai(intRow).A001
            '置き換えする中項目を削除し、該当する明細の中項目名が「単価班入力」（単価設定区分が３の場合）だったとき、それ以降の単価班を削除、ただしそれ以降のライン・機械を削除しない
            Dim strKijyunCode = myVM.コード_先頭3バイト削除(skData.PrmGet(_lstTankahyoMeisai(intRow).M900, "SPKijyun_Code"))

            'ｸﾞﾛｰﾊﾞﾙ辞書の学習した中項目を削除する。退避_タイトルはそのまま。
            Dim dicGakusyu_clon = New Dictionary(Of String, String)
            ' The loop enumerates a copy because gdicGakusyu gains and loses keys inside it. If
            ' strKijyunCode is empty, every key contains it.
            clsSK_Dictionary.dicCopy(dicGakusyu_clon, gdicGakusyu)
            Dim strTitle_tmp As String = Nothing
            For Each kvp In dicGakusyu_clon
                If kvp.Key.Contains(strKijyunCode) = True Then
                    If kvp.Key.StartsWith("退避_") = True Then
                        strTitle_tmp = kvp.Key.Substring("退避_".Length)
                    Else
                        strTitle_tmp = kvp.Key
                    End If

                    If strTitle_tmp.StartsWith("T421_") Then Continue For
                    ' A key is moved only if no "退避_" version exists yet. For example, "X_abc"
                    ' becomes "退避_X_abc" with the same value and the plain key is removed, while
                    ' keys beginning "T421_" are left untouched.
                    If gdicGakusyu.ContainsKey("退避_" & strTitle_tmp) = False Then
                        If gdicGakusyu.ContainsKey(strTitle_tmp) = True Then
                            gdicGakusyu.Add("退避_" & strTitle_tmp, kvp.Value)
                            gdicGakusyu.Remove(strTitle_tmp)
                        End If
                    End If
                End If
            Next

            For Each jyo In _lstJyokenMeisai
                ' Conditions with more than six fields whose field 1 matches the row's
                ' SPKijyun_DCode get field 5 replaced. Shorter ones are wholly replaced when the
                ' first two characters of their title equal spkubun, and titles of two characters
                ' or fewer are skipped.
                If Split(jyo.選択条件, "[,]").Count > 6 Then
                    If myVM.CompareKisoCode(Split(jyo.選択条件, "[,]")(1), skData.PrmGet(_lstTankahyoMeisai(intRow).M900, "SPKijyun_DCode")) = True Then
                        Dim strAry() = Split(jyo.選択条件, "[,]")
                        strAry(5) = strSyuturyokuzyoukenOptional ' 中項目名
                        jyo.選択条件 = Join(strAry, "[,]")
                    End If
                Else
                    If jyo.タイトル.Length > 2 Then
                        If jyo.タイトル.Substring(0, 2) = skData.PrmGet(_lstTankahyoMeisai(intRow).M900, "spkubun") Then
                            jyo.選択条件 = strSyuturyokuzyoukenOptional
                        End If
                    End If

                End If
            Next
            myVM.Chikan_Jiko(_lstTankahyoMeisai, _lstJyoken, intRow, TabControl1.SelectedIndex, _lstKisoTanka, _resultMode, _dic設定, _lstJyokenMeisai, strShiteiA001, strShiteiA004, "", strMode)
            ' _resultMode is checked right after Chikan_Jiko; only "chikan" records the tab in
            ' gintGamenNo and closes the window.
            If _resultMode = "chikan" Then
                _intClose = 1
                gintGamenNo = TabControl1.SelectedIndex
                Close_Jiko()
            End If
            Return True
        Catch ex As Exception
            ' The exception message goes to both the event log and the file log, and False tells
            ' the caller to skip its refresh.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    Private Sub ContextMenu1_Closed(sender As Object, e As RoutedEventArgs)

    End Sub

#End Region
End Class
