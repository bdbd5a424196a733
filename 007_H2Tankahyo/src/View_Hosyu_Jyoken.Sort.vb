' Code-behind for a maintenance window whose grid lists SP_CsvPlus rows. The reference-run button
' checks the chosen source and the grid parameters, then closes with a result mode string. The
' sort buttons rebuild the row list from the grid, reorder it and recompute each row's hierarchy
' path before rebinding. Combo cells subscribe to SelectionChanged while their editor is open.
' Other handlers open the list-definition dialog or push text-box edits through 一覧定義_SS更新. Every
' handler that catches an exception writes its message as a warning to both the event log and the
' file log.
Option Explicit On

Imports H2.Tankahyo
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window

    '一覧表示項目


    Private Sub Button_参照実行_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' A blank or whitespace source name stops the handler before any validation, so the
            ' dialog stays open with DialogResult unset.
            If String.IsNullOrWhiteSpace(ComboBo_参照元.Text) Then
                MessageBox.Show("参照する基準単価地区が指定されていません。「参照元」のコンボリストから参照する基準単価地区を選択してから実行してください。")
                Exit Sub
            End If
            Dim ViewMoel As New ViewModel_Hosyu_Jyoken
            ' If the grid parameters fail the check, the window stays open and nothing else is
            ' set.
            If Not ViewMoel.Set_CsvPlusParameter_Check(Me.GcSpreadGrid_CsvPlus, _lstSP_CsvPlus) Then Exit Sub
            Me.DialogResult = True
            ' The mode string is "参照実行[_]" followed by the selected item's Name, which is read
            ' late-bound. For an item named X, the result is "参照実行[_]X".
            _str終了モード = "参照実行[_]" & Me.ComboBo_参照元.SelectedItem.Name
            Me.Close()
        Catch ex As Exception
            ' The user sees no message here; the failure is only recorded, at warning level with
            ' event id 1.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub Button_ソート_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The clicked button's name is passed as the sort key selector, so the names tested in
            ' Button_ソート must match the XAML button names.
            Button_ソート(sender.name)
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub Button_ソート(strName As String)
        Try
            Dim ViewModel As New ViewModel_Hosyu_Jyoken
            ' The list is rebuilt from the grid first, so the sort includes edits the user has
            ' already made in the grid.
            Me._lstSP_CsvPlus = ViewModel.lstSP_CsvPlus_更新(Me.GcSpreadGrid_CsvPlus) 'SPをListに変換、List順更新
            '参照項目の階層表示の為
            _intRoeOld = -1

            ' LINQ Order By is a stable sort, so rows with equal keys keep their order from the
            ' grid.
            If strName = "Button_ソート表示順" Then
                '表示順でソート
                _lstSP_CsvPlus = (From c In _lstSP_CsvPlus Order By c.表示順).ToList
            ElseIf strName = "Button_ソートList順" Then
                'List順でソート
                _lstSP_CsvPlus = (From c In _lstSP_CsvPlus Order By c.List順).ToList
            Else
                ' With an unknown name the list stays in grid order, but paths are still
                ' recomputed and the grid is still rebound below.
                MessageBox.Show("ソートボタン名が不正です->" & strName)
            End If
            ' Holds the last path that was displayed. Consecutive rows with the same path show it
            ' only on the first row; for example, A, A, B becomes A, "", B.
            Dim str基準項目名Old As String = ""
            For Each sp_CsvPlus As H2Classes.Model.SP_CsvPlus In _lstSP_CsvPlus
                Dim str条件番号 As String = ""
                Dim str基準項目名 As String = ""
                'パスは階層表示名で表示する
                sp_CsvPlus.基準項目名パス = ViewModel.get_条件階層(_lstJyokenClass, CInt(sp_CsvPlus.条件番号), sp_CsvPlus.基準項目名, str条件番号, str基準項目名, Me.dic設定, "")
                If Not String.IsNullOrWhiteSpace(str基準項目名) Then sp_CsvPlus.判定式 = str基準項目名 '固定値とする。
                ' str基準項目名Old is updated only when the path differs. For example, A, A, A becomes
                ' A, "", "" rather than alternating.
                If str基準項目名Old = sp_CsvPlus.基準項目名パス Then
                    sp_CsvPlus.基準項目名パス = ""
                Else
                    str基準項目名Old = sp_CsvPlus.基準項目名パス
                End If
            Next
            ' Rebinding happens after the loop, so the grid shows the blanked paths and the
            ' overwritten 判定式 values.
            Me.GcSpreadGrid_CsvPlus.ItemsSource = _lstSP_CsvPlus

            If strName = "Button_ソート表示順" Then
                '表示順を更新
                For iii As Integer = 0 To Me.GcSpreadGrid_CsvPlus.RowCount - 1
                    ' Rows are renumbered 10, 20, 30 and so on; for example, three rows get 10,
                    ' 20, 30. This leaves room for in-between values. The List順 sort leaves 表示順 as
                    ' it was.
                    Me.GcSpreadGrid_CsvPlus.Cells(iii, "表示順").Value = CDec((iii + 1) * 10)
                Next
            End If

        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Pairs with EditElementShowing. The combo's selected item is written into the cell, then the
    ''' handler added there is removed, so each edit session holds a single subscription.
    ''' </summary>
    Private Sub GcSpreadGrid_CsvPlus_CellEditEnding(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndingEventArgs)
        Dim activeRow As Integer = Me.GcSpreadGrid_CsvPlus.ActiveRowIndex
        Dim activeColumn As Integer = Me.GcSpreadGrid_CsvPlus.ActiveColumnIndex

        Dim eCombo As GrapeCity.Windows.SpreadGrid.Editors.GcComboBox = Nothing

        If TypeOf Me.GcSpreadGrid_CsvPlus(activeRow, activeColumn).InheritedCellType Is GrapeCity.Windows.SpreadGrid.ComboBoxCellType Then
            eCombo = TryCast(Me.GcSpreadGrid_CsvPlus.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If eCombo IsNot Nothing Then
                Me.GcSpreadGrid_CsvPlus(activeRow, activeColumn).Value = eCombo.SelectedItem
                RemoveHandler eCombo.SelectionChanged, AddressOf comboEdit_SelectionChanged
            End If
        End If


    End Sub

    ''' <summary>
    ''' Subscribes only when the active cell's inherited type is a combo and the editor really is a
    ''' GcComboBox.
    ''' </summary>
    Private Sub GcSpreadGrid_CsvPlus_EditElementShowing(sender As Object, e As GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)
        Dim activeRow As Integer = Me.GcSpreadGrid_CsvPlus.ActiveRowIndex
        Dim activeColumn As Integer = Me.GcSpreadGrid_CsvPlus.ActiveColumnIndex

        Dim eCombo As GrapeCity.Windows.SpreadGrid.Editors.GcComboBox = Nothing

        If TypeOf Me.GcSpreadGrid_CsvPlus(activeRow, activeColumn).InheritedCellType Is GrapeCity.Windows.SpreadGrid.ComboBoxCellType Then
            eCombo = TryCast(Me.GcSpreadGrid_CsvPlus.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If eCombo IsNot Nothing Then
                AddHandler eCombo.SelectionChanged, AddressOf comboEdit_SelectionChanged
            End If
        End If

    End Sub

    Private Sub Button_行挿入_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub GcSpreadGrid_CsvPlus_RowCollectionChanged(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)
        Try
            Dim strColumnName As String = Me.GcSpreadGrid_CsvPlus.Columns(0).Name
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    Private Sub 一覧定義編集()
        Try
            ' The kubun dropdown is closed before any child dialog opens.
            Me.ComboBox_spKubun.IsDropDownOpen = False
            ' The two header checks are independent; the active column decides which dialog, if
            ' either, opens.
            With Me.GcSpreadGrid_CsvPlus
                If .ActiveColumn.Header = "一覧定義" Then
                    ' The dialog receives the cell's current definition name and the full
                    ' definition string.
                    Dim Wind_一覧定義 As New View_Hosyu_kisoItiran With {
                                .lstKensakuTaisyoMeisai = _lstKensakuTaisyoMeisai, '検索画面からコピー
                                .str一覧定義名 = Me.GcSpreadGrid_CsvPlus.ActiveCell.Value,
                                .dic設定 = Me.dic設定,
                                .str一覧定義_全 = _str一覧定義_全
                            }
                    Wind_一覧定義.ShowDialog()
                    ' Only on OK is the chosen name written back to the cell and the updated full
                    ' string adopted.
                    If Wind_一覧定義.DialogResult = True Then
                        .ActiveCell.Value = Wind_一覧定義.str一覧定義名
                        _str一覧定義_全 = Wind_一覧定義.str一覧定義_全
                    End If
                End If
            End With
            With Me.GcSpreadGrid_CsvPlus
                If .ActiveColumn.Header = "一覧定義_選択列" Then
                    Dim Wind_一覧定義選択列 As New View_Hosyu_kisoItiran With {
                                .lstKensakuTaisyoMeisai = _lstKensakuTaisyoMeisai, '検索画面からコピー
                                .dic設定 = Me.dic設定,
                            .str一覧定義_全 = _str一覧定義_全
                            }
                    If Split(.ActiveCell.Value, "=").Count = 2 Then
                        Dim str列名 As String = Split(.ActiveCell.Value, "=")(1)
                        Dim str値 As String = Split(.ActiveCell.Value, "=")(0)
                    End If
                    Wind_一覧定義選択列.str一覧定義名 = .ActiveCell.Value
                    Wind_一覧定義選択列.ShowDialog()
                    ' On OK only the full string is kept and the selection combo refilled from it;
                    ' the cell value is not changed here.
                    If Wind_一覧定義選択列.DialogResult = True Then
                        _str一覧定義_全 = Wind_一覧定義選択列.str一覧定義_全
                        ComboBox_一覧定義選択_準備(_str一覧定義_全)
                    End If
                End If
            End With
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub TextBox_コード_一覧定義_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            ' A column with no name means nothing is being edited, so no update runs.
            If IsNothing(Me.GcSpreadGrid_CsvPlus.ActiveColumn.Name) Then
                Exit Sub
            End If
            ' While this flag is set, programmatic text changes are ignored, so filling the boxes
            ' does not trigger 一覧定義_SS更新.
            If Me._blnTextBox_コード_一覧定義_TextChangedF Then
                '単価地区の変更などでのテキストボックスの変更
                Exit Sub
            End If
            Dim str変更値 As String
            str変更値 = e.Source.text
            ' The sender's control name picks which kubun combo and title box are passed along
            ' with the code text.
            If sender.name = "TextBox_コード_一覧定義_旧" Then
                一覧定義_SS更新(Me.ComboBox_spKubun_旧.Text, Me.GcSpreadGrid_コード_一覧定義, Me.TextBox_コード_一覧定義_旧.Text, Me.TextBox_タイトル名_旧.Text)
            ElseIf sender.name = "TextBox_コード_一覧定義" Then
                一覧定義_SS更新(Me.ComboBox_spKubun.Text, Me.GcSpreadGrid_コード_一覧定義, Me.TextBox_コード_一覧定義_旧.Text, Me.TextBox_タイトル名.Text)
            Else
                ' An unrecognised sender only shows a message; no update runs.
                MessageBox.Show("コントロール名が正しくありません。→" & sender.name)
            End If
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub TextBox_タイトル名_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            If IsNothing(Me.GcSpreadGrid_CsvPlus.ActiveColumn.Name) Then
                Exit Sub
            End If
            If Me._blnTextBox_コード_一覧定義_TextChangedF Then
                '単価地区の変更などでのテキストボックスの変更
                Exit Sub
            End If
            Dim str変更値 As String
            str変更値 = e.Source.text
            ' Both branches pass the current kubun, the code text and the edited value as the
            ' title.
            If sender.name = "TextBox_タイトル名" Then
                一覧定義_SS更新(Me.ComboBox_spKubun.Text, Me.GcSpreadGrid_コード_一覧定義, Me.TextBox_コード_一覧定義_旧.Text, str変更値)
            ElseIf sender.name = "TextBox_タイトル名_旧" Then
                一覧定義_SS更新(Me.ComboBox_spKubun.Text, Me.GcSpreadGrid_コード_一覧定義, Me.TextBox_コード_一覧定義_旧.Text, str変更値)
            Else
                MessageBox.Show("コントロール名が不正です。→" & sender.name)
            End If
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
