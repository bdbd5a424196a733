' Saves the print screen's state when it is closed and handles the events of the code-reassignment
' grids. RibbonButtonSyuryo_Sub writes the edited cover, settings and code-reassignment
' dictionaries back into their datasets. It then hands each dataset to its DataManager in a fixed
' order and moves the progress bar from 5% to 95%. Update_ProgressChanged maps a child operation's
' 0–100 progress into the band set by 初期値パーセント and 増やしたいパーセント. The grid handlers share the
' _intCodeTukekae* flags so that events raised by their own grid changes return early instead of
' recursing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.Model.Global_Variable

Partial Public Class H2_Insatu

    ''' <summary>
    ''' Returns True only when the dataset written in the project-data step had pending changes, and
    ''' False on failure. Most individual save failures are shown or logged and the sequence
    ''' continues, so one failed table does not stop the later ones.
    ''' </summary>
    Private Function RibbonButtonSyuryo_Sub(strMode As String) As Boolean
        Dim dicHiroshimaUtiwake設定値 As Dictionary(Of String, Object)
        Dim booSekkeisyoUpdate As Boolean = True
        Try
            Me.Cursor = Cursors.Wait
            TextBlock_ProgressEscText.Text = "終了処理中です．．．．"
            StackPanel_progress.Visibility = Visibility.Visible
            Dim dataManagerHyoujyun As DataManager_Hyoujyun
            Dim dataManeger_User As DataManager_User

            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":5%")
            Progress_Change(5, "5%")
            ' An empty mode pushes the on-screen edits into the dictionaries and datasets before
            ' anything is saved; any other mode skips straight to saving what is already held in
            ' memory.
            If strMode = "" Then
                '元に戻す確認でＮｏを選択した場合
                'チェックされているタブコントロールがあれば更新する
                Dim tbcntl As New TabItem
                ' Only indexes 1 to 10 are treated as cover tabs; the index is turned into a
                ' "D2"-formatted suffix to find the matching TabItem_ element by name.
                If (TabControl1.SelectedIndex > 0 And TabControl1.SelectedIndex < 11) Then
                    Dim 連番 As String = New SkClasses.Common.SkStringMath.SkStringMath().StrSuti("D2", TabControl1.SelectedIndex)
                    If _H2_Insatu_ViewModel1.Hyoshi_Update(_dic設定値, _dic基本項目, _dic追加項目, TabControl1, TabControl1.FindName("TabItem_" & 連番), _lstTemplateProperty) = False Then
                        MessageBox.Show("表紙タブの更新に失敗しました")
                    End If
                ElseIf _intHiroshimaHyoshiEditF = 1 Then
                    If _H2_Insatu_ViewModel1.Hyoshi_Update(_dic設定値, _dic基本項目, _dic追加項目, _H2_InsatuSttei_UC1_Hiroshima) = False Then
                        MessageBox.Show("表紙の更新に失敗しました")
                    End If
                End If


                Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":10%")
                Progress_Change(10, "10%")
                ' Must follow the cover update so the basic items written into the datasets
                ' include the cover edits just made.
                If _H2_Insatu_ViewModel1.SekkeisyoKihonkoumoku_Update(_dic設定値, _dic基本項目, _dic追加項目, _dic定数, _dsSekkeisyo, _dsSagyo, Global_Variable.Sekkeisyo_Data) = False Then
                    MessageBox.Show("dic設定値の基本情報T030への更新に失敗しました")
                End If
            End If
            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":15%")
            Progress_Change(15, "15%")

            初期値パーセント = 15
            増やしたいパーセント = 33

            ' Both keys are indexed directly in the call below, so the ContainsKey checks keep a
            ' missing key from throwing. The handler added here reports Save_Sekeisyo progress
            ' into the 15–48% band.
            If _strSyuryoF = "" AndAlso (_dic定数.ContainsKey("基準枠") And _dic定数.ContainsKey("基準積算")) Then
                AddHandler _H2_Insatu_ViewModel1.Update_ProgressChanged, AddressOf Update_ProgressChanged
                If _H2_Insatu_ViewModel1.Save_Sekeisyo(_intSekisanNo, _dic定数("基準枠"), _dic定数("基準積算"), _dsSekkeisyo, _dsSagyo, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo) = False Then
                    MessageBox.Show("設計書データのT040への更新に失敗しました⇒" & _intSekeisyoNo)
                End If

            End If

            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":48%")
            Progress_Change(48, "48%")


            'コード付替並べ替え  gcSSDataを操作すると、GcSSCodeTukekaePatern.RowCollectionChangedが発生
            If GcSSCodeTukekaePatern.Columns(0).Header IsNot Nothing Then
                ' Both grids commit pending cell edits first so that the dictionary comparison and
                ' the reorder see the values being typed.
                GcSSCodeTukekaePatern.CommitCellEdit(True)
                GcSSCodeTukekaeTeigi.CommitCellEdit(True)
                ' Reapplies and reorders only when the reassignment dictionary differs from its
                ' original copy, which avoids a write when nothing was changed.
                If New SkClasses.Common.Dictionary().DicCompare(_dicコード付替, _dicコード付替org) = False Then
                    If _strOldPatternID <> "" Then
                        'コード付替えを帳票パターンに適用
                        Call New H2_Insatu_ViewModelCodeTukekae().CodeTukekaeUpdate(_dicコード付替, GcSSCodeTukekaePatern, GcSSCodeTukekaeTeigi, _strOldPatternID, "パターンID", CheckBox_CodeTukekae_Syanai.IsChecked)
                    End If
                    If _H2_Insatu_ViewModel1.dicHyojijyunUpdate(_dicコード付替, "パターンID", GcSSCodeTukekaePatern) = False Then
                        MessageBox.Show("dicコード付替の並べ替えに失敗しました。")
                    End If
                End If
            End If

            ' Only when the flag equals 8 is dicHiroshimaUtiwake設定値 assigned; otherwise it is
            ' still Nothing when passed to DicPrmSave below. The four sections are copied into
            ' _dsGakusyu under the key given as the last argument.
            If _intSakuseiHiroshimaF = 8 Then
                dicHiroshimaUtiwake設定値 = _HirosimaUtiwakeData.Get広島内訳書Dic()
                _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.下請負人情報, "下請負人情報")
                _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.元請負人建設業許可番号, "建設業許可番号")
                _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.出力会社名代表者名, "出力会社名代表者名")
                _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.Get設定値("入札者の出力設定"), "入札者の出力設定")
            End If
            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":49%")
            Progress_Change(49, "49%")


            If strMode = "" Then
                ' Saves the report, reassignment and settings dictionaries under the "印刷" key,
                ' with _intSekisanNo(0) as the single estimate number.
                If _H2_Insatu_ViewModel1.DicPrmSave("印刷", _dic帳票, _dicコード付替, _dic設定値, _dic定数, dicHiroshimaUtiwake設定値, _intSekeisyoNo, _intSekisanNo(0), _dsSekkeisyo, _dsSagyo, _dsHyoujyun, _dsUser, Sekkeisyo_Data) = False Then
                    MessageBox.Show("dic帳票 dicコード付替 dic設定値の保存に失敗しました")
                End If

                Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":①")
                Dim DataManager_Gakusyu As New DataManager_Gakusyu(CS_Gakusyu)
                '環境に項目が無ければ追加　画面から初期値へ
                If _Innsatu_ViewModel.Update_T330_表示幅(_dsGakusyu, _dic定数) = False Then
                    MessageBox.Show("環境設定の更新に失敗しました")
                End If
                Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":②")
                Try
                    If DataManager_Gakusyu.T330_Update(_dsGakusyu) = False Then
                        MessageBox.Show("環境設定の更新に失敗しました")
                    End If
                Catch ex As Exception
                    MessageBox.Show("環境設定の更新に失敗しました" & ex.Message)

                End Try

            End If

            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":50%")
            Progress_Change(50, "50%")

            初期値パーセント = 50
            増やしたいパーセント = 40

            Dim dataManagerSagyo As DataManager_Sagyo
            Dim dataManagerSekisan As DataManager_Sekkeisyo
            Dim booSekkeisyoUpdate2 As Boolean = False 'プロジェクトファイルの設定_dsSekkeisyoに変更があるかの判定
            ' Sekkeisyo_Data chooses the store: False writes _dsSagyo through the U030/U040
            ' methods, and True writes _dsSekkeisyo through T030/T040. GetChanges is checked
            ' before the update because a successful update may leave no pending changes to
            ' detect.
            If Sekkeisyo_Data = False Then
                If _dsSagyo.GetChanges IsNot Nothing Then
                    booSekkeisyoUpdate2 = True
                End If
                dataManagerSagyo = New DataManager_Sagyo(CS_Sagyo)
                AddHandler dataManagerSagyo.Update_ProgressChanged, AddressOf Update_ProgressChanged
                Try
                    ' The title table is written before the detail table in both branches.
                    If dataManagerSagyo.U030_Update(_dsSagyo) = False Then
                        MessageBox.Show("設計書表題の更新に失敗しました　①")
                    End If
                Catch ex As Exception
                    myEventlog.WriteEntry("設計書表題の更新に失敗しました　②" & ex.Message, _
                                 EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append("設計書表題の更新に失敗しました　②" & ex.Message, _
                             EventLogEntryType.Warning, 1)
                End Try
                Try
                    If dataManagerSagyo.U040_Update_A001_A004_A015_M900(_dsSagyo) = False Then
                        MessageBox.Show("設計書明細の更新に失敗しました　①")
                    End If
                Catch ex As Exception
                    myEventlog.WriteEntry("設計書明細の更新に失敗しました　②" & ex.Message, _
                                 EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append("設計書明細の更新に失敗しました　②" & ex.Message, _
                             EventLogEntryType.Warning, 1)
                End Try

            ElseIf Sekkeisyo_Data = booSekkeisyoUpdate Then
                If _dsSekkeisyo.GetChanges IsNot Nothing Then
                    booSekkeisyoUpdate2 = True
                End If

                dataManagerSekisan = New DataManager_Sekkeisyo(CS_Sekkeisyo)
                AddHandler dataManagerSekisan.Update_ProgressChanged, AddressOf Update_ProgressChanged
                Try
                    If dataManagerSekisan.T030_Update(_dsSekkeisyo) = False Then
                        MessageBox.Show("設計書表題の更新に失敗しました　③")
                    End If
                Catch ex As Exception
                    myEventlog.WriteEntry("設計書表題の更新に失敗しました　④" & ex.Message, _
                                 EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append("設計書表題の更新に失敗しました　④" & ex.Message, _
                             EventLogEntryType.Warning, 1)
                End Try
                Try
                    If dataManagerSekisan.T040_Update_A001_A004_A015_M900(_dsSekkeisyo) = False Then
                        MessageBox.Show("設計書明細の更新に失敗しました　③")
                    End If
                Catch ex As Exception
                    myEventlog.WriteEntry("設計書明細の更新に失敗しました　④" & ex.Message, _
                                 EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append("設計書明細の更新に失敗しました　④" & ex.Message, _
                                 EventLogEntryType.Warning, 1)
                End Try

            End If
            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":90%")
            Progress_Change(90, "90%")

            dataManagerHyoujyun = New DataManager_Hyoujyun(CS_Hyoujyun)
            ' The standard pattern and report tables are written only in program mode 1; the user
            ' tables below are written in every mode.
            If Program_Mode = 1 Then
                Try
                    If dataManagerHyoujyun.T180_Update(_dsHyoujyun) = False Then
                        MessageBox.Show("標準パターンの更新に失敗しました")
                    End If
                Catch ex As Exception
                    MessageBox.Show("標準パターンの更新に失敗しました" & ex.Message)
                End Try

                Try
                    If dataManagerHyoujyun.T182_Update(_dsHyoujyun) = False Then
                        MessageBox.Show("標準帳票の更新に失敗しました")
                    End If
                Catch ex As Exception
                    MessageBox.Show("標準帳票の更新に失敗しました" & ex.Message)
                End Try
            End If

            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":95%")
            'ユーザ帳票情報
            dataManeger_User = New DataManager_User(CS_User)
            Progress_Change(95, "95%")
            Try
                If dataManeger_User.T280_Update(_dsUser) = False Then
                    MessageBox.Show("ユーザーパターンの更新に失敗しました")
                End If
            Catch ex As Exception
                myEventlog.WriteEntry("ユーザーパターンの更新に失敗しました" & ex.Message, _
                             EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append("ユーザーパターンの更新に失敗しました" & ex.Message, _
                             EventLogEntryType.Warning, 1)
            End Try
            Try
                If dataManeger_User.T282_Update(_dsUser) = False Then
                    MessageBox.Show("ユーザー帳票の更新に失敗しました")
                End If
            Catch ex As Exception
                myEventlog.WriteEntry("ユーザー帳票の更新に失敗しました" & ex.Message, _
                         EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append("ユーザー帳票の更新に失敗しました" & ex.Message, _
                         EventLogEntryType.Warning, 1)
            End Try

            ' Reports whether the project data had changes, not whether the later saves succeeded.
            Return booSekkeisyoUpdate2
        Catch ex As Exception
            ''エラーログ書き込み処理
            myEventlog.WriteEntry(ex.Message, _
                       EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, _
                         EventLogEntryType.Warning, 1)
            ' Stores the failure text under "innsaturesult" so the caller can read why shutdown
            ' failed. It overwrites an existing entry because calling Add on an existing key would
            ' throw.
            If _dic定数.ContainsKey("innsaturesult") Then
                _dic定数("innsaturesult") = "終了処理に失敗しました。" & ex.Message
            Else
                _dic定数.Add("innsaturesult", "終了処理に失敗しました。" & ex.Message)
            End If

            Return False
        Finally
            ' Runs on both the success and failure paths and writes an end marker together with
            ' the process memory working set.
            If myFilelog IsNot Nothing Then
                myFilelog.AppendWithMemoryWorkingSet64("[印刷終了]", EventLogEntryType.Information, 110)
            End If

        End Try

    End Function
    ''' <summary>
    ''' Converts a child operation's 0–100 progress into an overall percentage within the current
    ''' band. Example: with a start of 15 and a span of 33, 進捗 = 50 gives 15 + 0.33 × 50 = 31.5,
    ''' which assignment to Integer rounds to even, giving 32. 進捗 = 100 gives 48, matching the next
    ''' fixed step.
    ''' </summary>
    Private Sub Update_ProgressChanged(ByVal 進捗 As Integer)
        Dim _パーセント As Integer = 初期値パーセント + ((増やしたいパーセント / 100) * 進捗)
        Progress_Change(_パーセント, _パーセント & "%")
    End Sub
    ''' <summary>
    ''' Recalculates and reapplies the code reassignment when a definition cell is edited, unless a
    ''' flagged operation is already changing the grids.
    ''' </summary>
    Private Sub GcSSCodeTukekaeTeigi_Check(sender As Object, e As RoutedEventArgs)
        If _intCodeTukekaeF = 1 Then
            Return
        End If
        If _intCodeTukekae_H2SelectionChangeF = 1 Then
            Exit Sub
        End If
        If _intCodeTukekae_SelectionChangeF = 1 Then
            Exit Sub
        End If
        Dim _ImportCodeTukekae As New H2_Insatu_ViewModelCodeTukekae()

        Dim dataGrid As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
        dataGrid = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)

        Dim _ViewModelCodeTukekae As New H2_Insatu_ViewModelCodeTukekae

        ' VB's And binds tighter than Or, so this means column 4 in either row 3 or row 6. The
        ' cells in row 4, columns 3 to 6, are then passed on to set the level priority.
        If dataGrid.ActiveColumnIndex = 4 And dataGrid.ActiveRowIndex = 3 Or dataGrid.ActiveColumnIndex = 4 And dataGrid.ActiveRowIndex = 6 Then
            _ViewModelCodeTukekae.GcSSCodeTukekae_LevelYusen(dataGrid, dataGrid.Item(4, 4).Value, dataGrid.Item(5, 4).Value, dataGrid.Item(6, 4).Value, dataGrid.Item(3, 4).Value)
            Call _ImportCodeTukekae.明細種別_明細種類_設定_表示(dataGrid, _lstT400)

        End If
        ' Runs whichever cell was edited, so the pattern grid is committed and the reassignment is
        ' reapplied to the current pattern on every check.
        GcSSCodeTukekaePatern.CommitCellEdit(True)
        If _strOldPatternID <> "" Then
            'コード付替えを帳票パターンに適用
            Call _ImportCodeTukekae.CodeTukekaeUpdate(_dicコード付替, GcSSCodeTukekaePatern, GcSSCodeTukekaeTeigi, _strOldPatternID, "パターンID", CheckBox_CodeTukekae_Syanai.IsChecked)
        End If
    End Sub
    ''' <summary>
    ''' Loads the reassignment definition of the newly selected pattern row into the screen and
    ''' records its ID in the report's definition string.
    ''' </summary>
    Private Sub GcSSCodeTukekaePatern_SelectionChanged(sender As Object, e As EventArgs)
        Try
            Dim gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            gcss = sender
            If _intCopyF = 1 Then
                Exit Sub
            End If
            ' Each flag marks an operation (copy, sort, selection or row change) that alters this
            ' grid itself; returning here keeps those programmatic changes from triggering a
            ' reload.
            If _intCodeTukekae_SortF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_H2SelectionChangeF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekaeF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_SelectionChangeF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_RowCollectionChangeF = 1 Then
                Exit Sub
            End If


            ' Skips when there is no active row or when the row count is exactly 100.
            If gcss.ActiveRowIndex < 0 Or gcss.RowCount = 100 Then
                Exit Sub
            End If
            ' Skips a reload when the focused grid already shows the selected pattern.
            If _strOldPatternID = gcss(gcss.ActiveRowIndex, "パターンID").Value And gcss.IsFocused Then
                Exit Sub
            End If
            ' Setting the flag and disabling the window blocks re-entry and user input while the
            ' screens are rebuilt.
            _intCodeTukekae_SelectionChangeF = 1
            Me.IsEnabled = False
            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "GcSSCodeTukekaePatern_SelectionChanged開始")
            If gcss.RowCount > 1 Then
                ' Removes a blank trailing row that is not the grid's new-row slot. A failed
                ' removal is ignored so the selection change still goes ahead.
                If gcss(gcss.RowCount - 2, "パターンID").Value = "" And gcss.RowCount - 2 <> gcss.NewRowIndex Then
                    Try
                        gcss.Rows.Remove(gcss.RowCount - 2, 1)
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' With no report for the current pattern ID, the window is re-enabled and the flag is
            ' cleared before returning; otherwise both would stay locked.
            If _dic帳票.ContainsKey(_パターンID) Then
                Dim dataString As New SkClasses.Common.SkStringMath.SkStringData
                Call New H2_Insatu_ViewModelCodeTukekae().GcSSCodeTukekaePaternSelectionChanged(_dic帳票(_パターンID), TextBlock_ChyohyoPatern, _
                                                                TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPaternMei, TextBlock_ChyohyoPaternBiko, _
                                                                _dicコード付替, _コード付替パターンID, GcSSCodeTukekaePatern, GcSSCodeTukekaeTeigi, _
                                                                h2select_CodeTukekaePatern, _strOldPatternID, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, TabControl1, _
                                                                TabItemCodeTukekae, _dic定数, False, _lstT400)

                ' The reassignment pattern chosen in the selector becomes the current ID. It is
                ' then written as the "コード付替パターンID=" entry of the report's 定義情報 string.
                Dim PrmSet As Row_Select_Base = h2select_CodeTukekaePatern.SelectedItem
                If PrmSet IsNot Nothing Then
                    _コード付替パターンID = PrmSet.ID
                End If
                _dic帳票(_パターンID)("定義情報") = dataString.PrmSet(_dic帳票(_パターンID)("定義情報"), "コード付替パターンID=" & _コード付替パターンID)

                ' 非同期処理
                Dispatcher.BeginInvoke(New Action(Sub()
                                                      Me.IsEnabled = True
                                                      Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "_コード付替パターンID" & _コード付替パターンID & "GcSSCodeTukekaePatern_SelectionChanged終了")
                                                      _intCodeTukekae_SelectionChangeF = 0
                                                  End Sub), System.Windows.Threading.DispatcherPriority.ApplicationIdle)

                ' Refreshes the selector's list from the updated dictionary after the reassignment
                ' has been loaded.
                Call _H2_Insatu_ViewModel1.Select_View_ComboBox_listSet(h2select_CodeTukekaePatern, _dicコード付替)

            Else
                Me.IsEnabled = True
                _intCodeTukekae_SelectionChangeF = 0
                Exit Sub
            End If

        Catch ex As Exception
            ' Clears the lock state before reporting the error so the window does not stay
            ' disabled.
            Me.IsEnabled = True
            _intCodeTukekae_SelectionChangeF = 0
            ''エラーログ書き込み処理
            myEventlog.WriteEntry(ex.Message, _
                      EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, _
                         EventLogEntryType.Warning, 1)
            MessageBox.Show("GcSSCodeTukekaePatern_SelectionChanged に失敗しました")
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the reassignment dictionary to match the grid's row order whenever rows are added,
    ''' removed or moved by the user.
    ''' </summary>
    Private Sub GcSSCodeTukekaePatern_RowCollectionChanged(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)
        Try
            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "GcSSCodeTukekaePatern_RowCollectionChanged開始")

            Dim gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            gcss = sender
            If _intCopyF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekaeF = 1 Then
                Exit Sub
            End If

            If _intCodeTukekae_SortF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_H2SelectionChangeF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_SelectionChangeF = 1 Then
                Exit Sub
            End If
            If _intCodeTukekae_RowCollectionChangeF = 1 Then
                Exit Sub
            End If
            ' Returns early while the grid has no column header, which is the same test used for
            ' an empty grid during shutdown.
            If gcss.Columns(0).Header Is Nothing Then
                Exit Sub
            End If
            ' AndAlso keeps a negative active-row index from being used to read a cell.
            If gcss.ActiveRowIndex > -1 AndAlso (_strOldPatternID = gcss(gcss.ActiveRowIndex, "パターンID").Value And gcss.IsFocused) Then
                Exit Sub
            End If

            ' Reordering changes the grid and can raise this event again; the flag makes that
            ' nested call return early.
            _intCodeTukekae_RowCollectionChangeF = 1
            If _H2_Insatu_ViewModel1.dicHyojijyunUpdate(_dicコード付替, "パターンID", gcss) = False Then
                MessageBox.Show("dicコード付替の並べ替えに失敗しました。")
            End If
            _intCodeTukekae_RowCollectionChangeF = 0

            Trace.WriteLine(System.DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "GcSSCodeTukekaePatern_RowCollectionChanged終了")

        Catch ex As Exception
            ''エラーログ書き込み処理
            myEventlog.WriteEntry(ex.Message, _
                      EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, _
                         EventLogEntryType.Warning, 1)
            MessageBox.Show("GcSSCodeTukekaePatern_RowCollectionChanged に失敗しました")
        End Try
    End Sub

End Class
