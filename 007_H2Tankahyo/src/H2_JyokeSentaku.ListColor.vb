' Code-behind for the condition-selection window that drives its drop-down combo boxes, the
' loss-rate correction list, the PDF detail panels, the OK button state and the output button. The
' mouse and keyboard handlers find the hovered item by scanning each generated ComboBoxItem
' container and re-apply selections through _combobox_Current. They share several window fields:
' _blnConbobox_keyDown is raised around programmatic index changes, _blnMouseLeftButton pairs a
' button-down with the following button-up, and _intComboboxIndex keeps the last hovered index for
' the keyboard path. Enabling the OK button snapshots the formatted condition strings and
' re-enables tabs.
Imports SkClasses.Common
Imports skUtil
Imports System.Math
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Excel
Imports GrapeCity.Windows.SpreadGrid.Excel.IO
Imports System.Windows.Markup
Imports SkClasses.WPF.Design
Imports SkClasses.WPF
Imports SkClasses.WPF.Calculator
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports H2MeisaiClass
Imports H2.SekisanClass
Imports SkClasses
Imports skClasses.WPF.Gakusyu
Imports SkClasses.WPF.Windows.Controls
Imports H2.Select
Imports System.Data.SqlClient
Imports H2.Sekisan
Imports H2.Innsatu
Imports H2.SekisanMeisai

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window



#Region "プロパティ"

