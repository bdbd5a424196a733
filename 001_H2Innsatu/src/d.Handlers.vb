Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Threading
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Gakusyu

''' <summary>
''' Handlers of the print window d that the markup names and no file of the part held, and the
''' members the other pieces of d call (ControlConfig*, RibbonButtonSyuryo, Progress_Change,
''' HiroshimaUtiwakeSave). Each one is written from its callers and from the neighbouring code.
''' </summary>
Partial Public Class d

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

End Class
