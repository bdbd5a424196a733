Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Threading
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Gakusyu
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Handlers of the print window H2_Insatu that the markup names and no file of the part held, and the
''' members the other pieces of H2_Insatu call (ControlConfig*, RibbonButtonSyuryo, Progress_Change,
''' HiroshimaUtiwakeSave). Each one is written from its callers and from the neighbouring code.
''' </summary>
Partial Public Class H2_Insatu

#Region "Window"

    ''' <summary>
    ''' Loaded (H2_Insatu_Loaded) disables the window in モード "起動" and sets _intClose = 1; the
    ''' host opens it with ShowDialog, so the window closes itself once it is shown.
    ''' </summary>
    Private Sub H2_Insatu_ContentRendered(sender As Object, e As EventArgs)
        If Me.IsEnabled = False OrElse _intClose = 1 Then
            Me.IsEnabled = True
            Try
                Me.DialogResult = False
            Catch ex As InvalidOperationException
                ' Not shown as a dialog.
                Me.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Re-fits the preview to the new window size, as TabControl1_SizeChanged and
    ''' GridSplitter11_DragCompleted do.
    ''' </summary>
    Private Sub H2_Insatu_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        If _intKaishiF <> 0 Then Exit Sub
        _H2_Insatu_ViewModel1.ScaleSliderChanged(TabControl1, ScaleSlider, _lstTemplateProperty)
    End Sub

    ''' <summary>
    ''' Called by the host (005 VB6_Innsatu) after New and before ShowDialog: applies the saved
    ''' window and control settings. The window then keeps that size in kaishi.
    ''' </summary>
    Public Sub ControlConfigIntializeForm()
        ControlConfigLoad()
        _blnIntializedForm = True
    End Sub

    ''' <summary>
    ''' Reads the saved settings of this window from ConfigData\H2.Insatu (same folder as the
    ''' other windows of the part) and applies them to the window.
    ''' </summary>
    Private Sub ControlConfigLoad()
        Try
            Dim vmPath As New ViewModel_Path
            _GakusyuPath = Path.Combine(vmPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")
            Dim manager As New ControlConfigManager()
            Dim strName As String = If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
            Dim settings = manager.GetDefaultConfig(strName, "", _GakusyuPath, "")
            If settings.Count = 0 Then
                manager.ConfigAdd(strName, "", Me)
                settings = manager.configsorce
            End If
            _defultConfigSource = settings.ToList()
            manager.Load(strName, "", _GakusyuPath, "")
            _ConfigSource = manager.configsorce
            manager.WindowPropertySet(strName, "", Me)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window settings and, when they were shown, the column layout of GcSS_00 and
    ''' GcSSCodeTukekaePatern.
    ''' </summary>
    Private Sub ControlConfigSave()
        Try
            Dim strName As String = If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
            Dim manager As New ControlConfigManager()
            manager.configsorce = _ConfigSource
            manager.ConfigUpdate(strName, "", Me)
            If _GcSS_00_Showed Then manager.ConfigUpdate(strName, "", GcSS_00, True)
            If _GcSSCodeTukekaePatern_Showed Then manager.ConfigUpdate(strName, "", GcSSCodeTukekaePatern, True)
            If _GakusyuPath Is Nothing Then
                Dim vmPath As New ViewModel_Path
                _GakusyuPath = Path.Combine(vmPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")
            End If
            manager.SaveAfterLoad(strName, "", _GakusyuPath)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
        End Try
    End Sub

    ''' <summary>The save-on-exit work of the Closing handler (RibbonButtonSyuryo_Sub with the full mode "").</summary>
    Private Sub RibbonButtonSyuryo()
        RibbonButtonSyuryo_Sub("")
    End Sub

    ''' <summary>Shows the progress of the long jobs in the status bar (as the other windows of the part do).</summary>
    Private Sub Progress_Change(valuePercent As Integer, ValueText As String)
        If ProgressBar1.Value = valuePercent AndAlso _ProgressBarValueText = ValueText Then Exit Sub
        _ProgressBarValueText = ValueText
        ProgressBar1.Value = valuePercent
        ProgressBar1.UpdateLayout()
        TextBlock_ProgressText.Text = ValueText
        TextBlock_ProgressText.UpdateLayout()
        DoEvents()
    End Sub

    Private Sub DoEvents()
        Dim frame As New DispatcherFrame()
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background,
            New DispatcherOperationCallback(Function(f)
                                                CType(f, DispatcherFrame).Continue = False
                                                Return Nothing
                                            End Function), frame)
        Dispatcher.PushFrame(frame)
    End Sub

#End Region

#Region "Ribbon"

    ''' <summary>The three 終了 buttons and the menu items close the window; Closing does the saving.</summary>
    Private Sub RibbonButton_Syuryo_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub RibbonApplicationMenuItem_Syuryo_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub RibbonApplicationMenuItem_HozonSyuryo_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub RibbonToggleButton_RibbonMini_Click(sender As Object, e As RoutedEventArgs)
        Ribbon.IsMinimized = (RibbonToggleButton_RibbonMini.IsChecked = True)
    End Sub

    ''' <summary>帳票変更 (open / close the pattern-change area): H2_Insatu_ViewModel.RibbonCheckBox_PaternHenkoCheck does the work.</summary>
    Private Sub RibbonToggleButton_PaternHenko_Click(sender As Object, e As RoutedEventArgs)
        _H2_Insatu_ViewModel1.RibbonCheckBox_PaternHenkoCheck(GridSplitter11, RowDefinition_TeigiItiran, RibbonToggleButton_PaternHenko, CheckBox_TeigiHenko,
                                                             StackPanel_ChyohyoPatern, Grid_ChyohyoPaternHenko, GcSSTeigi, Group01_16, RibbonButton_PaternHosyu,
                                                             Grid_CyohyoPatan, Label_ChyohyoPatern, _lstTemplateProperty, _dic帳票, _パターンID)
        If RibbonToggleButton_PaternHenko.IsChecked = True Then Definition_ConfigDataSet(RowDefinition_TeigiItiran)
    End Sub

    ''' <summary>詳細設定 of the template selected in the definition list (as GcSSTeigi_Click does).</summary>
    Private Sub RibbonButton_PaternPropertyHosyu_Click(sender As Object, e As RoutedEventArgs)
        Dim intRow As Integer = GcSSTeigi.ActiveRowIndex
        If intRow < 0 OrElse intRow >= _lstTemplateProperty.Count Then Exit Sub
        Syosai_Teigi(_dic帳票(_パターンID), _パターンID, _dic設定値, _dic定数, _dic基本項目, _dic追加項目, _lstTemplateProperty(intRow), _strTemplateExcelFileWorkPath, gstrWorkExcelFileFullPath)
    End Sub

    ''' <summary>元に戻す: undoes the code re-assignment (Code_Tukekae with intModosuF = 1).</summary>
    Private Sub RibbonButton_TukekaeModosu_Click(sender As Object, e As RoutedEventArgs)
        Code_Tukekae(1, _dicL005)
    End Sub

    ''' <summary>The ribbon toggle and the check box of the code re-assignment tab are one switch.</summary>
    Private Sub RibbonToggleButton_TukekaeTeigiHenko_Click(sender As Object, e As RoutedEventArgs)
        CheckBox_TukekaeTeigiHenko.IsChecked = RibbonToggleButton_TukekaeTeigiHenko.IsChecked
        CheckBox_CodeTukekae_Click(CheckBox_TukekaeTeigiHenko, e)
    End Sub

    ''' <summary>
    ''' 一括出力 / 単独出力: the mode switch of the output buttons, done by RibbonButtonAll_Checked as kaishi does it
    ''' when the window opens.
    ''' </summary>
    Private Sub RibbonButtonAll_Click(sender As Object, e As RoutedEventArgs)
        _H2_Insatu_ViewModel1.RibbonButtonAll_Checked(RibbonGroup_StuturyokuSaki, RibbonButtonAll, RibbonButton_Preview,
                                                      RibbonButton_Printer, RibbonButton_Excel, RibbonButton_PDF,
                                                      _lstTemplateProperty, Ribbon, _dicPageKomokuAll, Group01_01)
    End Sub

    ''' <summary>The 印刷 button of the pattern bar prints like the ribbon's 印刷 button.</summary>
    Private Sub BtnPrint_Click(sender As Object, e As RoutedEventArgs)
        RibbonButton_Syuturyokusaki_Click(RibbonButton_Printer, e)
    End Sub

#End Region

#Region "Page and scale"

    ''' <summary>Enter in the page box moves the page scroll bar to that page.</summary>
    Private Sub TextBox_PageShitei_KeyDown(sender As Object, e As KeyEventArgs)
        If e.Key <> Key.Enter Then Exit Sub
        Dim intPage As Integer
        If Integer.TryParse(TextBox_PageShitei.Text, intPage) Then
            ScrollBar_Cyohyo.Value = Math.Max(ScrollBar_Cyohyo.Minimum, Math.Min(ScrollBar_Cyohyo.Maximum, intPage))
        End If
    End Sub

    Private Sub ScaleSlider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        If TextBox_Slider IsNot Nothing Then TextBox_Slider.Text = CStr(CInt(ScaleSlider.Value * 100)) & "%"
        If _intKaishiF <> 0 Then Exit Sub
        _H2_Insatu_ViewModel1.ScaleSliderChanged(TabControl1, ScaleSlider, _lstTemplateProperty)
    End Sub

    Private Sub Button_ScaleSlider_Minus_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider.Value -= 0.1
        ScaleSlider.Value = CInt(ScaleSlider.Value * 10) / 10
    End Sub

    Private Sub Button_ScaleSlider_Plus_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider.Value += 0.1
        ScaleSlider.Value = CInt(ScaleSlider.Value * 10) / 10
    End Sub

