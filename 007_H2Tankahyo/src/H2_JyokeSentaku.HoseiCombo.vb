' Handles events on the condition-selection window: two opposite learning checkboxes that set
' H2_SP_Yobidashi.gintjyoukensentaku, a help button, a formula-copy button, a PDF-options toggle,
' a surcharge checkbox and four correction combo boxes for the current detail row. The surcharge
' checkbox and the combo handlers pass the new value to CheckBox割増. When it returns False, the
' control is rolled back to unchecked or to its first item. Each combo handler guards itself with
' its own _F field, so the SelectionChanged raised by that rollback exits at once, and it resets
' the field to 0 on every exit, including the Catch. Failures are written to the event log and the
' file log, then shown in a message box.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports H2.Kiniri
Imports H2.Sekisan
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Windows.Controls

''' H2_JyokeSentaku.xaml の相互作用ロジック
Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

    ''' <summary>
    ''' Keeps chkJyokenGakusyu and chkJyokenGakusyuNashi opposite each other and copies the choice
    ''' into the shared gintjyoukensentaku: 0 when chkJyokenGakusyu ends up checked, 2 when
    ''' chkJyokenGakusyuNashi does. The name match ignores case, and any name other than
    ''' chkJyokenGakusyu is handled as the Nashi box.
    ''' </summary>
    Private Sub chkJyoken_Sub(strName As String)
        If LCase(strName) = LCase("chkJyokenGakusyu") Then
            ' IsChecked is nullable, and an indeterminate (Nothing) state does not compare equal
            ' to False here, so it takes the Else branch. For example, chkJyokenGakusyu at Nothing
            ' unchecks Nashi and stores 0.
            If (chkJyokenGakusyu.IsChecked = False) Then
                chkJyokenGakusyuNashi.IsChecked = True
                H2_SP_Yobidashi.gintjyoukensentaku = 2
            Else
                chkJyokenGakusyuNashi.IsChecked = False
                H2_SP_Yobidashi.gintjyoukensentaku = 0
            End If
        Else
            If (chkJyokenGakusyuNashi.IsChecked = False) Then
                chkJyokenGakusyu.IsChecked = True
                H2_SP_Yobidashi.gintjyoukensentaku = 0
            Else
                chkJyokenGakusyu.IsChecked = False
                H2_SP_Yobidashi.gintjyoukensentaku = 2
            End If
        End If
    End Sub
    Private Sub Button_説明_Click(sender As Object, e As RoutedEventArgs)

        ' The explanation window is shown modally, so Dispose runs only after the user closes it.
        Dim winSetumei = New H2_setumei
        winSetumei.ShowDialog()
        winSetumei.Dispose()
    End Sub

    Private Sub Button_計算式_Click(sender As Object, e As RoutedEventArgs)

        Clipboard.Clear()
        ' The clipboard text is the display formula, a blank line, a label line, then the
        ' Excel-ready formula, both read from _dicShiki_Hosei_Moji.
        Clipboard.SetText(_dicShiki_Hosei_Moji("式") + vbCrLf + vbCrLf + "エクセルに張り付けて計算用" + vbCrLf + _dicShiki_Hosei_Moji("式_Excel"))

        MessageBox.Show("計算式をクリップボードにコピーしました。")

    End Sub

    Private Sub CheckBox_pdf条件_Click(sender As Object, e As RoutedEventArgs)

        ' OriginalSource is used here, so a click whose source is not a CheckBox leaves both grids
        ' unchanged.
        Dim obj = TryCast(e.OriginalSource, CheckBox)

        If obj IsNot Nothing Then
            ' An unchecked or indeterminate state collapses both grids, which removes them from
            ' layout rather than only hiding them.
            If obj.IsChecked Then
                Grid_pdf条件.Visibility = Visibility.Visible
                Grid_pdf条件_明細.Visibility = Visibility.Visible
            Else
                Grid_pdf条件.Visibility = Visibility.Collapsed
                Grid_pdf条件_明細.Visibility = Visibility.Collapsed
            End If
        End If

    End Sub

    Private Sub CheckBox_割増(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        Try
            ' While the detail grid is not editable or the condition tab is flagged unavailable,
            ' the click's toggle stands without going through CheckBox割増.
            If CheckBox_MeisaiEditable.IsEnabled = False OrElse
                _blnJyokenTabUnenable Then
                Exit Sub
            End If

            ' sender.name is resolved late-bound, so this works for any sender that exposes a
            ' Name.
            If sender.name = "CheckBox_夜間割増" Then

                ' When the night surcharge is set to carry over, the setting overrides the click.
                ' The box is forced to match 夜間割増引継, where "する" checks it and anything else
                ' unchecks it, and CheckBox割増 is skipped.
                If _dic設定("夜間割増引継フラグ") = "引継する" Then
                    If _dic設定("夜間割増引継") = "する" Then

                        CType(sender, CheckBox).IsChecked = True
                    Else
                        CType(sender, CheckBox).IsChecked = False
                    End If
                    Exit Sub
                End If
            End If

            ' CheckBox割増 receives the control name and the new checked state, and a False result
            ' reverts the box to unchecked.
            If Not CheckBox割増(sender.name, CType(sender, CheckBox).IsChecked) Then
                TryCast(sender, CheckBox).IsChecked = False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("CheckBox_割増 に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_賃料補正_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            ' With no current row there is nothing to apply, and the guard flag is cleared so the
            ' next change is processed.
            If dgrMeisai.CurrentItem Is Nothing Then
                _intComboBox_賃料補正_SelectionChanged_F = 0
                Exit Sub
            End If
            ' Re-entrancy guard: setting SelectedIndex = 0 below raises SelectionChanged again,
            ' and that nested call stops here instead of re-running the checks.
            If _intComboBox_賃料補正_SelectionChanged_F = 1 Then
                Exit Sub
            End If
            _intComboBox_賃料補正_SelectionChanged_F = 1

            ' The row's stored value for this correction is read from m900, together with its SP
            ' code and 区分, which are passed to Hosei_Hantei_Sub.
            Dim str工種 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "賃料補正")
            Dim strSP_Code = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPKijyun_Code")
            Dim strSP_区分 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPkubun")
            Dim winH2ViewMdl As New H2_ViewModelClass

            Dim str工種_ As String = ""
            Dim str工種略称 As String = ""
            Dim str変更後工種 As String = ""
            Dim str変更後工種略称 As String = ""

            winH2ViewMdl.Hosei_Hantei_Sub("賃料補正", str工種_, str工種略称, strSP_区分, strSP_Code, _dic設定, str変更後工種, str変更後工種略称)

            ' The handler continues only when str変更後工種略称 contains "賃料補正" after the call. Otherwise
            ' the selection is kept without further checks.
            If Not str変更後工種略称.Contains("賃料補正") Then
                _intComboBox_賃料補正_SelectionChanged_F = 0
                Exit Sub
            End If

            ' The stored value is split on "_", and its second part is compared with the selected
            ' item's content. For example, a stored "A_B" with "B" selected means nothing changed,
            ' so the handler stops. A stored value without "_" always proceeds.
            Dim str変更前工種 = Split(str工種, "_")
            If str変更前工種.Count > 1 Then
                If str変更前工種(1) = CType(sender, ComboBox).SelectedValue.content Then
                    _intComboBox_賃料補正_SelectionChanged_F = 0
                    Exit Sub
                End If
            End If

            ' Passes the shared gdicGakusyu and the selected content to 実数入力判定入力 before CheckBox割増
            ' runs. This handler passes str工種_ as the third argument, while the 長期 and 損率 handlers
            ' pass the literal correction name.
            Call winH2ViewMdl.実数入力判定入力(H2_SP_Yobidashi.gdicGakusyu, "賃料補正", str工種_, CType(sender, ComboBox).SelectedValue.content)

            ' A False result from CheckBox割増 resets the combo to its first item, which re-enters
            ' this handler while the flag is still 1.
            If Not CheckBox割増(sender.name, CType(sender, ComboBox).SelectedValue.content) Then
                TryCast(sender, ComboBox).SelectedIndex = 0
            End If

            _intComboBox_賃料補正_SelectionChanged_F = 0


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Clearing the flag in Catch keeps one failed run from blocking every later selection.
            _intComboBox_賃料補正_SelectionChanged_F = 0
            MessageBox.Show("ComboBox_賃料補正_SelectionChanged に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the 賃料補正 handler, keyed on "賃料長期補正" with its own guard field.
    ''' </summary>
    Private Sub ComboBox_賃料長期補正_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            If dgrMeisai.CurrentItem Is Nothing Then
                _intComboBox_賃料長期補正_SelectionChanged_F = 0
                Exit Sub
            End If
            If _intComboBox_賃料長期補正_SelectionChanged_F = 1 Then
                Exit Sub
            End If
            _intComboBox_賃料長期補正_SelectionChanged_F = 1

            Dim str工種 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "賃料長期補正")
            Dim strSP_Code = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPKijyun_Code")
            Dim strSP_区分 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPkubun")
            Dim winH2ViewMdl As New H2_ViewModelClass

            Dim str工種_ As String = ""
            Dim str工種略称 As String = ""
            Dim str変更後工種 As String = ""
            Dim str変更後工種略称 As String = ""

            winH2ViewMdl.Hosei_Hantei_Sub("賃料長期補正", str工種_, str工種略称, strSP_区分, strSP_Code, _dic設定, str変更後工種, str変更後工種略称)

            If Not str変更後工種略称.Contains("賃料長期補正") Then
                _intComboBox_賃料長期補正_SelectionChanged_F = 0
                Exit Sub
            End If

            Dim str変更前工種 = Split(str工種, "_")
            If str変更前工種.Count > 1 Then
                If str変更前工種(1) = CType(sender, ComboBox).SelectedValue.content Then
                    _intComboBox_賃料長期補正_SelectionChanged_F = 0
                    Exit Sub
                End If
            End If

            Call winH2ViewMdl.実数入力判定入力(H2_SP_Yobidashi.gdicGakusyu, "賃料長期補正", "賃料長期補正", CType(sender, ComboBox).SelectedValue.content)

            If Not CheckBox割増(sender.name, CType(sender, ComboBox).SelectedValue.content) Then
                TryCast(sender, ComboBox).SelectedIndex = 0
            End If

            _intComboBox_賃料長期補正_SelectionChanged_F = 0


        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            _intComboBox_賃料長期補正_SelectionChanged_F = 0
            MessageBox.Show("ComboBox_賃料長期補正_SelectionChanged に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the 賃料補正 handler, but the selected item is identified by its Name instead of
    ''' its content. This applies to the comparison, to 実数入力判定入力 and to CheckBox割増.
    ''' </summary>
    Private Sub ComboBox_損率補正_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            If dgrMeisai.CurrentItem Is Nothing Then
                _intComboBox_損率補正_SelectionChanged_F = 0
                Exit Sub
            End If
            If _intComboBox_損率補正_SelectionChanged_F = 1 Then
                Exit Sub
            End If
            _intComboBox_損率補正_SelectionChanged_F = 1
            Dim str工種 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "損率補正")
            Dim strSP_Code = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPKijyun_Code")
            Dim strSP_区分 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPkubun")
            Dim winH2ViewMdl As New H2_ViewModelClass

            Dim str工種_ As String = ""
            Dim str工種略称 As String = ""
            Dim str変更後工種 As String = ""
            Dim str変更後工種略称 As String = ""

            winH2ViewMdl.Hosei_Hantei_Sub("損率補正", str工種_, str工種略称, strSP_区分, strSP_Code, _dic設定, str変更後工種, str変更後工種略称)

            If Not str変更後工種略称.Contains("損率補正") Then
                _intComboBox_損率補正_SelectionChanged_F = 0
                Exit Sub
            End If

            Dim str変更前工種 = Split(str工種, "_")
            If str変更前工種.Count > 1 Then
                If str変更前工種(1) = CType(sender, ComboBox).SelectedValue.Name Then
                    _intComboBox_損率補正_SelectionChanged_F = 0
                    Exit Sub
                End If
            End If

            Call winH2ViewMdl.実数入力判定入力(H2_SP_Yobidashi.gdicGakusyu, "損率補正", "損率補正", CType(sender, ComboBox).SelectedValue.Name)

            If Not CheckBox割増(sender.name, CType(sender, ComboBox).SelectedValue.Name) Then
                TryCast(sender, ComboBox).SelectedIndex = 0
            End If

            _intComboBox_損率補正_SelectionChanged_F = 0

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            _intComboBox_損率補正_SelectionChanged_F = 0
            MessageBox.Show("ComboBox_損率補正_SelectionChanged に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard and comparison as the 賃料補正 handler, but with no 実数入力判定入力 call, so an accepted
    ''' change goes straight to CheckBox割増.
    ''' </summary>
    Private Sub ComboBox_鉄筋工補正_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)

        Try
            If dgrMeisai.CurrentItem Is Nothing Then
                _intComboBox_鉄筋工補正_SelectionChanged_F = 0
                Exit Sub
            End If
            If _intComboBox_鉄筋工補正_SelectionChanged_F = 1 Then
                Exit Sub
            End If
            _intComboBox_鉄筋工補正_SelectionChanged_F = 1
            Dim str工種 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "鉄筋工補正")
            Dim strSP_Code = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPKijyun_Code")
            Dim strSP_区分 = skData.PrmGet(dgrMeisai.CurrentItem.m900, "SPkubun")
            Dim winH2ViewMdl As New H2_ViewModelClass

            Dim str工種_ As String = ""
            Dim str工種略称 As String = ""
            Dim str変更後工種 As String = ""
            Dim str変更後工種略称 As String = ""

            winH2ViewMdl.Hosei_Hantei_Sub("鉄筋工補正", str工種_, str工種略称, strSP_区分, strSP_Code, _dic設定, str変更後工種, str変更後工種略称)

            If Not str変更後工種略称.Contains("鉄筋工補正") Then
                _intComboBox_鉄筋工補正_SelectionChanged_F = 0
                Exit Sub
            End If

            Dim str変更前工種 = Split(str工種, "_")
            If str変更前工種.Count > 1 Then
                If str変更前工種(1) = CType(sender, ComboBox).SelectedValue.content Then
                    _intComboBox_鉄筋工補正_SelectionChanged_F = 0
                    Exit Sub
                End If
            End If

            ' If CheckBox割増 rejects the value, the combo returns to its first item, and the guard
            ' flag makes the re-raised event return at once.
            If Not CheckBox割増(sender.name, CType(sender, ComboBox).SelectedValue.content) Then
                TryCast(sender, ComboBox).SelectedIndex = 0
            End If

            _intComboBox_鉄筋工補正_SelectionChanged_F = 0

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            _intComboBox_鉄筋工補正_SelectionChanged_F = 0
            MessageBox.Show("ComboBox_鉄筋工補正_SelectionChanged に失敗しました " & vbCrLf & ex.Message)
        End Try
    End Sub


End Class
