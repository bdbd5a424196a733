' Handlers for a window's detail grid, its condition combo boxes and its clipboard import.
' Double-clicking the code label either edits the current detail row's name, spec and unit, or
' asks for a new code and replaces the row's item. The clipboard reader turns tab-separated rows
' under a required header into one text record per row. The condition combo box handlers share
' _combobox_Current, _intComboboxIndex and _blnConbobox_keyDown for keyboard moves, and
' _intX_old/_intY_old for mouse moves. Both paths end by recolouring the list items through the
' ★/● colour rules below.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Automation.Peers
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Design
Imports System.Windows.Threading
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.Win32

Partial Public Class H2_JyokeSentaku
    Inherits Window
    Implements IDisposable

    ''' <summary>
    ''' Does nothing unless _blnDoubleClickF is set or gblnEH公土研 is true. With the rename checkbox
    ''' ticked it edits the current row; otherwise it runs the code-replacement dialog.
    ''' </summary>
    Private Sub Label_コード_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If _blnDoubleClickF Then
            Keyboard.Focus(dgrMeisai)
            If H2_SP_Yobidashi.gblnEH公土研 = False Then
                If CheckBox_名称規格単位変更.IsChecked = True Then
                    Keyboard.Focus(dgrMeisai)
                    If dgrMeisai.IsFocused Then
                        Dim H2_ViewModelClass As New H2_ViewModelClass
                        ' 行 is one-based in the grid items, so subtracting 1 gives the zero-based
                        ' index into the detail lists.
                        Dim r As Integer = dgrMeisai.CurrentItem.行 - 1
                        Dim 試験名 As String = "名称_規格"
                        H2_ViewModelClass.名称_規格_単位_編集(試験名, r, _lstTankahyoMeisai, _lstKisoTanka, _lstJyokenMeisai, _dic設定)
                        H2_ViewModelClass.jyokenItiranTitle(_lstJyoken, _lstJyokenMeisai, _lstKisoTanka, _lstTankahyoMeisai, _dic設定)
                        ' 試験名 was just set to "名称_規格", so the grid is redrawn only when the edit
                        ' call hands back "再表示" through this variable.
                        If 試験名 = "再表示" Then
                            Disp_dgr()
                        End If
                    End If
                Else
                    ''■コード入力⇒置換
                    Dim H1_SP_ComInput As New View_SP_Nyuryoku
                    ' The dialog starts with an empty input and shows the current row's code, name
                    ' and spec (one per line) so the user can see what is being replaced.
                    H1_SP_ComInput._str入力文字列 = ""
                    H1_SP_ComInput._strタイトル = "コードを指定して置き換えます"
                    H1_SP_ComInput._str説明 = dgrMeisai.CurrentItem.コード & vbCrLf & dgrMeisai.CurrentItem.名称 & vbCrLf & dgrMeisai.CurrentItem.規格
                    H1_SP_ComInput._strコントロール = "TextBox"
                    H1_SP_ComInput._str項目タイトル = "コード"
                    H1_SP_ComInput.ShowDialog()

                    Dim コード2 As String = ""
                    If H1_SP_ComInput.DialogResult = True Then
                        コード2 = H1_SP_ComInput._str入力文字列
                        If gblnH2Mode Then
                            If gblnH2Mode Then
                                Dim H2_ViewModelClass As New H2_ViewModelClass
                                Dim msg As String = ""
                                ' A Nothing result means the code failed the check, and msg holds
                                ' the text to show.
                                Dim r As KensakuTaisyoMeisai_Model = H2_ViewModelClass.コード入力チェック(H1_SP_ComInput._str入力文字列, _dic設定, msg)
                                If IsNothing(r) Then
                                    コード2 = ""
                                    MessageBox.Show(msg)
                                Else
                                    Dim syuturyoku As IEnumerable(Of KisoTanka) = H2_ViewModelClass.KisoKensaku(r.A010, _lstKisoTanka, "", _dic設定)
                                    If IsNothing(syuturyoku) = False Then
                                        ' The row is changed only when the lookup finds exactly
                                        ' one basic unit price. Zero or several matches leave it
                                        ' unchanged with no message.
                                        If syuturyoku.Count = 1 Then
                                            Dim rec As KisoTanka = syuturyoku.First
                                            Dim atai As String = rec.A001
                                            ''条件一覧  条件再設定
                                            Dim dicno As String = rec.dicNo
                                            ' Rebuilds the condition lists for the current row
                                            ' from the match's dicNo and A001 and the row's
                                            ' spKubun parameter in M900.
                                            H2_ViewModelClass.JyokenItiranT421(_dic設定, dicno,
                                                PrmGet(dgrMeisai.CurrentItem.M900, "spKubun"),
                                                rec.A001, _lstJyoken, _lstJyokenMeisai, _lstTankahyoMeisai, _lstKisoTanka)
                                            CheckBox割増_再表示("", "")
                                        End If
                                    End If
                                End If
                                ' In H2 mode the handler always ends here, after a failed check
                                ' too, so 置換呼び出し below is reached only when gblnH2Mode is false.
                                H1_SP_ComInput.Dispose()
                                H1_SP_ComInput = Nothing

                                Exit Sub
                            End If
                        End If
                    Else
                        コード2 = ""
                        ' A cancelled dialog releases the input window and replaces nothing.
                        H1_SP_ComInput.Dispose()
                        H1_SP_ComInput = Nothing
                        Exit Sub
                    End If
                    ' Outside H2 mode the typed code is passed unchecked to the common replace
                    ' routine, as if the replace button had been pressed.
                    H1_SP_ComInput.Dispose()
                    H1_SP_ComInput = Nothing

                    置換呼び出し(コード2, "", "置換ボタン")
                End If
            End If
        End If
    End Sub

    Private Sub dgrMeisai_CurrentCellChanged(sender As Object, e As EventArgs)
        If dgrMeisai.CurrentItem IsNot Nothing Then
            ' Keeps the zero-based index of the current detail row for other handlers.
            _intMeisaiGyo = CType(sender, DataGrid).CurrentCell.Item.行 - 1
            ' The table replace button is offered only for rows whose A001 starts with "B". An
            ' empty A001 hides it.
            If dgrMeisai.CurrentItem.A001.Length > 0 AndAlso dgrMeisai.CurrentItem.A001.Substring(0, 1) = "B" Then
                Button_置換_単価表.Visibility = Visibility.Visible
                ' Tag keeps the visibility as text so other code can read the intended state.
                Button_置換_単価表.Tag = "Visible"
            Else
                Button_置換_単価表.Visibility = Visibility.Hidden
                Button_置換_単価表.Tag = "Hidden"
            End If
        End If
    End Sub


    Private Sub Button_一覧保守_Click(sender As Object, e As RoutedEventArgs)
        Dim H1_SP_ItiranHosyu As New View_Hosyu_kisoItiran
        ' Opens the basic-list maintenance window modally. This handler does no refresh
        ' afterwards.
        H1_SP_ItiranHosyu.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns one record per clipboard line below the header, joined by "[改行]". Each record holds
    ''' 行番号 and one entry per recognised column. Every failure shows a message and returns "".
    ''' </summary>
    Public Function Clipboard_読込() As String
        ''エクセルや単価表などから、ヘッダリスト情報をコピーする
        ''複数レコード コピーできる
        ''選択しなかった列は読込対象外
        ''選択は1行目から必要  9行目名称、規格　11行目名称、規格が正しい　10行は含めない
        ''空白を含めてヘッダを見つけること
        Try
            ' Without text on the clipboard there is nothing to parse.
            If System.Windows.Clipboard.ContainsText = False Then
                MessageBox.Show("テキストデータがコピーされていません")
                Return ""
            End If
            Dim temp As String = System.Windows.Clipboard.GetText()
            Console.WriteLine(temp)
            ' Lines are split only on CRLF. A copy ending in CRLF, as spreadsheet copies do,
            ' leaves an empty last line that is still turned into a record.
            Dim value() As String = Strings.Split(temp, vbCrLf) ' クリップボードの内容を行の配列にする

            Dim strヘッダ名 As String = "名称,規格,数量,単価,備考"
            Dim strヘッダ名_掛率 As String = "数量掛率,単価掛率"
            Dim intCount As Integer = 0
            Dim strタイトル行 As String = ""
            Dim intStartGuou As Integer = 0
            ' Each line containing 名称 becomes the candidate header, and data is taken to start on
            ' the line after it.
            For i As Integer = 0 To value.Count - 1 '読込ファイルの行数分繰り返し
                '値のある列名数
                If value(i).Contains("名称") Then
                    ' Data starts after the line containing 名称 that completes the header;
                    ' later lines that contain that word are read as data.
                    intStartGuou = i + 1
                    strタイトル行 = value(i)
                    For Each title As String In Strings.Split(strヘッダ名, ",")
                        For Each atai As String In Strings.Split(value(i), vbTab)
                            If String.IsNullOrWhiteSpace(atai) = False Then
                                If title.Trim = atai.Trim Then
                                    intCount += 1
                                End If
                            End If
                        Next
                    Next
                    ' Scanning stops on the first line whose match count reaches 5, so that line
                    ' is the header used below.
                    If intCount = Strings.Split(strヘッダ名, ",").Count Then Exit For
                End If
            Next
            ' The count is summed over the lines containing 名称 up to the header, so a repeated
            ' column name makes it differ from five and the paste is rejected. A header
            ' of 名称, 規格, 数量, 単価 and 備考 separated by tabs gives exactly 5. The 掛率 columns are
            ' optional and not counted.
            If intCount <> Strings.Split(strヘッダ名, ",").Count Then
                MessageBox.Show("必要な列項目が設定されていません。" & vbCrLf &
                                "必須列：名称　規格　数量　単価　備考" & vbCrLf &
                                "読込列" & strタイトル行)
                Return ""
            End If

            '読込ファイルの列の数分 繰り返し
            Dim dic読込列ペア As New Dictionary(Of Integer, String)
            ' Maps each header column index to its column name, including the optional 数量掛率 and
            ' 単価掛率. The seven names are distinct, so each index is added at most once.
            For tytle As Integer = 0 To Strings.Split(strタイトル行, vbTab).Count - 1
                For Each title As String In Strings.Split(strヘッダ名, ",")
                    If String.IsNullOrWhiteSpace(title) = False Then
                        If Strings.Split(strタイトル行, vbTab)(tytle).Trim = title.Trim Then
                            dic読込列ペア.Add(tytle, title)
                        End If
                    End If
                Next
                For Each title As String In Strings.Split(strヘッダ名_掛率, ",")
                    If String.IsNullOrWhiteSpace(title) = False Then
                        If Strings.Split(strタイトル行, vbTab)(tytle).Trim = title.Trim Then
                            dic読込列ペア.Add(tytle, title)
                        End If
                    End If
                Next
            Next

            Dim strData As String = ""
            ' Reads every line after the header, blank ones included, up to the end of the
            ' clipboard text.
            For i As Integer = intStartGuou To value.Count - 1
                Dim value2() As String = Strings.Split(value(i), vbTab)
                Dim strJyoken As String = "行番号=" & i.ToString

                For t = 0 To value2.Count - 1
                    If dic読込列ペア.ContainsKey(t) = True Then
                        ' Cells whose column has no recognised header, or lies beyond the header's
                        ' width, are dropped. Kept cells pass through KeywordHenkanToWord before
                        ' being stored under their column name.
                        strJyoken = PrmSet(strJyoken, dic読込列ペア(t) & "=" & KeywordHenkanToWord(value2(t)))
                    End If
                Next
                If String.IsNullOrWhiteSpace(strData) = False Then
                    ' The separator goes only between records, so a single row gives a record with
                    ' no "[改行]".
                    strData &= "[改行]"
                End If

                strData &= strJyoken
            Next
            Console.WriteLine(strData)

            Return strData
        Catch ex As Exception
            ' Errors are written to the event log and the file log as warnings before the user is
            ' told.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("クリップボードからの読込に失敗しました" & vbCrLf & ex.Message)
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Handles keys for the condition combo box in _combobox_Current. Enter commits the highlighted
    ''' entry, Up and Down move the highlight, and other keys re-apply the current index.
    ''' </summary>
    Private Sub dgrJyoken_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If _combobox_Current Is Nothing Then Exit Sub
        Trace.WriteLine(e.Key)
        ' A fresh box has index -1, so the first key press starts from the top entry.
        If _intComboboxIndex = -1 Then _intComboboxIndex = 0
        If e.Key = System.Windows.Input.Key.Enter Then
            e.Handled = True
            _blnEnter = True
            ' If nothing was selected yet, the list is recoloured before committing.
            If _combobox_Current.SelectedIndex = -1 Then
                Combobox_ListColor(True)
            End If
            ' Clearing the selection first makes the next assignment a real change, even when the
            ' same entry is chosen again. _blnConbobox_keyDown is false for this commit.
            _combobox_Current.SelectedIndex = -1
            _blnConbobox_keyDown = False
            _combobox_Current.SelectedIndex = _intComboboxIndex
            Exit Sub
        ElseIf e.Key = System.Windows.Input.Key.Down Then
            _intComboboxIndex += 1
            ' The index is clamped to the last item. With an empty list, Down leaves it at -1.
            If _intComboboxIndex >= _combobox_Current.Items.Count Then _intComboboxIndex = _combobox_Current.Items.Count - 1
        ElseIf e.Key = System.Windows.Input.Key.Up Then
            _intComboboxIndex -= 1
            If _intComboboxIndex < 0 Then _intComboboxIndex = 0
        End If
        ' The flag is raised only around this assignment, so handlers running during it can tell a
        ' keyboard move from the Enter commit.
        _blnConbobox_keyDown = True
        _combobox_Current.SelectedIndex = _intComboboxIndex
        Combobox_ListColor(True)
        ' Arrow keys are marked handled so the grid does not move to another cell while the list
        ' is being browsed.
        If e.Key = System.Windows.Input.Key.Down Or e.Key = System.Windows.Input.Key.Up Or e.Key = System.Windows.Input.Key.Left Or e.Key = System.Windows.Input.Key.Right Then
            e.Handled = True
        End If
        _blnConbobox_keyDown = False
    End Sub




    Private Sub Atai_cbx_MouseMove(sender As Object, e As MouseEventArgs)
        Dim Combobox1 As ComboBox = TryCast(sender, ComboBox)
        '■マウス位置の選択状態を解除する
        Atai_cbx_Mouse(Combobox1)
    End Sub
    Private Sub Atai_cbx_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        ' Deferred to SystemIdle so recolouring runs after the wheel scroll has been processed and
        ' the realised list items match the new scroll position.
        Me.Dispatcher.BeginInvoke(Sub()
                                      Atai_cbx_Mouse(sender)
                                  End Sub, DispatcherPriority.SystemIdle)
    End Sub

    Private Sub Atai_cbx_Mouse(Combobox1 As System.Windows.Controls.ComboBox)

        ' Screen coordinates from the WinForms cursor are used only to detect whether the mouse
        ' has actually moved since the last call.
        Dim intX As Integer = System.Windows.Forms.Cursor.Position.X
        Dim intY As Integer = System.Windows.Forms.Cursor.Position.Y
        ' When the cursor has not moved (for example after a wheel scroll), recolouring is
        ' deferred to idle instead of run at once.
        If _intX_old = intX And _intY_old = intY Then
            Me.Dispatcher.BeginInvoke(Sub()
                                          Combobox_ListColor(False)
                                      End Sub, DispatcherPriority.SystemIdle)
            Exit Sub
        End If
        _intX_old = intX
        _intY_old = intY
        Combobox_ListColor(False)

    End Sub
    Private Sub 詳細な指定_cbx_MouseMove(sender As Object, e As MouseEventArgs)
        Dim Combobox1 As ComboBox = TryCast(sender, ComboBox)
        Atai_cbx_Mouse(Combobox1)
    End Sub
    Private Sub 詳細な指定_cbx_PreviewMouseWheel(sender As Object, e As MouseWheelEventArgs)
        Me.Dispatcher.BeginInvoke(Sub()
                                      Atai_cbx_Mouse(sender)
                                  End Sub, DispatcherPriority.SystemIdle)
    End Sub


    ''' <summary>
    ''' Colours each realised item in the open condition list. intMouseIndex gets the hover style
    ''' and _intComboboxIndex the keyboard style; every other item gets the normal style. Returns
    ''' False when the grid has no current row or is empty, or on any exception.
    ''' </summary>
    Private Function Combobox_ListColor_Sub(intMouseIndex As Integer) As Boolean
        Try
            If dgrJyoken.CurrentItem Is Nothing Then Return False
            If dgrJyoken.Items Is Nothing OrElse dgrJyoken.Items.Count = 0 Then Return False
            Dim intIndex As Integer = _combobox_Current.SelectedIndex
            Dim r As Integer = dgrJyoken.CurrentItem.行
            ' Takes the condition title from the grid item indexed directly by 行 (not 行 - 1).
            Dim taitile As String = dgrJyoken.Items(r).タイトル
            Dim pf As New SkClasses.Common.Dictionary
            For i As Integer = 0 To _combobox_Current.Items.Count - 1
                ' Items whose containers have not been generated, such as virtualised rows off
                ' screen, return Nothing and are skipped.
                Dim item As System.Windows.Controls.ComboBoxItem = _combobox_Current.ItemContainerGenerator.ContainerFromIndex(i)
                If item IsNot Nothing Then
                    Dim converter As New System.Windows.FontSizeConverter '文字列 を Double に変換する
                    If _dic設定("条件リスト改行").trim = "使用する" Then
                        Dim ss As New Style
                        ss.Setters.Add(New Setter(HeightProperty, "Auto"))
                    Else
                        ' FontSizeConverter turns the setting plus "pt" into device-independent
                        ' pixels at 96/72. A setting of 12 gives "12pt", which is 16.
                        item.Height = converter.ConvertFromString(_dic設定("条件コンボリスト_行の高さ") & "pt")
                    End If
                    item.FontSize = converter.ConvertFromString(_dic設定("条件コンボリスト_フォントサイズ") & "pt")
                    ' The hovered item wins over the keyboard item when they differ. Within each
                    ' state, a display text starting with ★ or ● picks its own colour pair.
                    If intMouseIndex = i Then
                        '★標準単価
                        If item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "★" Then
                            item.Foreground = _sld_Combobox_selectted_ForColor_Mouse_県単価
                            item.Background = _sld_Combobox_selectted_BackColor_Mouse_県単価
                            '●登録単価
                        ElseIf item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "●" Then
                            item.Foreground = _sld_Combobox_selectted_ForColor_Mouse_登録単価
                            item.Background = _sld_Combobox_selectted_BackColor_Mouse_登録単価
                        Else
                            item.Foreground = _sld_Combobox_selectted_ForColor_Mouse
                            item.Background = _sld_Combobox_selectted_BackColor_Mouse
                        End If
                        ' Highlighted items are drawn ultra-bold and all others normal, so moving
                        ' the highlight also resets the previous item's weight.
                        item.FontWeight = FontWeights.UltraBold
                    ElseIf _intComboboxIndex = i Then
                        '★標準単価
                        If item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "★" Then
                            item.Foreground = _sld_Combobox_selectted_ForColor_KeyBord_県単価
                            item.Background = _sld_Combobox_selectted_BackColor_KeyBord_県単価
                            '●登録単価
                        ElseIf item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "●" Then
                            item.Foreground = _sld_Combobox_selectted_ForColor_KeyBord_登録単価
                            item.Background = _sld_Combobox_selectted_BackColor_KeyBord_登録単価
                        Else
                            item.Foreground = _sld_Combobox_selectted_ForColor_KeyBord
                            item.Background = _sld_Combobox_selectted_BackColor_KeyBord
                        End If
                        item.FontWeight = FontWeights.UltraBold
                    Else
                        If item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "★" Then
                            item.Foreground = _sld_Combobox_Unselectted_ForColor_県単価
                            item.Background = _sld_Combobox_Unselectted_BackColor_県単価
                            '●登録単価
                        ElseIf item.Content.Disp.Length > 0 AndAlso item.Content.Disp.Substring(0, 1) = "●" Then
                            item.Foreground = _sld_Combobox_Unselectted_ForColor_登録単価
                            item.Background = _sld_Combobox_Unselectted_BackColor_登録単価
                        Else
                            item.Foreground = _sld_Combobox_Unselectted_ForColor_Mouse
                            item.Background = _sld_Combobox_Unselectted_BackColor_Mouse
                        End If
                        item.FontWeight = FontWeights.Normal
                    End If
                    If (pf.ValueGet(_dic設定, "条件設定チェックフラグ", "") = "使用する(条件設定完了時_表示)") AndAlso
                        _dicGakusyuvalue_条件チェック.ContainsKey(taitile) Then
                        If _dicGakusyuvalue_条件チェック(taitile) = item.Content.disp Then

                        End If
                    End If
                End If
            Next
            Trace.WriteLine(" _blnConbobox_keyDown " & _blnConbobox_keyDown.ToString)
            ' True means every realised item was restyled without error.
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function
End Class