#End Region

#Region "広島県新様式内訳書"

    Private Sub RibbonButton_HirosimaUtiwake_Syuryo_Click(sender As Object, e As RoutedEventArgs)
        HiroshimaUtiwakeVisibleChange(False)
        Me.Ribbon.SelectedItem = Me.RibbonTab_Home
    End Sub

    ''' <summary>作成: builds the new-form breakdown from the estimate and shows it.</summary>
    Private Sub RibbonButton_HiroshimaUtiwake_Click(sender As Object, e As RoutedEventArgs)
        Me.Cursor = Cursors.Wait
        Try
            Disp_Preview_Hiroshima()
            HiroshimaUtiwakeVisibleChange(True)
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>クリア: drops the edited breakdown and builds it again from the estimate.</summary>
    Private Sub RibbonButton_HiroshimaUtiwake_Clear_Click(sender As Object, e As RoutedEventArgs)
        If MessageBox.Show("広島県新様式内訳書の編集内容をクリアして作成し直します。よろしいですか？", "確認", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Exit Sub
        _intSakuseiHiroshimaF = 0
        _intHiroshimaEditF = 0
        _intHiroshimaHyoshiEditF = 0
        RibbonButton_HiroshimaUtiwake_Click(sender, e)
    End Sub

    Private Sub RibbonButton_HiroshimaUtiwake_Excel_Click(sender As Object, e As RoutedEventArgs)
        Me.Cursor = Cursors.Wait
        Try
            GcSS_Hiroshima00.CommitCellEdit(True)
            Disp_Preview_Hiroshima_Excel("Excel", _strOutputPath)
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub RibbonButton_HiroshimaUtiwake_Save_Click(sender As Object, e As RoutedEventArgs)
        GcSS_Hiroshima_Hyoshi.CommitCellEdit(True)
        GcSS_Hiroshima00.CommitCellEdit(True)
        HiroshimaUtiwakeSave()
    End Sub

    Private Sub RibbonButton_HiroshimaUtiwake_Settei_Click(sender As Object, e As RoutedEventArgs)
        If Show_Hiroshima_工事費計出力設定() Then
            Disp_Preview_Hiroshima()
            HiroshimaUtiwakeVisibleChange(True)
        End If
    End Sub

    ''' <summary>下請負人追加・修正: the subcontractor window works on the breakdown data itself.</summary>
    Private Sub RibbonButton_HiroshimaUtiwake_Shitauke_Click(sender As Object, e As RoutedEventArgs)
        If _HirosimaUtiwakeData Is Nothing Then _HirosimaUtiwakeData = New H2_HiroshimaUtiwake
        Dim view As New H2_Insatu_Hiroshima_Company(_HirosimaUtiwakeData)
        view.Owner = Me
        If view.ShowDialog() = True Then
            _intHiroshimaEditF = 1
        End If
    End Sub

    ''' <summary>社名クリア: empties the company / representative names printed on the cover.</summary>
    Private Sub RibbonButton_HiroshimaUtiwake_SyameiClear_Click(sender As Object, e As RoutedEventArgs)
        If _HirosimaUtiwakeData Is Nothing Then Exit Sub
        _HirosimaUtiwakeData.出力会社名代表者名 = ""
        GcSS_Hiroshima_Hyoshi_社名出力(_HirosimaUtiwakeData.Is出力氏名, _dic定数, _HirosimaUtiwakeData.表紙TemplateProperty)
        _intHiroshimaHyoshiEditF = 1
    End Sub

    ''' <summary>合算出力: outputs the combined (合算) design documents as one breakdown.</summary>
    Private Sub RibbonButton_HiroshimaUtiwake_GassanOutput_Click(sender As Object, e As RoutedEventArgs)
        If _HirosimaUtiwakeData Is Nothing Then Exit Sub
        _HirosimaUtiwakeData.Is合算設計書 = True
        RibbonButton_HiroshimaUtiwake_Click(sender, e)
    End Sub

    Private Sub RibbonButton_HirosimaUtiwake_Setumei_Click(sender As Object, e As RoutedEventArgs)
        TextBlock_HiroshimaSetumei.Visibility = If(RibbonButton_HirosimaUtiwake_Setumei.IsChecked = True, Visibility.Visible, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' Stores the new-form breakdown with the print settings of the design document, the same way
    ''' the save-on-exit (RibbonButtonSyuryo_Sub) stores it.
    ''' </summary>
    Private Sub HiroshimaUtiwakeSave()
        If _HirosimaUtiwakeData Is Nothing Then Exit Sub
        Dim dicHiroshimaUtiwake設定値 As Dictionary(Of String, Object) = _HirosimaUtiwakeData.Get広島内訳書Dic()
        _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.下請負人情報, "下請負人情報")
        _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.元請負人建設業許可番号, "建設業許可番号")
        _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.出力会社名代表者名, "出力会社名代表者名")
        _H2_Insatu_ViewModel1.Update下請負人データ(_dsGakusyu, _HirosimaUtiwakeData.Get設定値("入札者の出力設定"), "入札者の出力設定")
        If _H2_Insatu_ViewModel1.DicPrmSave("印刷", _dic帳票, _dicコード付替, _dic設定値, _dic定数, dicHiroshimaUtiwake設定値, _intSekeisyoNo, _intSekisanNo(0), _dsSekkeisyo, _dsSagyo, _dsHyoujyun, _dsUser, Global_Variable.Sekkeisyo_Data) = False Then
            MessageBox.Show("広島県新様式内訳書の保存に失敗しました")
            Exit Sub
        End If
        _intHiroshimaEditF = 0
        _intHiroshimaHyoshiEditF = 0
    End Sub

