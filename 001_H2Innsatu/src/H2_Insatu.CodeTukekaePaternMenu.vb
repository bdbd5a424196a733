' Handles user events in the print window: edits in the template definition grid, the right-click
' menu on the code reassignment pattern list with its copy, paste and delete actions, Escape-key
' cancellation, and the report preview scrollbar. Copy stores "パターンID=<id>" in
' _strgcssPatern_Copy. Paste passes that text to the pattern view model, which adds the copied
' pattern to _dicコード付替. Paste then rebuilds the combo box and the grid and clears the copy text.
' Delete works on the row captured at right-click time in _strMouseHitRow_PatternID. Integer flags
' are set to 1 while work runs and reset afterwards so that repeated or nested events return
' early.
Option Strict Off
Imports H2.Kihon
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.Model.DataSet_Sonota
Imports H2Classes.Win.Global
Imports Microsoft.Windows.Controls.Ribbon
Imports Microsoft.Windows.Controls
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Threading
Imports GrapeCity.Spreadsheet
Imports GrapeCity.Windows.SpreadGrid

Imports SkClasses.Common.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.WPF.Layout

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "定義"

#End Region

#Region "代表ボタンチェック"
    ''' <summary>
    ''' Acts on a change in the template definition grid according to the active column: "出力" writes
    ''' the cell value into the template's entry under the current pattern and into
    ''' _lstTemplateProperty, and the table columns update the template's target table setting.
    ''' </summary>
    Private Sub GcSSTeigi_Check(sender As Object, e As RoutedEventArgs)

        ' While _intTaisyohyoF is 1, any call that arrives before this one finishes, including one
        ' raised by the updates below, returns at once.
        If _intTaisyohyoF = 1 Then
            Exit Sub
        End If

        _intTaisyohyoF = 1

        Dim skDic As New Dictionary

        Select Case Trim(GcSSTeigi.ActiveColumn.Name)
            Case "出力"
                ' Clears _intSakuseiF, the same flag the Escape handler clears when the user
                ' cancels.
                _intSakuseiF = 0
                ' The dictionary update runs only when the row has a non-empty template ID,
                ' because that ID is the key into the current pattern's entry in _dic帳票.
                If GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value Is Nothing = False And GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value <> "" Then
                    skDic.ValueSet(_dic帳票(_パターンID)(GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value), "出力", GcSSTeigi.ActiveCell.Value.ToString)
                    _lstTemplateProperty(GcSSTeigi.ActiveRowIndex).出力 = GcSSTeigi.ActiveCell.Value

                    Dim intCount As Integer
                    ' Rebuilds the ribbon entry of every template, not just the edited one,
                    ' passing each list position as the index.
                    For intCount = 0 To _lstTemplateProperty.Count - 1
                        _H2_Insatu_ViewModel1.RibbonCyohyoSet(intCount, _lstTemplateProperty(intCount), Ribbon, _dicPageKomokuAll)
                    Next
                End If

            Case "内訳", "標単", "特単", "機械"
                _intSakuseiF = 0
                Dim intRowIndex As Integer = GcSSTeigi.ActiveRowIndex
                Dim strTaisyoHyo As String = ""
                ' gcSSteigiHyoGet fills strTaisyoHyo from the row, and the result is applied to
                ' both the row's template property and its dictionary entry.
                _H2_Insatu_ViewModel1.gcSSteigiHyoGet(intRowIndex, strTaisyoHyo, GcSSTeigi)
                _H2_Insatu_ViewModel1.TaisyoHyocheckUpdate(intRowIndex, strTaisyoHyo, _lstTemplateProperty(intRowIndex), _dic帳票(_パターンID)(_lstTemplateProperty(intRowIndex).テンプレートID))

                _intTaisyohyoF = 1

        End Select

        ' Resets the guard on every path that got past it, including columns not listed above, so
        ' the next change is handled.
        _intTaisyohyoF = 0

    End Sub

#End Region

#Region "TabControl1タブ変更時"
    Private Sub TabControl1_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Resizing the tab control rescales the preview through the scale slider for the current
        ' template list.
        _H2_Insatu_ViewModel1.ScaleSliderChanged(TabControl1, ScaleSlider, _lstTemplateProperty)
    End Sub
#End Region

#Region "コード付替パターン"
    ''' <summary>
    ''' コード付替パターン一覧右クリック時にコンテキストメニューを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSCodeTukekaePatern_PreviewMouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            Dim hitRow As New GcSpreadGrid

            'コンテキストメニューを表示する
            hitRow = TryCast(sender, GcSpreadGrid)
            ' MouseHitRowHead gives the row under the mouse on the row header; a negative value
            ' means no row was hit, so menu state is left unchanged.
            Dim intHitRowIndex As Integer = _H2_Insatu_ViewModel1.MouseHitRowHead(hitRow, e)
            If intHitRowIndex < 0 Then
                Exit Sub
            End If

            ' Builds the key as "パターンID=<id>;分類1=<class>", for example "パターンID=P01;分類1=標準"; the
            ' delete handler splits on ";" and strips the prefix to get "P01".
            _strMouseHitRow_PatternID = "パターンID=" & hitRow(intHitRowIndex, "パターンID").Value & ";分類1=" & hitRow(intHitRowIndex, "分類1").Value

            ' The previous row's copy is cleared, and it is refilled only when the pattern ID is a
            ' key of _dic帳票; otherwise it stays empty.
            _DicMouseHitRow_PatternID.Clear()

            If hitRow(intHitRowIndex, "パターンID").Value IsNot Nothing Then
                If _dic帳票.ContainsKey(hitRow(intHitRowIndex, "パターンID").Value) = True Then
                    Dim skDic As New Dictionary
                    skDic.dicCopy(_DicMouseHitRow_PatternID, _dic帳票(hitRow(intHitRowIndex, "パターンID").Value))
                End If
            End If

            Dim oMenu As Object
            ' Click handlers are attached on the first opening only. The flag then blocks later
            ' openings from adding the same handler again, which would run an action once per
            ' added handler.
            If _intgcssPaternMenuHeader_F = 0 Then
                For Each oMenu In GcSSCodeTukekaePatern.ContextMenu_RowsHeader_RightButtonDown.Items
                    ' Separators are skipped by a case-insensitive match on their type name; every
                    ' other item is treated as a MenuItem.
                    If Not LCase(oMenu.GetType.ToString()).Contains(LCase("Separator")) Then
                        Dim oMenuItem As MenuItem = oMenu
                        oMenu.IsEnabled = True
                        Select Case oMenu.Header
                            Case "コピー"
                                AddHandler oMenuItem.Click, AddressOf GcSSCodeTukekaePatern_copyRowMenuItem_Click
                            Case "切り取り"
                                AddHandler oMenuItem.Click, AddressOf GcSSCodeTukekaePatern_CutRowMenuItem_Click
                            Case "貼り付け"
                                AddHandler oMenuItem.Click, AddressOf GcSSCodeTukekaePatern_pasteRowMenuItem_Click
                            Case "削除"
                                AddHandler oMenuItem.Click, AddressOf GcSSCodeTukekaePatern_removeRowMenuItem_Click
                            Case "挿入"
                                AddHandler oMenuItem.Click, AddressOf GcSSCodeTukekaePatern_insertRowMenuItem_Click
                            ' This entry gets no handler but is still not reported as unexpected.
                            Case "切り取ったセルの挿入"
                            Case Else
                                MessageBox.Show("予期しないメニュー項目です")
                        End Select
                    End If
                Next

                _intgcssPaternMenuHeader_F = 1
            End If

            ' This pass runs on every opening and sets each item's state for the row that was
            ' clicked.
            For Each oMenu In GcSSCodeTukekaePatern.ContextMenu_RowsHeader_RightButtonDown.Items
                If Not LCase(oMenu.GetType.ToString()).Contains(LCase("Separator")) Then
                    oMenu.IsEnabled = True
                    Select Case oMenu.Header
                        Case "コピー"
                            ' The grid's new-row line holds no pattern, so copying it is disabled.
                            If hitRow.NewRowIndex = intHitRowIndex Then
                                oMenu.IsEnabled = False
                            Else
                                oMenu.IsEnabled = True
                            End If

                        Case "切り取り"
                            oMenu.Visibility = Visibility.Collapsed

                        Case "貼り付け"
                            ' Paste is enabled only after a successful copy has left text in
                            ' _strgcssPatern_Copy.
                            If Trim(_strgcssPatern_Copy) = "" Then
                                oMenu.IsEnabled = False
                            Else
                                oMenu.IsEnabled = True
                            End If

                        Case "削除"
                            If hitRow.NewRowIndex = intHitRowIndex Then
                                oMenu.IsEnabled = False
                            Else
                                oMenu.IsEnabled = True
                            End If

                        '新規行の挿入禁止のため、行挿入は表示させない
                        Case "挿入"
                            oMenu.Visibility = Visibility.Collapsed
                        Case "切り取ったセルの挿入"
                            oMenu.Visibility = Visibility.Collapsed
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                End If
            Next

            '標準の行は、切り取り・削除を無効にしておく
            If CStr(GcSSCodeTukekaePatern(intHitRowIndex, "分類1").Value) <> "標準" Or CheckBox_CodeTukekae_Syanai.IsChecked Then
                Exit Sub
            End If

            For Each oMenu In GcSSCodeTukekaePatern.ContextMenu_RowsHeader_RightButtonDown.Items
                If Not LCase(oMenu.GetType.ToString()).Contains(LCase("Separator")) Then
                    If oMenu.Header = "切り取り" Or oMenu.Header = "削除" Then
                        oMenu.IsEnabled = False
                    End If
                End If
            Next

        Catch ex As Exception
            ' The failure is shown to the user and logged as a warning to both the event log and
            ' the file log.
            MessageBox.Show("gcssPatern行のコンテキストメニューの表示に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' コード付替パターン一覧にてコピーを選択時、
    ''' 選択しているパターンIDを"_strgcssPatern_Copy"に保持する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSCodeTukekaePatern_copyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        'クリックされた行のパターンIDを発行
        Dim intRowIndex As Integer = GcSSCodeTukekaePatern.ActiveRowIndex

        ' Uses the grid's active row, not the row captured on right-click.
        Dim cPID As String = Trim(GcSSCodeTukekaePatern(intRowIndex, "パターンID").Value)
        If cPID IsNot Nothing AndAlso cPID <> "" Then
            ' A copy is kept only for an ID that exists in _dicコード付替; otherwise the copy text is
            ' cleared so paste stays disabled.
            If _dicコード付替.ContainsKey(cPID) = False Then
                MessageBox.Show("パターンIDが取得できませんでした")
                _strgcssPatern_Copy = ""
                Exit Sub
            Else
                'コピーパターンIDを格納
                _strgcssPatern_Copy = "パターンID=" & cPID
            End If
        Else
            MessageBox.Show("コピーできない行です")
            _strgcssPatern_Copy = ""
        End If
    End Sub

    Private Sub GcSSCodeTukekaePatern_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' コード付替パターン一覧にて貼り付け選択時、コピー中パターンの内容を行の下に追加する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSCodeTukekaePatern_pasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' _intCopyF stops a second paste from starting while one is in progress.
            If _intCopyF = 1 Then
                Exit Sub
            End If
            Dim intRow As Integer = GcSSCodeTukekaePatern.ActiveRowIndex
            Dim strCopyReadTemplateID As String = ""
            Dim strReloadText As String = ""
            Dim strCodeFugoReloadText As String = ""
            Dim strGengoReloadText As String = ""

            With New H2_Insatu_ViewModelPatern
                ' When the view model returns False, nothing is changed. The strings passed here
                ' are then handed to CodeTukekae_PaternCopy.
                If .gcssPatern_PasteRowMenuItem(_strgcssPatern_Copy, _dicコード付替, strReloadText, strCopyReadTemplateID, strCodeFugoReloadText, strGengoReloadText, CheckBox_CodeTukekae_Syanai) = False Then
                    Exit Sub
                End If

                Me.Cursor = Cursors.Wait

                _intCopyF = 1

                ' The copied pattern is placed relative to the active row index.
                .CodeTukekae_PaternCopy(_dicコード付替, strReloadText, strCopyReadTemplateID, strCodeFugoReloadText, strGengoReloadText, GcSSCodeTukekaePatern.ActiveRowIndex)
                _strOldPatternID = strCopyReadTemplateID

                'コンボボックスのパターンID更新
                Dim oHViewModel As New H2_Insatu_ViewModel
                ' The combo list is rebuilt from _dicコード付替 so that the pasted pattern can be
                ' selected.
                oHViewModel.Select_View_ComboBox_listSet(h2select_CodeTukekaePatern, _dicコード付替)

                _intCodeTukekaeF = 0
                _intCopyF = 0

                'コード付替パターン初期表示
                GcSSCodeTukekaeHyoji_All(_コード付替パターンID, _dicコード付替, _lstT400)

                Me.Dispatcher.BeginInvoke(Sub()

                                          End Sub, DispatcherPriority.ApplicationIdle)
            End With

        Catch ex As Exception
            MessageBox.Show("パターンの貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Me.Cursor = Cursors.Arrow
            _strgcssPatern_Copy = ""
            _intCodeTukekaeF = 0
            _intCopyF = 0
        End Try
    End Sub

    Private Sub GcSSCodeTukekaePatern_removeRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim cls As New H2_Insatu_ViewModelPatern

        Try
            ' The key is empty only if no row has been right-clicked yet; in that case there is
            ' nothing to delete.
            If Trim(_strMouseHitRow_PatternID) = "" Then
                Exit Sub
            End If

            Dim sksd As New SkClasses.Common.SkStringMath.SkStringData

            _strOldPatternID = ""

            '選択行のパターンIDを削除する
            Dim strDelPatternID As String = Trim(Mid(Split(_strMouseHitRow_PatternID, ";")(0), Len("パターンID=") + 1))
            If strDelPatternID <> "" AndAlso _dicコード付替.ContainsKey(strDelPatternID) = True Then
                _dicコード付替.Remove(strDelPatternID)
            End If
            ' If the pattern being deleted is the one currently shown, the current pattern ID is
            ' cleared.
            If _コード付替パターンID = strDelPatternID Then
                _コード付替パターンID = ""
            End If

            ' _intCodeTukekaeF is 1 only while the list is redrawn.
            _intCodeTukekaeF = 1

            cls.gcssPaternitiran_Disp(_dicコード付替, GcSSCodeTukekaePatern, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, _コード付替パターンID)

            _intCodeTukekaeF = 0

            'コンボボックスのパターンID更新
            Dim oHViewModel As New H2_Insatu_ViewModel
            oHViewModel.Select_View_ComboBox_listSet(h2select_CodeTukekaePatern, _dicコード付替)


            ' With no current pattern, the dropdown is opened once the UI is idle so the user can
            ' pick one; otherwise the current ID is selected through a Row_Select_Base item.
            If _コード付替パターンID = "" Then
                Me.Dispatcher.BeginInvoke(Sub()
                                              Me.h2select_CodeTukekaePatern.IsDropDownOpen = True
                                          End Sub, DispatcherPriority.ApplicationIdle)
            Else
                Dim row As New Row_Select_Base
                row.ID = _コード付替パターンID
                row.Kaisou_ID = _コード付替パターンID
                row.Kaisou_HyoujyunUser = 0
                Me.h2select_CodeTukekaePatern.SelectedItem = row
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            ' A pending copy is dropped after a delete as well, since it may point to the removed
            ' pattern.
            _strgcssPatern_Copy = ""
        End Try
    End Sub
    Private Sub GcSSCodeTukekaePatern_insertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)

    End Sub
