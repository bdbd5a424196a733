' Part of the print window: it handles what happens after an output is produced, and it keeps the
' form-pattern selectors and the tree-driven sheet navigation in step. 表示確認 receives the output
' mode. When blnFileOut is set for Excel or PDF, it offers to open the saved file, or for PDF may
' send it straight to the printer. It then records the file's folder as the output location in the
' ribbon text box and in _dic定数. Two selection handlers share the view model's pattern-change
' routine, and the tree handler uses _intScrollF as a re-entry guard while it scrolls the selected
' tab's sheet to the chosen page.
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes
Imports H2.Select

Partial Public Class H2_Insatu
    Inherits Window

    'ログ記録

    ''' <summary>
    ''' 表示確認
    ''' </summary>
    ''' <param name="strMode">Excel or PDF</param>
    ''' <returns></returns>
    Public Function 表示確認(ByVal strMode As String, ByVal blnFileOut As Boolean, ByVal strFilePath As String, ByVal strExeclPath As String)
        ' Any exception not caught by an inner handler ends here and makes the function return
        ' False.
        Try

            Dim myDictionary As New SkClasses.Common.Dictionary
            Dim strError As String = ""

            ' Edit, Preview and Printer do nothing here and fall through to Return True; only
            ' Excel and PDF with blnFileOut set show a message or update the output path.
            Select Case strMode
                Case "Edit"
                Case "Preview"
                Case "Printer"
                Case "Excel"
                    If blnFileOut Then
                        Dim strMsg As String
                        strMsg = IO.Path.GetFileName(strFilePath)
                        ' With no Excel folder the user is only told the file was saved, and the
                        ' early return skips the output-path update below.
                        If String.IsNullOrWhiteSpace(strExeclPath) Then
                            MessageBox.Show(Me, "エクセルファイル" & vbCr & "（" & strMsg & "）" & vbCr & "を保存しました。" _
                                            & "エクセルがインストールされていないの表示しての確認はできません。", "確認")
                            Return True

                        Else

                            If MessageBox.Show(Me, "エクセルファイル" & vbCr & "（" & strMsg & "）" & vbCr & "を保存しました。表示して確認しますか？",
                                               "確認", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then

                                ' Builds the command as the Excel folder plus \EXCEL.EXE, followed
                                ' by the file path wrapped in double quotes (Chr(34)) so that
                                ' paths containing spaces stay one argument.
                                Interaction.Shell(strExeclPath & "\EXCEL.EXE " & Chr(34) & strFilePath & Chr(34), vbNormalFocus)
                            End If
                        End If

                        ' The folder of the written file becomes the new default output path,
                        ' shown in the ribbon box and stored under 出力先パス in _dic定数.
                        _strOutputPath = IO.Path.GetDirectoryName(strFilePath)
                        Me.RibbonTextBox_SyuturyokuSaki_Path.Text = _strOutputPath
                        myDictionary.ValueSet(_dic定数, "出力先パス", _strOutputPath)
                    End If
                Case "PDF"
                    If blnFileOut Then
                        Dim strMsg As String
                        strMsg = IO.Path.GetFileName(strFilePath)
                        ' Direct printing is only tried when the original output mode was Printer
                        ' and the setting read from the comma-separated key path in _dic定数 is PDF,
                        ' compared case-insensitively after trimming.
                        If _strSyuturyokuMode_org = "Printer" Then
                            If myDictionary.valueGet2(_dic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷対象のファイル形式指定", "").Trim.ToUpper = "PDF" Then
                                Try
                                    Try
                                        ' The print viewer is configured only when it is first
                                        ' created; the Finally below sets it back to Nothing, so
                                        ' each direct print builds a new one.
                                        If h2ahPDFViewer_print Is Nothing Then
                                            h2ahPDFViewer_print = New H2Classes.Win.SKPDFViewer.H2Classes_SKAHPDFViewer
                                            h2ahPDFViewer_print.PDFWindowSubTitle = " - " & Me.Title
                                            h2ahPDFViewer_print.PrintButtonVisivle = True
                                            h2ahPDFViewer_print.ProKubun = Global_Variable.Program_Kubu.ToString
                                            h2ahPDFViewer_print.KidoMode = "InsatuPrint"
                                        End If

                                        ' On success the thread sleeps one second so printing can
                                        ' start, then GoTo ExitSub skips the "show the file?"
                                        ' prompt but still updates the output path.
                                        If h2ahPDFViewer_print IsNot Nothing AndAlso
                                           h2ahPDFViewer_print.PrintDirectPDF(strFilePath, strError) Then
                                            System.Threading.Thread.Sleep(1000) '印刷開始を待つ
                                        Else
                                            ' strError is only logged when PrintDirectPDF filled
                                            ' it in.
                                            If Not String.IsNullOrWhiteSpace(strError) Then
                                                myFilelog.Append(strError, EventLogEntryType.Warning, 2)
                                            End If
                                            ' A failed direct print still returns True, and it
                                            ' leaves the output path unchanged.
                                            Return True
                                        End If
                                    Catch ex As Exception
                                        strError = ex.Message
                                        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                                        Return False
                                    End Try
                                    ' Reached only after a successful print, because every other
                                    ' branch has already returned; the Finally runs before the
                                    ' jump.
                                    GoTo ExitSub
                                Finally
                                    h2ahPDFViewer_print = Nothing
                                End Try
                            End If
                        End If


                        ' Used when direct printing is not configured, or when the original mode
                        ' was not Printer.
                        If MessageBox.Show(Me, "PDFファイル" & vbCr & "（" & strMsg & "）" & vbCr & "を保存しました。表示して確認しますか？",
                                           "確認", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then

                            Try
                                ' Unlike the print viewer, this viewer is kept in the field after
                                ' use, so later calls reuse it together with its settings.
                                If h2ahPDFViewer Is Nothing Then
                                    h2ahPDFViewer = New H2Classes.Win.SKPDFViewer.H2Classes_SKAHPDFViewer
                                    h2ahPDFViewer.PDFWindowSubTitle = " - " & Me.Title
                                    h2ahPDFViewer.PrintButtonVisivle = True
                                    h2ahPDFViewer.ProKubun = Global_Variable.Program_Kubu.ToString
                                    h2ahPDFViewer.KidoMode = "Insatu"
                                End If

                                ' The failure is logged even when strError is empty, and the
                                ' function then carries on to update the output path.
                                If h2ahPDFViewer Is Nothing OrElse h2ahPDFViewer.ShowPDF(strFilePath, 1, strError) = False Then
                                    myFilelog.Append(strError, EventLogEntryType.Warning, 2)
                                End If

                            Catch ex As OutOfMemoryException
                                ' Running out of memory gets its own wording; both catch branches
                                ' log the error, tell the user to open the file directly (naming
                                ' it when the path is known), and return False without updating
                                ' the output path.
                                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                                Dim msgB = New Text.StringBuilder("")
                                msgB.AppendLine("PDF表示プログラムの起動に必要なメモリの確保ができない為、pdfを表示できません。")
                                msgB.AppendLine("申し訳ございませんが、")
                                If String.IsNullOrEmpty(strFilePath) Then
                                    msgB.AppendLine("出力されたpdfファイルを直接開いて確認くださいますようお願いします。")
                                Else
                                    msgB.AppendLine(strFilePath)
                                    msgB.AppendLine("を直接開いて確認くださいますようお願いします。")
                                End If
                                MessageBox.Show(Me, msgB.ToString, "確認", MessageBoxButton.OK, MessageBoxImage.Warning)
                                msgB.Clear()
                                msgB = Nothing
                                Return False
                            Catch ex As Exception
                                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                                Dim msgA = New Text.StringBuilder("")
                                msgA.AppendLine("PDF表示プログラムの起動に失敗しました。")
                                msgA.AppendLine("申し訳ございませんが、")
                                If String.IsNullOrEmpty(strFilePath) Then
                                    msgA.AppendLine("出力されたpdfファイルを直接開いて確認くださいますようお願いします。")
                                Else
                                    msgA.AppendLine(strFilePath)
                                    msgA.AppendLine("を直接開いて確認くださいますようお願いします。")
                                End If
                                MessageBox.Show(Me, msgA.ToString, "確認", MessageBoxButton.OK, MessageBoxImage.Warning)
                                msgA.Clear()
                                msgA = Nothing
                                Return False
                            End Try
                        End If
' Shared exit point for the successful direct print and the normal PDF path.
ExitSub:
                        _strOutputPath = IO.Path.GetDirectoryName(strFilePath)
                        Me.RibbonTextBox_SyuturyokuSaki_Path.Text = _strOutputPath
                        myDictionary.ValueSet(_dic定数, "出力先パス", _strOutputPath)
                    End If

            End Select

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''帳票パターン変更。
    Private Sub ComboBox_ChyohyoPatern_SelectionChanged(sender As Object, e As System.EventArgs)

        ' Any pattern change clears _intSakuseiF, even when the handler stops early below.
        _intSakuseiF = 0
        ' _intPaternF = 1 blocks this handler completely.
        If _intPaternF = 1 Then
            Exit Sub
        End If


        Dim myDictionary As New SkClasses.Common.Dictionary
        Dim ComboBox As Select_View_ComboBox = sender


        ' Re-selecting the current pattern does nothing, which also stops the echo event that
        ' arrives when the twin combo box is synchronised.
        If ComboBox.SelectedItem.ID = _パターンID Then
            Exit Sub
        End If


        _パターンID = ComboBox.SelectedItem.ID
        ' The view model refreshes the labels, the definition sheet, the tabs and the template
        ' properties for the new pattern ID.
        _H2_Insatu_ViewModel1.ComboBox_ChyohyoPaternSelectionChanged(ComboBox, _パターンID,
                                      _コード付替パターンID, _dic帳票, _dicコード付替, _dic定数,
                                       TextBlock_ChyohyoPatern, TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPaternBiko, gPreviewPath,
                                       GcSSTeigi, TabControl1, Ribbon, TextBlock_ChyohyoPaternMei, _lstTemplateProperty, _strTemplateID,
                                       _intSekisanNo, _dicPageKomokuAll, _int印刷枠変更F)

        ' While this flag is 1, the SelectionChangedEventArgs handler returns at once, so copying
        ' the selection to the twin combo box does not run the pattern change a second time.
        _intConboBoxChangeF = 1

        If ComboBox.Name = "ComboBox_ChyohyoPatern" Then
            ComboBox_ChyohyoPatern_1.SelectedItem = Me.ComboBox_ChyohyoPatern.SelectedItem
        Else
            ComboBox_ChyohyoPatern.SelectedItem = ComboBox_ChyohyoPatern_1.SelectedItem
        End If

        ' Patterns that pass the Hiroshima check show that ribbon tab, offer to switch to it, and
        ' disable the Excel, PDF and Printer buttons. Other patterns re-enable those buttons and
        ' hide the tab.
        If Check_Hiroshimaken帳票パターン(_パターンID, _dic帳票) Then
            If Me.RibbonTab_Hiroshima.Visibility <> Visibility.Visible Then
                Me.RibbonTab_Hiroshima.Visibility = Visibility.Visible
            End If
            If Me.RibbonTab_Hiroshima.IsSelected = False Then
                If MessageBox.Show("広島県新様式内訳書画面に切り替えます。よろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    ' A Hiroshima creation flag of 8 is reset to 0 only when the user agrees to
                    ' switch.
                    If _intSakuseiHiroshimaF = 8 Then
                        _intSakuseiHiroshimaF = 0
                    End If
                    Me.Ribbon.SelectedItem = Me.RibbonTab_Hiroshima
                End If
            End If
            Me.RibbonButton_Excel.IsEnabled = False
            Me.RibbonButton_PDF.IsEnabled = False
            Me.RibbonButton_Printer.IsEnabled = False
        Else
            _intSakuseiHiroshimaF = 0
            Me.RibbonButton_Excel.IsEnabled = True
            Me.RibbonButton_PDF.IsEnabled = True
            Me.RibbonButton_Printer.IsEnabled = True
            If Me.RibbonTab_Hiroshima.Visibility = Visibility.Visible Then
                Me.RibbonTab_Hiroshima.Visibility = Visibility.Hidden
            End If
        End If

        ' Both the constants dictionary and the field take the pattern name from the 帳票 entry for
        ' the new ID.
        _dic定数("パターン名") = _dic帳票(_パターンID)("パターン名")
        _パターン名 = _dic帳票(_パターンID)("パターン名")

        ' The flag is lowered only after the Hiroshima prompt, so any selection event raised
        ' during that dialog is also ignored.
        _intConboBoxChangeF = 0

    End Sub

    ''帳票パターン変更。
    Private Sub ComboBox_ChyohyoPatern_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        _intSakuseiF = 0
        ' Set to 1 by either handler while it copies its selection to the twin combo box.
        If _intConboBoxChangeF = 1 Then
            Exit Sub
        End If

        Dim ComboBox1 As New ComboBox
        ComboBox1 = sender

        ' Stops when the selected value is already the current pattern ID. Unlike the other
        ' overload, this one does not handle the Hiroshima tab or the pattern name.
        If ComboBox1.SelectedValue = _パターンID Then
            Exit Sub
        End If


        _パターンID = CType(ComboBox1.SelectedValue, String)

        _H2_Insatu_ViewModel1.ComboBox_ChyohyoPaternSelectionChanged(ComboBox1, _パターンID,
                                      _コード付替パターンID, _dic帳票, _dicコード付替, _dic定数,
                                       TextBlock_ChyohyoPatern, TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPaternBiko, gPreviewPath,
                                       GcSSTeigi, TabControl1, Ribbon, TextBlock_ChyohyoPaternMei, _lstTemplateProperty, _strTemplateID,
                                       _intSekisanNo, _dicPageKomokuAll, _int印刷枠変更F)

        _intConboBoxChangeF = 1

        If ComboBox1.Name = "ComboBox_ChyohyoPatern" Then
            ComboBox_ChyohyoPatern_1.SelectedItem = Me.ComboBox_ChyohyoPatern.SelectedItem
        Else
            ComboBox_ChyohyoPatern.SelectedItem = ComboBox_ChyohyoPatern_1.SelectedItem
        End If

        _intConboBoxChangeF = 0

    End Sub


    Private Sub Treeview_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        ' A null new value, which happens for example when the selection is cleared, is ignored.
        If Microsoft.VisualBasic.IsNothing(e.NewValue) = False Then


            ' _intScrollF stops re-entry while this handler is moving sheets, and tabs past index
            ' 10 are not handled.
            If _intScrollF <> 0 Or Me.TabControl1.SelectedIndex > 10 Then
                Exit Sub
            End If

            Try
                Dim strPageNo As String
                Dim _H2_Insatu_ViewModel As New H2_Insatu_ViewModel
                Dim intScGcSS As Integer '対象のシートを表示のスクロールバーの移動先行への変換方法－スプレットシート選択時
                Dim intSScGcSS As Integer 'スピンコントールで移動先を指定した時に

                _intScrollF = 1

                ' The page-number text is built from the tab index with the "D2" format and
                ' appended to "GcSS_" below to find that tab's sheet control.
                strPageNo = New SkClasses.Common.SkStringMath.SkStringMath().StrSuti("D2", TabControl1.SelectedIndex)

                ' -1 means "no target"; the later checks act only when the jump gives a value
                ' above -1, or above 0 for the scroll target.
                intScGcSS = -1
                intSScGcSS = -1

                'フィルターを解除する
                GcSS_00.FilterDescriptions.Clear()

                ' The filter on GcSS_00 is cleared first, so the jump searches all of its rows.
                _H2_Insatu_ViewModel.Treeview_Jamp(e.NewValue, intScGcSS, GcSS_00, intSScGcSS)

                If intSScGcSS > -1 And TabControl1.SelectedIndex = 0 Then
                    _H2_Insatu_ViewModel.TreeviewSelectedItemChanged_Sub(ToggleButton_Hyojikirikae, intSScGcSS, GcSS_00)
                End If

                ' Tab 0 holds GcSS_00 and is finished after the jump. Any other tab n uses
                ' _lstTemplateProperty(n - 1) and continues only for 帳票種類 1 or 2.
                If TabControl1.SelectedIndex = 0 Then
                    _intScrollF = 0
                    Exit Sub
                ElseIf _lstTemplateProperty(TabControl1.SelectedIndex - 1).帳票種類 <> 2 And _lstTemplateProperty(TabControl1.SelectedIndex - 1).帳票種類 <> 1 Then
                    _intScrollF = 0
                    Exit Sub
                End If

                Dim GcSS As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
                GcSS = TabControl1.FindName("GcSS_" + strPageNo)
                Dim stra As String = _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID

                _H2_Insatu_ViewModel.SSHeight(GcSS, TabControl1, ScaleSlider)

                ' Dividing by the zoom keeps the scaled sheet as tall as the tab; for example,
                ' ActualHeight 600 at zoom 0.5 gives a sheet height of 1200.
                GcSS.Height = TabControl1.ActualHeight * (1 / ScaleSlider.Value)

                If intScGcSS > 0 Then
                    Dim TemplateProperty As TemplateProperty = New TemplateProperty
                    TemplateProperty = _lstTemplateProperty(TabControl1.SelectedIndex - 1)

                    Dim dicA = New Dictionary(Of Integer, String)
                    dicA = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, TemplateProperty.テンプレートID, dicA)

                    ' A page missing from the template's page map is reported to the user and ends
                    ' the handler; the Finally still clears _intScrollF.
                    Dim bln1 As Object = _dicPageKomokuAll(TemplateProperty.テンプレートID).containskey(intScGcSS)
                    'False が返ってきたときは、intScGcSSがテンプレートにない場合。おそらく、ソート処理中にツリービューから選択してしまっていると思われる。
                    If bln1 = False Then
                        MessageBox.Show("ページ" & intScGcSS & "がありません。階層名称のページ表示が不正です")
                        Exit Sub
                    End If


                    Dim dic As New Dictionary(Of Integer, Integer)
                    ' For templates with a 複数単価表ページ番号_ map, the page number is translated to its
                    ' scroll position. For example, an entry 5→7 scrolls to 7, and pages without
                    ' an entry are used as they are.
                    dic = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, "複数単価表ページ番号_" & _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dic)

                    If dic.Count > 0 Then
                        If dic.ContainsKey(intScGcSS) Then
                            intScGcSS = dic(intScGcSS)
                        End If
                    End If

                    ' Setting the scroll bar value moves the report view to the target position.
                    Me.ScrollBar_Cyohyo.Value = intScGcSS
                End If

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Finally
                ' The guard is always cleared, whether the handler finishes, exits early or fails,
                ' so the next tree selection is not blocked.
                _intScrollF = 0
            End Try

        End If


    End Sub

End Class