#End Region

    ' Members of the print window H2_Insatu that its pieces call and no file held: list and tree building, the page
    ' helpers of dispPage (and of the writer h2_innsatu_ExecelOutPut, which calls them on H2_Insatu), the
    ' code re-assignment display, the learned layout of the window, and the Hiroshima cover and detail
    ' checks. Each one is written from its callers, its name and the neighbouring code.

#Region "一覧・ツリー"

    ''' <summary>
    ''' Builds the list of all tables (全表) from the estimate lines, as MakeZenhyolist does, for the
    ''' whole pattern (no template chosen).
    ''' </summary>
    Private Sub ZenhyoJyunbi(ByVal blnMode As Boolean, ByRef lstZenhyoList As List(Of ZenhyoList),
                             ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal strHederKubun As String,
                             ByRef dicItiranAll As Dictionary(Of String, Object))
        If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(blnMode, Nothing, lstZenhyoList, lstU000_U040_Kijyun, strHederKubun, dicItiranAll, _dic定数) = False Then
            MessageBox.Show("表の一覧作成に失敗しました。")
        End If
    End Sub

    ''' <summary>
    ''' The hierarchy tree (階層) of the list of all tables: the tree of the 積上 and root lines of
    ''' _lstZenhyoList, built by Innsatu_ViewModel.TreeView_Make as the comparison window builds its trees,
    ''' kept in _lstTreeView_Model for the later item colouring, search and check updates.
    ''' </summary>
    Private Function TreeView_Make(ByVal strMode As String, ByVal strHederKubun As String, ByVal intTaisyoKbn As Integer,
                                   ByRef treeView As TreeView, ByVal gcss As GcSpreadGrid,
                                   ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                   ByVal intTab As Integer) As Boolean
        Dim vm As New Innsatu_ViewModel
        Dim tvModel As IEnumerable(Of TreeView_Model) = Nothing
        If vm.TreeView_Make(strHederKubun, 0, _lstZenhyoList, intTaisyoKbn, tvModel, _dicTreeExpand, _dicTreeCheck, treeView) = False Then Return False
        _lstTreeView_Model = If(tvModel Is Nothing, New List(Of TreeView_Model), tvModel.ToList)
        treeView.ItemsSource = _lstTreeView_Model
        Return True
    End Function

#End Region

#Region "ページ表示の補助 (dispPage)"

    ''' <summary>
    ''' Page start of dispPage: the cells of the page's items still hold the template's item names
    ''' (copied from the template just before); they are emptied so only the values written next show.
    ''' </summary>
    Private Sub dispPage_Shokika(ByVal recTemplateProperty As TemplateProperty, ByVal strKomokus() As String, ByVal int行高処理 As Integer,
                                 ByVal grid As GcSpreadGrid, ByVal gridテンプレート As GcSpreadGrid, ByVal intRowOffset As Integer)
        Dim sd As New SkStringData
        For Each strKey As String In strKomokus
            Dim rowTop As Integer
            Dim col As Integer
            If String.IsNullOrWhiteSpace(strKey) Then Continue For
            If Not Integer.TryParse(sd.PrmGet(strKey, "RowTop", "[;]"), rowTop) OrElse Not Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), col) Then Continue For
            Dim r As Integer = intRowOffset + rowTop - 1
            If r < 0 OrElse r >= grid.RowCount OrElse col < 1 OrElse col > grid.ColumnCount Then Continue For
            grid(r, col - 1).Value = Nothing
        Next
    End Sub

    ''' <summary>
    ''' After the template rows of a page with several tables were shrunk, their heights are put back to
    ''' the template's (行高 "key_height:..." of 出力範囲1) for every table of the page up to the table that
    ''' starts at intRowTo; the page's own heights are then applied by dispPage.
    ''' </summary>
    Private Function dispPage_GyoHeight_Reset(ByVal grid As GcSpreadGrid, ByVal strHani As String, ByVal strGyoHeight As String, ByVal intRowTo As Integer) As Boolean
        If String.IsNullOrWhiteSpace(strGyoHeight) OrElse String.IsNullOrWhiteSpace(strHani) OrElse Not strHani.Contains(":") Then Return True
        Dim sr() As String = Split(strGyoHeight, ":")
        Dim strCol As String = ""
        Dim strRow As String = ""
        Dim iRow1 As Integer = 0
        Dim iRow2 As Integer = 0
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(0), strCol, strRow)
        Integer.TryParse(strRow, iRow1)
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(1), strCol, strRow)
        Integer.TryParse(strRow, iRow2)
        If iRow2 < 1 Then Return True
        Dim dblHeight As Double
        For intOffset As Integer = 0 To Math.Max(intRowTo, 0) Step iRow2
            For i As Integer = Math.Max(iRow1 - 1, 0) To iRow2 - 1
                If i >= sr.Length OrElse i + intOffset >= grid.RowCount Then Exit For
                If Double.TryParse(Split(sr(i), "_").Last, dblHeight) Then grid.Rows(i + intOffset).Height = dblHeight
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Level items (IsLevel, 工種別内訳 names by level): the cell is joined rightward up to the first column
    ''' whose right edge has a rule in the template, so a deep level's name is not wrapped at the level
    ''' columns. Nothing is joined when the cell is already boxed or spanned, or when no rule is found
    ''' (as Excelセル結合 does on the Excel path).
    ''' </summary>
    Private Sub dispPage_KoshuBetsuLevel(ByVal grid As GcSpreadGrid, ByVal gridテンプレート As GcSpreadGrid, ByVal intRowOffset As Integer,
                                         ByVal intRowTop As Integer, ByVal intCol As Integer, ByVal strKey As String)
        Dim r As Integer = intRowOffset + intRowTop
        If r < 0 OrElse r >= grid.RowCount OrElse intCol < 0 OrElse intCol >= grid.ColumnCount Then Exit Sub
        ' The template rows stand at the same rows as the page (dispPage copies row R to row R).
        Dim src As GcSpreadGrid = If(gridテンプレート IsNot Nothing AndAlso r < gridテンプレート.RowCount, gridテンプレート, grid)
        If grid.GetSpanInfo(r, intCol) IsNot Nothing Then Exit Sub
        If HasRule(src(r, intCol).BorderLeft) AndAlso HasRule(src(r, intCol).BorderRight) Then Exit Sub
        Dim intEnd As Integer = intCol
        Do While Not (HasRule(src(r, intEnd).BorderRight) OrElse (intEnd + 1 < src.ColumnCount AndAlso HasRule(src(r, intEnd + 1).BorderLeft)))
            intEnd += 1
            If intEnd >= grid.ColumnCount OrElse intEnd >= src.ColumnCount Then Exit Sub
            If grid.GetSpanInfo(r, intEnd) IsNot Nothing Then Exit Sub
        Loop
        If intEnd > intCol Then grid(r, intCol).ColumnSpan = intEnd - intCol + 1
    End Sub

    Private Shared Function HasRule(ByVal line As BorderLine) As Boolean
        Return line IsNot Nothing AndAlso line.Style <> BorderLineStyle.None
    End Function

    ''' <summary>
    ''' 選択条件 items (condition lists) of a detail form: with 明細範囲結合 the whole detail range (明細範囲1)
    ''' of the page becomes one cell, aligned to the top left, and its row and column (1-based, on the
    ''' grid) are handed back for the text; otherwise the item's cell is joined to the lower right of the
    ''' detail range, as the Excel path (Excelセル書込) does. intRowIndex is the page's first row (1-based).
    ''' </summary>
    Private Sub dispPage_SentakuJouken(ByVal grid As GcSpreadGrid, ByVal strKey As String, ByVal recTemplateProperty As TemplateProperty,
                                       ByRef row選択条件 As Integer, ByRef col選択条件 As Integer, ByVal intRowTop As Integer, ByVal intRowIndex As Integer)
        Dim intRowS, intColS, intRowE, intColE As Integer
        If Not 明細範囲(recTemplateProperty, intRowS, intColS, intRowE, intColE) Then Exit Sub
        Dim sd As New SkStringData
        Dim intOffset As Integer = intRowIndex - 1
        Dim intCol As Integer
        Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), intCol)
        If sd.PrmGet(strKey, "Is明細範囲結合", "[;]") = "True" Then
            GridSpan(grid, intOffset + intRowS - 1, intColS - 1, intOffset + intRowE - 1, intColE - 1)
            row選択条件 = intOffset + intRowS
            col選択条件 = intColS
        ElseIf intCol >= 1 AndAlso intCol <= intColE AndAlso intRowTop <= intRowE Then
            GridSpan(grid, intOffset + intRowTop - 1, intCol - 1, intOffset + intRowE - 1, intColE - 1)
        End If
    End Sub

    ''' <summary>The detail range 明細範囲1 ("A5:H30") as 1-based first and last row and column.</summary>
    Private Function 明細範囲(ByVal recTemplateProperty As TemplateProperty, ByRef intRowS As Integer, ByRef intColS As Integer,
                              ByRef intRowE As Integer, ByRef intColE As Integer) As Boolean
        Dim strHani As String = If(recTemplateProperty.明細範囲1, "")
        If Not strHani.Contains(":") Then
            MessageBox.Show("明細範囲1が空白か不正な値です。テンプレートの明細範囲を指定してください。")
            Return False
        End If
        Dim strCol As String = ""
        Dim strRow As String = ""
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(0), strCol, strRow)
        intColS = _H2_Insatu_ViewModel1.ExcelColChrtoNo(strCol)
        Integer.TryParse(strRow, intRowS)
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(strHani, ":")(1), strCol, strRow)
        intColE = _H2_Insatu_ViewModel1.ExcelColChrtoNo(strCol)
        Integer.TryParse(strRow, intRowE)
        Return intRowS > 0 AndAlso intColS > 0 AndAlso intRowE >= intRowS AndAlso intColE >= intColS
    End Function

    ''' <summary>Joins the cells r0..r1, c0..c1 (0-based) into one, top-left aligned; spans inside are undone first.</summary>
    Private Shared Sub GridSpan(ByVal grid As GcSpreadGrid, ByVal r0 As Integer, ByVal c0 As Integer, ByVal r1 As Integer, ByVal c1 As Integer)
        r1 = Math.Min(r1, grid.RowCount - 1)
        c1 = Math.Min(c1, grid.ColumnCount - 1)
        If r0 < 0 OrElse c0 < 0 OrElse r1 < r0 OrElse c1 < c0 Then Exit Sub
        For r As Integer = r0 To r1
            For c As Integer = c0 To c1
                If grid(r, c).RowSpan > 1 Then grid(r, c).RowSpan = 1
                If grid(r, c).ColumnSpan > 1 Then grid(r, c).ColumnSpan = 1
            Next
        Next
        With grid(r0, c0)
            .RowSpan = r1 - r0 + 1
            .ColumnSpan = c1 - c0 + 1
            .VerticalAlignment = CellVerticalAlignment.Top
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With
    End Sub