#End Region

#Region ":ESCキーで処理中止"
    ''' <summary>
    ''' ESCキーで処理中止ーPreviewKeyDown時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub H2_Insatu_PreviewKeyDown1(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' Escape is acted on only while gintEsc is 1. Confirming sets gintEsc to 2 and clears
        ' _intSakuseiF.
        If e.Key = Key.Escape And gintEsc = 1 Then
            If MessageBox.Show("ESCキーが押されました。処理を中断しますか", "処理の中止", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                gintEsc = 2
                _intSakuseiF = 0
            End If
        End If

    End Sub
#End Region

#Region "帳票ブレビュー"
    Private Sub ScrollBar_Cyohyo_Scroll(sender As Object, e As System.Windows.Controls.Primitives.ScrollEventArgs)
        ' _intScrollF keeps this handler from running again while a page change is in progress; it
        ' is cleared in Finally even if the change fails.
        If _intScrollF = 0 Then
            _intScrollF = 1
            Try
                Trace.WriteLine("帳票プレビューScrollBar_Cyohyo_Scrollイベント開始; " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                ' Both scroll handlers pass the bar position, truncated to an integer page number,
                ' to ScrollBar_Cyohyo_Changed.
                ScrollBar_Cyohyo_Changed(CInt(CType(sender, System.Windows.Controls.Primitives.ScrollBar).Value))

                Trace.WriteLine("帳票プレビューScrollBar_Cyohyo_Scrollイベント終了; " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Finally
                _intScrollF = 0
            End Try
        End If
    End Sub

    Private Sub ScrollBar_Cyohyo_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

        ' This handler has its own guard flag, separate from _intScrollF used in the Scroll
        ' handler.
        If _intScrollBar_Cyohyo_ValueChangedF = 1 Then
            Exit Sub
        End If

        Try
            Trace.WriteLine("帳票プレビューScrollBar_Cyohyo_ValueChangedイベント開始; " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

            ScrollBar_Cyohyo_Changed(CInt(CType(sender, System.Windows.Controls.Primitives.ScrollBar).Value))

            Trace.WriteLine("帳票プレビューScrollBar_Cyohyo_ValueChangedイベント終了; " & Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' スクロースバーの移動により表示するページを設定
    ''' </summary>
    ''' <param name="intValue"></param>
    ''' <remarks></remarks>
    Private Sub ScrollBar_Cyohyo_Changed(ByVal intValue As Integer)
        ' Tab 0 holds no template. Tab N maps to _lstTemplateProperty(N - 1), so SelectedIndex 3
        ' uses element 2.
        If TabControl1 Is Nothing Then
            Exit Sub
        End If
        If TabControl1.SelectedIndex < 1 Then
            Exit Sub
        End If

        ' Exits when the tab has no matching template, for example a count of 2 with SelectedIndex
        ' 3.
        If _lstTemplateProperty.Count < TabControl1.SelectedIndex Then
            Exit Sub
        End If

        Dim dicValue As New Dictionary(Of Integer, String)

        ' dicValue maps page numbers to the text passed to dispPage; an empty map means there is
        ' no page to show.
        dicValue = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicValue)
        If dicValue.Count = 0 Then
            Exit Sub
        End If

        ' Templates with several price tables per page, or with unentered rows hidden, are paged
        ' by a separate routine.
        If _lstTemplateProperty(TabControl1.SelectedIndex - 1).Is1ページ複数単価表 OrElse _
            _lstTemplateProperty(TabControl1.SelectedIndex - 1).Is未入力明細非表示 Then

            ScrollBar_Cyohyo_HukusuTankahyo_Changed(intValue)

        Else
            ' A value that is not a page key is ignored. For a valid page, the bar maximum is set
            ' to the page count and the track tooltip shows, for example, "P3/10".
            If dicValue.ContainsKey(intValue) Then
                ScrollBar_Cyohyo.Maximum = dicValue.Count

                Call dispPage(intValue, TabControl1.SelectedIndex, dicValue(intValue), _
                              _lstTemplateProperty(TabControl1.SelectedIndex - 1), _
                              "", Nothing, 1, dicValue.Count)

                Dim tra As New Track
                tra = ScrollBar_Cyohyo.Track
                If tra IsNot Nothing Then
                    ScrollBar_Cyohyo.Track.ToolTip = "P" & intValue & "/" & dicValue.Count
                End If
            End If
        End If

        ' Records the last requested page for each template in _dicItiranPageNo, on both paging
        ' paths, and even when the page was not a key.
        If _dicItiranPageNo.ContainsKey(_lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID) = False Then
            _dicItiranPageNo.Add(_lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, intValue)
        Else
            _dicItiranPageNo(_lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID) = intValue
        End If
    End Sub

#End Region

End Class
