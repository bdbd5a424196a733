' Sets up the alternate modes of the condition-maintenance window and keeps its correction
' settings in step. A definition string is parsed into per-pattern dictionaries for the
' list-definition combo. The window can be switched into a compact definition-selection layout, or
' into a condition-editing mode where the CSV grid is bound and each row gets a reference-item
' dropdown and a hierarchy path. The check box and text box handlers share the _bln編集F flag as a
' reentrancy guard and all end in set_補正_TextBox, after the compaction-density pair and the
' thickness pair are made mutually exclusive. Every method catches its exceptions and writes the
' message to both the event log and the file log.
Imports H2.Tankahyo
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Markup
Imports SkClasses.Common
Imports System.Windows.Forms
Imports H2Classes.Model.tp管理
Imports H2Classes.ViewModel
Imports DORVEVIA.Select
Imports H2Classes.Model.tp基本_
Imports DORVEVIA.Sekisan


    Partial Public Class View_Hosyu_Jyoken
        Inherits System.Windows.Window
        Implements System.IDisposable

        ''' <summary>
        ''' Returns True when parsing finishes, even when the combo is left untouched, and returns
        ''' False only after an exception is logged, so the caller cannot tell from the result
        ''' whether the combo was populated.
        ''' </summary>
        Private Function ComboBox_一覧定義選択_準備(str一覧定義_全 As String) As Boolean
            Try
                Dim vm_基礎 = New ViewModel_Hosyu_kisoItiran

                ' A fixed header block is placed before the input and the whole string is split on
                ' "[定義]", so the array is never empty and the header block is processed as the
                ' first entry.
                Dim arr一覧定義 As String() = Split("一覧定義表題=分類１=削除;分類２=削除[定義]" & str一覧定義_全, "[定義]")
                If arr一覧定義.Length = 0 Then Return True

                Dim dic一覧定義 As New Dictionary(Of String, Object)
                Dim intNo = 0
                For Each str一覧定義 In arr一覧定義
                    ' Empty or whitespace-only pieces, such as those left by two adjacent "[定義]"
                    ' markers or by a trailing one, add no entry.
                    If String.IsNullOrWhiteSpace(str一覧定義) Then Continue For

                    ' Only the title part of each block, taken by PrmGet with vbCrLf as the third
                    ' argument, is searched for the name and the three classifications below.
                    Dim str一覧定義_表題 As String = PrmGet(str一覧定義, "一覧定義表題", vbCrLf)
                    Dim dic As New Dictionary(Of String, Object)
                    ' Every pattern dictionary has the same five keys, with 表示 always the string
                    ' "True", and the outer dictionary is keyed by pattern name for
                    ' Select_ViewModel_CyouhyouPattern.
                    dic.Add("表示", "True")
                    dic.Add("パターン名", PrmGet(str一覧定義_表題, "一覧定義名"))
                    dic.Add("分類1", PrmGet(str一覧定義_表題, "分類１"))
                    dic.Add("分類2", PrmGet(str一覧定義_表題, "分類２"))
                    dic.Add("分類3", PrmGet(str一覧定義_表題, "分類３"))
                    ' Dictionary.Add throws on a repeated 一覧定義名, so two blocks with the same name
                    ' send control to the Catch and the method returns False without touching the
                    ' combo.
                    dic一覧定義.Add(PrmGet(str一覧定義_表題, "一覧定義名"), dic)
                    intNo += 1
                Next

                ' The combo's view model is replaced only when ProKubu is 13 or more and at least
                ' one pattern was parsed; below 13 the parsed dictionary is dropped and the method
                ' still returns True.
                If Global_Protect.ProKubu >= 13 Then
                    If dic一覧定義 IsNot Nothing AndAlso dic一覧定義.Count > 0 Then
                        Me.ComboBox_一覧定義選択.ViewModel = New H2.Select.Select_ViewModel_CyouhyouPattern(dic一覧定義)
                        Me.ComboBox_一覧定義選択.getItemsSource()
                    End If
                End If
                Return True
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' 一覧定義選択
        ''' </summary>
        Private Sub 一覧定義選択()
            Try
                Dim vm_基礎 = New ViewModel_Hosyu_kisoItiran

                ' Fixes the window at 600 by 300 and collapses the first two grid rows to zero
                ' height, leaving only the result area with the selection panel and its OK/Cancel
                ' buttons.
                Me.Width = 600
                Me.Height = 300
                RowDefinition_0.Height = New GridLength(0)
                RowDefinition_1.Height = New GridLength(0)
                Me.Title = "一覧定義選択"
                WrapPanel_パラメータ.Visibility = Windows.Visibility.Collapsed
                Grid_検索結果.Visibility = Windows.Visibility.Visible
                StackPanel_一覧定義選択.Visibility = Windows.Visibility.Visible
                ExDataGrid_検索結果.Visibility = Windows.Visibility.Visible
                TextBlock_編集.Visibility = Windows.Visibility.Collapsed
                Button_OK_定義選択.Visibility = Windows.Visibility.Visible
                Button_Cancel_定義選択.Visibility = Windows.Visibility.Visible
                ' Hidden rather than Collapsed keeps the edit/create button's layout space, so
                ' neighbouring controls do not move when it is shown again.
                Button_定義編集_作成.Visibility = Windows.Visibility.Hidden

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
                ' Here a failure is also reported in a message box, so the user sees that the
                ' layout change did not complete.
                System.Windows.MessageBox.Show("一覧定義選択 に失敗しました")
            End Try
        End Sub
        ''' <summary>
        ''' 追加条件編集を行う
        ''' </summary>
        Private Sub 追加条件編集()
            Try
                ' Hides the OK/Cancel pair that 一覧定義選択 shows, as this editing mode does not use
                ' them.
                Button_OK_定義選択.Visibility = Windows.Visibility.Collapsed
                Button_Cancel_定義選択.Visibility = Windows.Visibility.Collapsed

                Dim vm_保守 = New ViewModel_Hosyu_Jyoken

                ' These two values carry the last condition number seen and its item list from one
                ' row to the next, so the list is rebuilt only when the number changes.
                Dim OLD_条件番号 As String = ""
                Dim OLD_基準項目一覧 As String = ""

                Dim m As New Dictionary

                ' In a single-line If, every statement joined by colons after Then is conditional,
                ' so both header text blocks are set from the first row, trimmed, only when the
                ' list is not empty.
                GcSpreadGrid_CsvPlus.ItemsSource = _lstSP_CsvPlus : If Me._lstSP_CsvPlus.Count > 0 Then Me.TextBlock_単価表名.Text = Me._lstSP_CsvPlus.ElementAt(0).単価表名.Trim : Me.TextBlock_コード.Text = Me._lstSP_CsvPlus.ElementAt(0).単価表コード.Trim

                ' A leading "EH" is stripped only when the value is longer than two characters:
                ' "EH123" becomes "123", while "EH" alone stays "EH".
                Dim str適用基準単価 As String = m.ValueGet(_dic設定, "適用基準単価", "")
                If str適用基準単価.Length > 2 Then
                    If str適用基準単価.Substring(0, 2) = "EH" Then str適用基準単価 = str適用基準単価.Substring(2)
                End If
                str適用基準単価 = m.ValueGet(_dic設定, "適用基準単価", "")
                If str適用基準単価.Length > 2 Then
                    If str適用基準単価.Substring(0, 2) = "EH" Then str適用基準単価 = str適用基準単価.Substring(2)
                End If
                ' The display text gets full-width brackets: "EH123" ends as "［123］", and an empty
                ' or missing setting shows "［指定なし］".
                If String.IsNullOrWhiteSpace(str適用基準単価) Then
                    str適用基準単価 = "［指定なし］"
                Else
                    str適用基準単価 = "［" & str適用基準単価 & "］"
                End If

                TextBlock_基準地区名.Text = str適用基準単価

                Title = "施工パッケージ保守"

                For Each r In GcSpreadGrid_CsvPlus.Rows
                    ' A new ComboBoxCellType is made for each row so that each row's dropdown can
                    ' hold the item list of its own condition number.
                    Dim combo基準項目 = New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                    ' 基準項目名
                    If IsNumeric(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "条件番号").Value) Then
                        ' Only a numeric 条件番号 that differs from the previous one triggers
                        ' Make_Dic選択項目; rows with a non-numeric or repeated number reuse the list
                        ' built for an earlier row.
                        If GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "条件番号").Value <> OLD_条件番号 Then
                            OLD_条件番号 = GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "条件番号").Value
                            vm_保守.Make_Dic選択項目(OLD_条件番号, "基準項目名", _lstJyokenClass, OLD_基準項目一覧)
                        End If
                    End If
                    combo基準項目.AutoOpenDropDown = True
                    combo基準項目.IsEditable = True
                    ' The dropdown items are the CRLF-separated lines of OLD_基準項目一覧; before any
                    ' list is built, Split of an empty string gives one empty item.
                    combo基準項目.ItemsSource = Split(OLD_基準項目一覧, vbCrLf)
                    DirectCast(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名"), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = combo基準項目
                    ' A blank 基準項目名 is set to an empty string and given a white background, while
                    ' a filled one turns Azure, marking rows that already have a reference item.
                    If String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名").Value) Then
                        GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名").Value = ""
                        ' A blank row after the first takes the previous row's 条件番号, after its
                        ' dropdown list has already been chosen. With rows "2", blank, "2", the
                        ' blank row reuses the list for 2 and then stores 2, so the third row does
                        ' not rebuild it.
                        If r.Index > 0 Then
                            GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "条件番号").Value = GcSpreadGrid_CsvPlus.Cells.Item(r.Index - 1, "条件番号").Value
                        End If
                        DirectCast(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名"), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(Colors.White)
                    Else
                        DirectCast(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名"), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(Colors.Azure)
                        ' The path is computed only while the cell is empty, so rows that already
                        ' have a path keep it when this method runs again.
                        If String.IsNullOrWhiteSpace(GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名パス").Value) Then
                            ' Assigning the cell value to an Integer converts it implicitly, so a
                            ' non-numeric 条件番号 here raises an exception, which stops the whole
                            ' loop and shows the failure message.
                            Dim intNO As Integer = GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "条件番号").Value
                            Dim str基準項目名 As String = GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名").Value
                            Dim str判定式 As String = GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "判定式").Value
                            Dim str単価項目 As String = GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "一覧定義_選択列").Value
                            Dim strエラー As String = ""
                            ' get_条件階層 returns the path and reports problems through strエラー, using
                            ' the condition list, the setting dictionary and the row's selected
                            ' list column.
                            Dim str基準項目名パス As String = vm_保守.get_条件階層(_lstJyokenClass, intNO, str基準項目名, str判定式, strエラー, dic設定, str単価項目)
                            GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "基準項目名パス").Value = str基準項目名パス
                            ' Any error text overwrites the row's 判定式 cell, so the user sees the
                            ' problem in place of the expression that caused it.
                            If Not String.IsNullOrWhiteSpace(strエラー) Then
                                GcSpreadGrid_CsvPlus.Cells.Item(r.Index, "判定式").Value = strエラー
                            End If
                        End If
                    End If
                Next

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
                System.Windows.MessageBox.Show("追加条件編集 に失敗しました")
            End Try
        End Sub

        Private Sub CheckBox_締固め密度_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Every handler here shares _bln編集F: while one is running, clicks and text changes
                ' caused by its own IsChecked writes or by set_補正_TextBox return at once instead
                ' of running the refresh again.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                ' The fixed and variable compaction-density options cannot both be on. Yes
                ' unchecks the variable box and No reverts this box; either way set_補正_TextBox
                ' then refreshes the correction text. An indeterminate IsChecked counts as
                ' unchecked in this test.
                If CheckBox_締固め密度.IsChecked AndAlso CheckBox_変数_締固め密度.IsChecked Then
                    If System.Windows.MessageBox.Show("[変数_締固め密度]と[締固め密度]を同時に設定できません。" & vbCrLf & "[変数_締固め密度]を不使用にします。", Me.Title, MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        CheckBox_変数_締固め密度.IsChecked = False
                    Else
                        CheckBox_締固め密度.IsChecked = False
                    End If
                End If
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_変数_締固め密度_Click(sender As Object, e As RoutedEventArgs)
            Try
                If _bln編集F Then Exit Sub
                _bln編集F = True
                ' The same pairing seen from the variable box: Yes unchecks the fixed 締固め密度 box,
                ' and No unchecks the variable box that was just clicked.
                If CheckBox_締固め密度.IsChecked AndAlso CheckBox_変数_締固め密度.IsChecked Then
                    If System.Windows.MessageBox.Show("[変数_締固め密度]と[締固め密度]を同時に設定できません。" & vbCrLf & "[変数_締固め密度]を不使用にします。", Me.Title, MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        CheckBox_締固め密度.IsChecked = False
                    Else
                        CheckBox_変数_締固め密度.IsChecked = False
                    End If
                End If
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_厚み補正_Click(sender As Object, e As RoutedEventArgs)
            Try
                If _bln編集F Then Exit Sub
                _bln編集F = True
                ' Thickness correction follows the same pairing: Yes unchecks the variable box,
                ' and No reverts the fixed box that was just clicked.
                If CheckBox_厚み補正.IsChecked AndAlso CheckBox_変数_厚み補正.IsChecked Then
                    If System.Windows.MessageBox.Show("[変数_厚み補正]と[厚み補正]を同時に設定できません。" & vbCrLf & "[変数_厚み補正]を不使用にします。", Me.Title, MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        CheckBox_変数_厚み補正.IsChecked = False
                    Else
                        CheckBox_厚み補正.IsChecked = False
                    End If
                End If
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_変数_厚み補正_Click(sender As Object, e As RoutedEventArgs)
            Try
                If _bln編集F Then Exit Sub
                _bln編集F = True
                ' From the variable side, Yes unchecks the fixed 厚み補正 box, and No reverts the
                ' variable box that was just clicked.
                If CheckBox_厚み補正.IsChecked AndAlso CheckBox_変数_厚み補正.IsChecked Then
                    If System.Windows.MessageBox.Show("[変数_厚み補正]と[厚み補正]を同時に設定できません。" & vbCrLf & "[変数_厚み補正]を不使用にします。", Me.Title, MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        CheckBox_厚み補正.IsChecked = False
                    Else
                        CheckBox_変数_厚み補正.IsChecked = False
                    End If
                End If
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_散布量補正_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Spread-amount correction has no conflicting partner, so its handler only
                ' refreshes the correction text under the guard.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_乳剤補正_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Emulsion correction, like the other single options, only triggers a guarded
                ' refresh.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_全明細補正_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Whole-detail correction has no partner check; only the refresh runs.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_単価係数_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' The unit-price coefficient box only triggers a guarded refresh.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_削除_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Toggling deletion refreshes the correction text in the same guarded way as the
                ' other options.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_下限_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Each lower-bound and upper-bound box and its inclusive variant only triggers a
                ' refresh, with no check between the bounds in these handlers.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_下限_含_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' The inclusive lower-bound flag has its own handler but performs the same guarded
                ' refresh.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_上限_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' The upper-bound box follows the same guarded refresh.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_上限_含_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' The inclusive upper-bound flag is handled like its lower-bound counterpart.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub CheckBox_表示_Click(sender As Object, e As RoutedEventArgs)
            Try
                ' Toggling display only triggers the guarded refresh.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub TextBox_締固め密度_国_TextChanged(sender As Object, e As TextChangedEventArgs)
            Try
                ' TextChanged fires on each edit, so every keystroke refreshes the correction
                ' text; if set_補正_TextBox writes to this box, the flag makes the resulting event
                ' return at once.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub TextBox_締固め密度_都_TextChanged(sender As Object, e As TextChangedEventArgs)
            Try
                ' The prefecture compaction-density value is handled the same way as the national
                ' one above.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub TextBox_厚み補正_国_TextChanged(sender As Object, e As TextChangedEventArgs)
            Try
                ' The national thickness value also refreshes on each change under the same guard.
                If _bln編集F Then Exit Sub
                _bln編集F = True
                set_補正_TextBox()
                _bln編集F = False
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Sub

    End Class