#End Region

    ''' <summary>
    ''' Colours the list for mouse or keyboard selection. On the mouse path, _intComboboxIndex is
    ''' updated only when a hovered item is found. The keyboard path always reuses the stored index
    ''' and passes -1 to Combobox_ListColor_Sub.
    ''' </summary>
    Private Sub Combobox_ListColor(blnKeyBord As Boolean)

        Dim intMouseIndex As Integer = -1

        If blnKeyBord = False Then
            'マウスでリスト選択の場合
            For i As Integer = 0 To _combobox_Current.Items.Count - 1
                ' ContainerFromIndex returns Nothing for items without a generated container, so
                ' those items are skipped and never count as hovered.
                Dim item = DirectCast(_combobox_Current.ItemContainerGenerator.ContainerFromIndex(i), ComboBoxItem)
                If item IsNot Nothing Then
                    If item.IsMouseOver Then
                        'マウスが乗っているリストがわかる
                        Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "item.IsMouseOver = True")
                        intMouseIndex = i
                        _blnitem_IsMouseOver = True
                        _intComboboxIndex = intMouseIndex
                        Exit For
                    Else

                        _blnitem_IsMouseOver = False
                    End If
                End If
            Next

            ' No hovered item was found, so the list is coloured with -1 and the method returns
            ' early. _blnConbobox_keyDown was not raised on this path, so nothing needs resetting.
            If intMouseIndex = -1 Then
                Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "intMouseIndex=" & intMouseIndex)
                Combobox_ListColor_Sub(intMouseIndex)
                Exit Sub
            End If

        Else
            'キーボードでリスト選択の場合
            _blnConbobox_keyDown = True
            ' When the index is unchanged, stepping down one and back makes the following
            ' assignment a real change, for example 3 to 2 to 3. At index 0 no step is possible,
            ' so nothing changes.
            If _combobox_Current.SelectedIndex = _intComboboxIndex Then
                If _combobox_Current.SelectedIndex > 0 Then
                    _combobox_Current.SelectedIndex = _intComboboxIndex - 1
                End If

            End If
            _combobox_Current.SelectedIndex = _intComboboxIndex

            ' Keeps only the first line of multi-line item text, so "A" & vbCrLf & "B" becomes
            ' "A".
            _combobox_Current.Text = Split(_combobox_Current.Text, vbCrLf)(0)

        End If

        Combobox_ListColor_Sub(intMouseIndex)

        ' Lowered only after colouring, so Combobox_ListColor_Sub runs while the flag is still set
        ' on the keyboard path.
        _blnConbobox_keyDown = False

    End Sub

    ''' <summary>
    ''' Rebuilds the loss-rate correction items from H2_SP_Yobidashi.gdic設定 on every key press, so
    ''' the list reflects the current settings.
    ''' </summary>
    Private Sub ComboBox_損率補正_PreviewKeyDown(sender As Object, e As System.Windows.Input.KeyEventArgs)
        Dim MemberCombo As ComboBox = TryCast(sender, ComboBox)
        Dim itemlist As New List(Of ListClass)
        Dim vm As New H2_ViewModelClass
        vm.Set_損率補正List(itemlist, H2_SP_Yobidashi.gdic設定)
        MemberCombo.ItemsSource = itemlist
    End Sub
    ''' <summary>
    ''' Performs the same rebuild on focus, so the list is fresh before the user opens it.
    ''' </summary>
    Private Sub ComboBox_損率補正_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim MemberCombo As ComboBox = TryCast(sender, ComboBox)
        Dim itemlist As New List(Of ListClass)
        Dim vm As New H2_ViewModelClass
        vm.Set_損率補正List(itemlist, H2_SP_Yobidashi.gdic設定)
        MemberCombo.ItemsSource = itemlist
    End Sub

    ''' <summary>
    ''' Runs only when the condition grid has a current row. It records that row's 行 value and arms
    ''' _blnMouseLeftButton for the matching button-up handler.
    ''' </summary>
    Private Sub Atai_cbx_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If dgrJyoken.CurrentItem IsNot Nothing Then
            _blnMouseLeftButton = True
            _intJyokenNo_Open = dgrJyoken.CurrentItem.行

            Dim flag As Boolean = False
            Dim n As Integer = _combobox_Current.SelectedIndex
            For i As Integer = 0 To _combobox_Current.Items.Count - 1
                Dim item = DirectCast(_combobox_Current.ItemContainerGenerator.ContainerFromIndex(i), ComboBoxItem)
                If item IsNot Nothing Then
                    If item.IsMouseOver Then
                        'マウスが乗っているリスト
                        n = i
                        flag = True
                        Exit For
                    End If
                End If
            Next

            If flag = True Then
                'リスト選択時の動作
                If n >= 0 Then

                    Trace.WriteLine("条件番号=" & _intGyo_Jyoken_old)

                    ' Marks the click as handled so the combo box does not process it further.
                    ' Setting -1 first makes the assignment of n a real selection change even when
                    ' n already equals SelectedIndex.
                    e.Handled = True
                    _blnConbobox_keyDown = True
                    _combobox_Current.SelectedIndex = -1
                    _blnConbobox_keyDown = False
                    _combobox_Current.SelectedIndex = n
                    _blnScroll = True
                End If
            Else
                ' A click outside any list item clears _blnScroll and changes no selection.
                _blnScroll = False
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' Unlike the handler above, this one re-applies the current SelectedIndex rather than the
    ''' hovered index. It first calls 条件DataGrid_リサイズ(0), then uses the same -1 reset.
    ''' </summary>
    Private Sub 詳細な指定_cbx_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)

        'リスト選択時の動作
        Dim flag As Boolean = False
        For i As Integer = 0 To _combobox_Current.Items.Count - 1
            Dim item = DirectCast(_combobox_Current.ItemContainerGenerator.ContainerFromIndex(i), ComboBoxItem)
            If item IsNot Nothing Then
                If item.IsMouseOver Then
                    'マウスが乗っているリスト
                    flag = True
                    Exit For
                End If
            End If
        Next
        If flag Then
            Dim intGyo As Integer = _combobox_Current.SelectedIndex
            If intGyo >= 0 Then
                条件DataGrid_リサイズ(0)
                e.Handled = True
                _blnConbobox_keyDown = True
                _combobox_Current.SelectedIndex = -1
                _blnConbobox_keyDown = False
                _combobox_Current.SelectedIndex = intGyo
                Exit Sub
            End If
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Passes the window's condition, unit-price table and settings collections to the condition
    ''' validation routine.
    ''' </summary>
    Private Sub Button_条件選択チェック_Click(sender As Object, e As RoutedEventArgs)

        Dim jyokenJido As New H2_SP_JyokenJIdo
        Dim strMsg As String = ""
        jyokenJido.JyokenNext_条件設定検証(_strHacyusya, _lstJyoken, _lstTankahyoShiki, _lstTankahyoHyodai,
                               _lstTankahyoMeisai, _lstTankahyoHensu, _lstKisoTanka, _lstJyokenMeisai,
                               _IsEnableItiranSentakuGakysyu, _strJyoken, _intMaxRow_Jyoken, _dicSelectedJoken, _dic設定, strMsg)

    End Sub

    ''' <summary>
    ''' Swallows a button-up whose button-down did not arm the flag, for example when the grid had
    ''' no current row. It then disarms the flag so each release pairs with one press.
    ''' </summary>
    Private Sub Atai_cbx_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If _blnMouseLeftButton = False Then
            e.Handled = True
        End If
        _blnMouseLeftButton = False
    End Sub

    Private Sub btnOK_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Mirrors the button state into the shared H2_SP_Yobidashi.gblnbtnOK_Enabled field.
        H2_SP_Yobidashi.gblnbtnOK_Enabled = TryCast(sender, Button).IsEnabled
        If H2_SP_Yobidashi.gblnbtnOK_Enabled = True Then
            Dim vm As New H2_ViewModelClass
            '条件式を整形し、_strJyokenに代入する。
            _strJyoken = vm.strJyokenKoshin(19, _strJyoken, _intMaxRow_Jyoken, _lstJyoken, _lstJyokenMeisai)

            Dim ii As Integer
            ' Copies entries 0 through 100, which are 101 elements, so both arrays must be at
            ' least that long.
            For ii = 0 To 100
                _strJyoken_Old(ii) = _strJyoken(ii)
            Next
            ' Tab changes are skipped while TabControl1 is Nothing. Otherwise tabs 0, 2 and 4 are
            ' enabled and the re-setting flag is cleared.
            If Not IsNothing(TabControl1) Then
                TabControl1.Items(0).IsEnabled = True
                TabControl1.Items(2).IsEnabled = True
                TabControl1.Items(4).IsEnabled = True
                _int条件再設定F = 0
            End If
        Else
            If Not IsNothing(TabControl1) Then

            End If
        End If
    End Sub


    Private Sub Button_発注図書明細_Click(sender As Object, e As RoutedEventArgs)
        ' The clicked button's caption decides the direction. Both buttons and both panels are
        ' switched together, so either button keeps the two views in step.
        If TryCast(sender, Button).Content = "発注図書明細の表示" Then
            Button_発注図書明細.Content = "発注図書明細の非表示"
            Button_発注図書明細_明細.Content = "発注図書明細の非表示"
            StackPanel_Pdf明細一覧.Visibility = Visibility.Visible
            StackPanel_Pdf明細一覧_明細.Visibility = Visibility.Visible
        Else
            Button_発注図書明細.Content = "発注図書明細の表示"
            Button_発注図書明細_明細.Content = "発注図書明細の表示"
            StackPanel_Pdf明細一覧.Visibility = Visibility.Collapsed
            StackPanel_Pdf明細一覧_明細.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Sub Atai_cbx_DropDownOpened(sender As Object, e As EventArgs)
        ' An empty list closes immediately. Otherwise the text of _combobox_Current, not the
        ' sender, is cleared while the list is open.
        If DirectCast(sender, ComboBox).Items.Count = 0 Then
            DirectCast(sender, ComboBox).IsDropDownOpen = False
        Else
            _combobox_Current.Text = ""
        End If
    End Sub
    Private Sub Atai_cbx_DropDownClosed(sender As Object, e As EventArgs)
        If _Jyoken_SelectChangeF = 0 Then
            Dim vm As New H2_ViewModelClass
            ' Restores the text only for an index inside _lstJyokenMeisai. For example, with 5
            ' rows, index 4 is restored and index 5 is skipped.
            If _intGyo_Jyoken_old > -1 AndAlso _intGyo_Jyoken_old < _lstJyokenMeisai.Count Then
                _combobox_Current.Text = vm.CnvJyokenSentaku_sub(_intGyo_Jyoken_old)
            End If
        End If
    End Sub

    Private Sub Button_出力_Click(sender As Object, e As RoutedEventArgs)
        ' Loads the saved control layout into the output grid and the three check boxes only when
        ' the display-width box is checked. The display step then runs before the call step.
        If CheckBox_印刷タブ表示幅.IsChecked Then
            Dim vm As New H2_ViewModelClass
            vm.ControlConfigLoad(GcSpreadGrid_出力, CheckBox_印刷タブ表示幅, CheckBox_条件出力, CheckBox_計算式出力)
        End If
        button_出力_表示()
        button_出力_呼出()
        Exit Sub

    End Sub


End Class