#End Region

#Region "ページ表示の補助 (Excel/PDF 出力フォーム h2_innsatu_ExecelOutPut の FarPoint シート)"

    ''' <summary>
    ''' The sheet form of dispPage_KoshuBetsuLevel for the writer: the template sheet (FpSpread2, page
    ''' rows from 0) gives the rules; intRowOffset is the page's first row on the output sheet.
    ''' </summary>
    Public Sub dispPage_KoshuBetsuLevel(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal sheetTemplate As FarPoint.Win.Spread.SheetView,
                                        ByVal intRowOffset As Integer, ByVal intRowTop As Integer, ByVal intCol As Integer, ByVal strKey As String)
        Dim r As Integer = intRowOffset + intRowTop
        If r < 0 OrElse r >= sheet.RowCount OrElse intCol < 0 OrElse intCol >= sheet.ColumnCount Then Exit Sub
        Dim src As FarPoint.Win.Spread.SheetView = sheet
        Dim rs As Integer = r
        If sheetTemplate IsNot Nothing AndAlso intRowTop >= 0 AndAlso intRowTop < sheetTemplate.RowCount Then
            src = sheetTemplate
            rs = intRowTop
        End If
        If sheet.Cells(r, intCol).RowSpan > 1 OrElse sheet.Cells(r, intCol).ColumnSpan > 1 Then Exit Sub
        If SideRule(src.Cells(rs, intCol).Border, "Left") AndAlso SideRule(src.Cells(rs, intCol).Border, "Right") Then Exit Sub
        Dim intEnd As Integer = intCol
        Do While Not (SideRule(src.Cells(rs, intEnd).Border, "Right") OrElse
                      (intEnd + 1 < src.ColumnCount AndAlso SideRule(src.Cells(rs, intEnd + 1).Border, "Left")))
            intEnd += 1
            If intEnd >= sheet.ColumnCount OrElse intEnd >= src.ColumnCount Then Exit Sub
            If sheet.Cells(r, intEnd).RowSpan > 1 OrElse sheet.Cells(r, intEnd).ColumnSpan > 1 Then Exit Sub
        Loop
        If intEnd > intCol Then
            sheet.Cells(r, intCol).ColumnSpan = intEnd - intCol + 1
            SetAncherCellBorder(sheet, sheet.Cells(r, intCol))
        End If
    End Sub

    ''' <summary>
    ''' The sheet form of dispPage_SentakuJouken for the writer. The row handed back is the page's row
    ''' (1-based, without intRowOffset), as the writer adds its offset itself.
    ''' </summary>
    Public Sub dispPage_SentakuJouken(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal strKey As String, ByVal recTemplateProperty As TemplateProperty,
                                      ByRef row選択条件 As Integer, ByRef col選択条件 As Integer, ByVal intRowTop As Integer, ByVal intRowOffset As Integer)
        Dim intRowS, intColS, intRowE, intColE As Integer
        If Not 明細範囲(recTemplateProperty, intRowS, intColS, intRowE, intColE) Then Exit Sub
        Dim sd As New SkStringData
        Dim intCol As Integer
        Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), intCol)
        If sd.PrmGet(strKey, "Is明細範囲結合", "[;]") = "True" Then
            SheetSpan(sheet, intRowOffset + intRowS - 1, intColS - 1, intRowOffset + intRowE - 1, intColE - 1)
            row選択条件 = intRowS
            col選択条件 = intColS
        ElseIf intCol >= 1 AndAlso intCol <= intColE AndAlso intRowTop <= intRowE Then
            SheetSpan(sheet, intRowOffset + intRowTop - 1, intCol - 1, intRowOffset + intRowE - 1, intColE - 1)
        End If
    End Sub

    Private Sub SheetSpan(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal r0 As Integer, ByVal c0 As Integer, ByVal r1 As Integer, ByVal c1 As Integer)
        r1 = Math.Min(r1, sheet.RowCount - 1)
        c1 = Math.Min(c1, sheet.ColumnCount - 1)
        If r0 < 0 OrElse c0 < 0 OrElse r1 < r0 OrElse c1 < c0 Then Exit Sub
        For r As Integer = r0 To r1
            For c As Integer = c0 To c1
                sheet.RemoveSpanCell(r, c)
            Next
        Next
        sheet.AddSpanCell(r0, c0, r1 - r0 + 1, c1 - c0 + 1)
        sheet.Cells(r0, c0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
        sheet.Cells(r0, c0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        SetAncherCellBorder(sheet, sheet.Cells(r0, c0))
    End Sub

    ''' <summary>
    ''' 外枠罫線: a joined cell is drawn with its anchor's border around the whole block, so the anchor takes
    ''' the right side of the block's last column and the bottom side of its last row from those cells
    ''' (left and top stay its own). The border objects are the sheet's own (ComplexBorder, whose four
    ''' sides are Left, Top, Right, Bottom); they are read and made late-bound, as the template gives them.
    ''' </summary>
    Public Sub SetAncherCellBorder(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal cell As FarPoint.Win.Spread.Cell)
        Dim r As Integer = cell.Row.Index
        Dim c As Integer = cell.Column.Index
        Dim rEnd As Integer = Math.Min(r + Math.Max(cell.RowSpan, 1) - 1, sheet.RowCount - 1)
        Dim cEnd As Integer = Math.Min(c + Math.Max(cell.ColumnSpan, 1) - 1, sheet.ColumnCount - 1)
        If rEnd = r AndAlso cEnd = c Then Exit Sub
        Dim objAnchor As Object = cell.Border
        Dim objRight As Object = sheet.Cells(r, cEnd).Border
        Dim objBottom As Object = sheet.Cells(rEnd, c).Border
        Dim objKind As Object = If(objAnchor, If(objRight, objBottom))
        If objKind Is Nothing Then Exit Sub
        Try
            Dim objNew As Object = Activator.CreateInstance(objKind.GetType(),
                                                            BorderSide(objAnchor, "Left"), BorderSide(objAnchor, "Top"),
                                                            BorderSide(objRight, "Right"), BorderSide(objBottom, "Bottom"))
            cell.Border = DirectCast(objNew, FarPoint.Win.IBorder)
        Catch ex As MissingMethodException
            ' A border kind that is not made of four sides keeps the anchor's own border.
        End Try
    End Sub

    ''' <summary>One side (Left, Top, Right, Bottom) of a sheet border; Nothing when there is no border or the kind has no sides.</summary>
    Private Shared Function BorderSide(ByVal objBorder As Object, ByVal strSide As String) As Object
        If objBorder Is Nothing Then Return Nothing
        Try
            Return CallByName(objBorder, strSide, CallType.Get)
        Catch ex As MissingMemberException
            Return Nothing
        End Try
    End Function

    ''' <summary>True when the side of a sheet border carries a line (a side object whose Style is not None).</summary>
    Private Shared Function SideRule(ByVal objBorder As Object, ByVal strSide As String) As Boolean
        Dim objSide As Object = BorderSide(objBorder, strSide)
        If objSide Is Nothing Then Return False
        If TypeOf objSide Is Boolean Then Return CBool(objSide)
        Try
            Return CallByName(objSide, "Style", CallType.Get).ToString <> "None"
        Catch ex As MissingMemberException
            Return False
        End Try
    End Function

#End Region

#Region "コード付替"

    ''' <summary>
    ''' Shows all of the code re-assignment tab: the pattern list (GcSSCodeTukekaePatern, laid out as the
    ''' pattern maintenance lays out its list) with the row of strコード付替パターンID made current, and that
    ''' pattern's definition in GcSSCodeTukekaeTeigi.
    ''' </summary>
    Private Sub GcSSCodeTukekaeHyoji_All(ByVal strコード付替パターンID As String, ByRef dicコード付替 As Dictionary(Of String, Object),
                                         ByVal lstT400 As List(Of DataSet_Sonota.T400Row))
        Dim intCodeTukekaeF As Integer = _intCodeTukekaeF
        _intCodeTukekaeF = 1
        Try
            Dim vmPatern As New H2_Insatu_ViewModelPatern
            If GcSSCodeTukekaePatern.ColumnCount <> 14 Then vmPatern.gcSSPaternitiran_Set("パターン", "コード付替パターン", GcSSCodeTukekaePatern)
            ' The list is filled and the pattern's row made current; an ID not in the list comes back empty.
            vmPatern.gcssPaternitiran_Disp(dicコード付替, GcSSCodeTukekaePatern, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai, strコード付替パターンID)
            _GcSSCodeTukekaePatern_Showed = True

            If String.IsNullOrEmpty(strコード付替パターンID) OrElse Not dicコード付替.ContainsKey(strコード付替パターンID) Then Exit Sub
            Dim dic As New SkClasses.Common.Dictionary
            Dim strコード付替定義 As String = dic.ValueGet(dicコード付替(strコード付替パターンID), "コード付替定義", "")
            Dim vm As New H2_Insatu_ViewModelCodeTukekae
            vm.CodeTukekaeHyoji(dicコード付替, strコード付替定義, Nothing, GcSSCodeTukekaeTeigi, CheckBox_CodeTukekae_Hyoji, CheckBox_CodeTukekae_Syanai,
                                TabControl1, TabItemCodeTukekae, strコード付替パターンID, "", lstT400)
            _strOldPatternID = strコード付替パターンID
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            _intCodeTukekaeF = intCodeTukekaeF
        End Try
    End Sub

    ''' <summary>
    ''' The pattern chosen in the combo box becomes the current row of the pattern list, so the list and
    ''' the pattern of the report (定義情報 コード付替パターンID, set by the caller) agree.
    ''' </summary>
    Private Sub CodeTukekaeSelectionUpdate(ByVal dic帳票パターン As Dictionary(Of String, Object), ByVal dicコード付替 As Dictionary(Of String, Object),
                                           ByVal strコード付替パターンID As String)
        If dicコード付替 Is Nothing OrElse Not dicコード付替.ContainsKey(strコード付替パターンID) Then Exit Sub
        CodeTukekaePaternRowSelect(strコード付替パターンID)
    End Sub

    Private Sub CodeTukekaePaternRowSelect(ByVal strコード付替パターンID As String)
        If GcSSCodeTukekaePatern.ColumnCount = 0 OrElse String.IsNullOrEmpty(strコード付替パターンID) Then Exit Sub
        For r As Integer = 0 To GcSSCodeTukekaePatern.RowCount - 1
            If CStr(GcSSCodeTukekaePatern(r, "パターンID").Value) = strコード付替パターンID Then
                GcSSCodeTukekaePatern.ActiveCellPosition = New CellPosition(r, "パターンID")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>A choice in a combo cell of the pattern list is taken into the cell at once.</summary>
    Private Sub gcspCodetukekaePatern_SelectionChanged(sender As Object, e As EventArgs)
        GcSSCodeTukekaePatern.CommitCellEdit(True)
    End Sub

    ''' <summary>A choice in a combo cell of the template list (GcSSTeigi) is taken into the cell at once.</summary>
    Private Sub gcsp_SelectionChanged(sender As Object, e As EventArgs)
        GcSSTeigi.CommitCellEdit(True)
    End Sub

#End Region

#Region "画面の学習 (ControlConfig)"

    Private Function ConfigFormName() As String
        Return If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
    End Function

    ''' <summary>Before a grid is built again, its present column layout is kept in the learned values (once it was shown).</summary>
    Private Sub GcSpreadGrid_ConfigDataUpdate(ByVal gcss As GcSpreadGrid, ByVal blnShowed As Boolean)
        If Not blnShowed Then Exit Sub
        Dim manager As New ControlConfigManager With {.configsorce = If(_ConfigSource, New List(Of ControlPropertyConfig))}
        manager.ConfigUpdate(ConfigFormName(), "", gcss, True)
        _ConfigSource = manager.configsorce.ToList
    End Sub

    ''' <summary>
    ''' After a grid was built: the first time, its layout as built is its default (for 学習のクリア); the
    ''' learned layout is then given to it.
    ''' </summary>
    Private Sub GcSpreadGrid_ConfigDataSet(ByVal gcss As GcSpreadGrid, ByVal blnShowed As Boolean)
        Dim manager As New ControlConfigManager
        If Not blnShowed Then
            manager.configsorce = If(_defultConfigSource, New List(Of ControlPropertyConfig))
            manager.ConfigUpdate(ConfigFormName(), "", gcss, True)
            _defultConfigSource = manager.configsorce.ToList
        End If
        manager.configsorce = If(_ConfigSource, New List(Of ControlPropertyConfig))
        manager.ControlPropertySet(ConfigFormName(), "", gcss)
    End Sub

    ''' <summary>The height the user gave the template list (pattern change open) is kept in the learned values.</summary>
    Private Sub Definition_ConfigDataUpdate(ByVal rowDefinition As RowDefinition, ByVal blnOpen As Boolean?)
        If blnOpen <> True OrElse rowDefinition.ActualHeight <= 0 Then Exit Sub
        Dim manager As New ControlConfigManager With {.configsorce = If(_ConfigSource, New List(Of ControlPropertyConfig))}
        manager.SetConfigDataValue(ConfigFormName(), "", rowDefinition.Name, "Height", rowDefinition.ActualHeight.ToString(Globalization.CultureInfo.InvariantCulture))
        _ConfigSource = manager.configsorce.ToList
    End Sub

    ''' <summary>When the template list is opened, it takes the height kept by Definition_ConfigDataUpdate.</summary>
    Private Sub Definition_ConfigDataSet(ByVal rowDefinition As RowDefinition)
        If _ConfigSource Is Nothing Then Exit Sub
        Dim manager As New ControlConfigManager With {.configsorce = _ConfigSource}
        Dim dblHeight As Double
        If Double.TryParse(CStr(manager.GetConfigDataValue(ConfigFormName(), "", rowDefinition.Name, "Height", "")), Globalization.NumberStyles.Float,
                           Globalization.CultureInfo.InvariantCulture, dblHeight) AndAlso dblHeight > 0 Then
            rowDefinition.Height = New GridLength(dblHeight)
        End If
    End Sub

    ''' <summary>
    ''' 学習のクリア: the stored settings file of the window is removed and the window and its grids go back
    ''' to the defaults kept at load.
    ''' </summary>
    Private Sub ControlConfigInitialize()
        If _GakusyuPath Is Nothing Then
            Dim vmPath As New H2Classes.ViewModel.ViewModel_Path
            _GakusyuPath = Path.Combine(vmPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")
        End If
        Dim strFile As String = ControlConfigManager.ConfigFilePath(ConfigFormName(), "", _GakusyuPath)
        If File.Exists(strFile) Then File.Delete(strFile)
        _ConfigSource = If(_defultConfigSource Is Nothing, New List(Of ControlPropertyConfig), New List(Of ControlPropertyConfig)(_defultConfigSource))
        Dim manager As New ControlConfigManager With {.configsorce = _ConfigSource}
        manager.AllControlPropertySet(Me, "")
    End Sub

#End Region

#Region "広島県新様式内訳書"

    ''' <summary>
    ''' Before output: every input item of the cover (the free items of the cover template with a cell)
    ''' must be filled on the cover sheet. The empty ones are named in strTitle; False when there are any.
    ''' </summary>
    Private Function CheckHiroshimaUtiwakeHyoshiInputValue(ByVal gcss As GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty, ByRef strTitle As String) As Boolean
        strTitle = ""
        If _H2_InsatuSttei_UC1_Hiroshima Is Nothing Then Return True
        Dim komoku As GcSpreadGrid = _H2_InsatuSttei_UC1_Hiroshima.GcSSNiniKomoku
        Dim lst未入力 As New List(Of String)
        For n As Integer = 0 To komoku.RowCount - 1
            Dim str座標 As String = CStr(komoku(n, "座標").Value)
            If String.IsNullOrWhiteSpace(str座標) Then Continue For
            ' 座標 is "col:row" (1-based), the first one when several are given.
            Dim s() As String = Split(Split(str座標, ",")(0), ":")
            Dim intCol, intRow As Integer
            If s.Length < 2 OrElse Not Integer.TryParse(s(0), intCol) OrElse Not Integer.TryParse(s(1), intRow) Then Continue For
            If intRow < 1 OrElse intRow > gcss.RowCount OrElse intCol < 1 OrElse intCol > gcss.ColumnCount Then Continue For
            Dim v As Object = gcss(intRow - 1, intCol - 1).Value
            If v Is Nothing OrElse String.IsNullOrWhiteSpace(CStr(v)) Then lst未入力.Add(CStr(komoku(n, "項目名").Value))
        Next
        If lst未入力.Count = 0 Then Return True
        strTitle = If(recTemplateProperty IsNot Nothing, "【" & recTemplateProperty.テンプレート名 & "】", "") &
                   "次の項目が入力されていません。" & vbCrLf & "　" & String.Join(vbCrLf & "　", lst未入力)
        Return False
    End Function

    ''' <summary>
    ''' The files written for the new-form breakdown ("[,]"-joined) are shown together in the Excel window,
    ''' which previews, prints or saves them under strSaveFileName (as the other outputs of the window).
    ''' </summary>
    Private Sub exportPreviewOmnibusWindow2(ByVal strMode As String, ByVal strPageFilePath As String, ByVal strSaveFileName As String)
        ' The Excel window takes its file list comma-separated.
        Disp_Preview_Excel(strMode, Replace(strPageFilePath, "[,]", ","), strSaveFileName, "", _lstTemplateProperty)
    End Sub

    ''' <summary>明細出力の初期化: every detail row of the breakdown is ticked for output again.</summary>
    Private Sub Hiroshima_Meisaioutputcheck_InitializeExecute(sender As Object, e As ExecutedRoutedEventArgs)
        If _HirosimaUtiwakeData Is Nothing Then Exit Sub
        _InputMeisaiOutputCkeckbox = True
        Try
            For r As Integer = 0 To GcSS_Hiroshima00.RowCount - 1
                If TypeOf GcSS_Hiroshima00.Cells(r, 0).CellType Is CheckBoxCellType AndAlso
                   Not (GcSS_Hiroshima00.Cells(r, 0).Value IsNot Nothing AndAlso CBool(GcSS_Hiroshima00.Cells(r, 0).Value)) Then
                    GcSS_Hiroshima00.Cells(r, 0).Value = True
                    HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(r, True)
                    _intHiroshimaEditF = 1
                End If
            Next
        Finally
            _InputMeisaiOutputCkeckbox = False
        End Try
    End Sub

    Private Sub CanHiroshima_Meisaioutputcheck_InitializeExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = _HirosimaUtiwakeData IsNot Nothing AndAlso GcSS_Hiroshima00.RowCount > 0
    End Sub

#End Region

End Class
