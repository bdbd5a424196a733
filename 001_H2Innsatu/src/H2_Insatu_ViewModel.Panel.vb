Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports Microsoft.Windows.Controls.Ribbon
Imports SkClasses.Common.SkStringMath

''' <summary>
''' Members of H2_Insatu_ViewModel that the print window calls and no file held: loading the design document,
''' the pattern lists, the report pattern and its ribbon buttons, the panels of the window, the page offset of a
''' report and the drag-fill of the table list.
''' </summary>
Partial Public Class H2_Insatu_ViewModel

    ''' <summary>The pattern list of a pattern combo box: the 006 pattern view model over the patterns of dic帳票.</summary>
    Public Function Select_View_ComboBox_listSet(ByVal ComboBox As H2.Select.Select_View_ComboBox, ByVal dic帳票 As Dictionary(Of String, Object)) As Boolean
        Try
            ComboBox.ViewModel = New H2.Select.Select_ViewModel_CyouhyouPattern(dic帳票)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads design document intSekeisyoNo (Read_Sekeisyo in print mode, from the design database or the work
    ''' database by blnSekkeisyo_Data), takes its lines (recU030_Kijyun gets the document's header row) and splits them
    ''' by estimate (Load_Sekeisyo_Kijyun_Taisyo). The Hiroshima flag (its tab is open) loads the same lines.
    ''' </summary>
    Public Function Load_Sekeisyo(ByVal intSekeisyoNo As Integer, ByVal int基準枠 As Integer, ByVal intSekisanNo() As Integer,
                                  ByRef int積算検索実指示() As Integer, ByRef recU030_Kijyun As Object,
                                  ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                  ByRef dsSekkeisyo As DataSet_Sekkeisyo, ByRef dsSagyo As DataSet_Sagyo,
                                  ByRef dic定数 As Dictionary(Of String, Object), ByRef dicL005 As Dictionary(Of Integer, String),
                                  ByVal strCS_Sekkeisyo As String, ByVal strCS_Sagyo As String, ByVal blnSekkeisyo_Data As Boolean,
                                  ByVal blnHiroshima As Boolean) As Boolean
        Try
            If dsSekkeisyo Is Nothing Then dsSekkeisyo = New DataSet_Sekkeisyo
            If dsSagyo Is Nothing Then dsSagyo = New DataSet_Sagyo
            If lstU000_U040_Kijyun Is Nothing Then lstU000_U040_Kijyun = New List(Of Row_U000_U040)
            If lstU000_U040_Taisyo Is Nothing Then lstU000_U040_Taisyo = New List(Of Row_U000_U040)
            If dicL005 Is Nothing Then dicL005 = New Dictionary(Of Integer, String)
            RaiseEvent ProgressBaer_changed(5, "5%")

            Dim L000 As Integer = intSekeisyoNo
            If Not Read_Sekeisyo("印刷", L000, New DataManager_Sekkeisyo(strCS_Sekkeisyo), New DataManager_Sagyo(strCS_Sagyo), blnSekkeisyo_Data, dsSekkeisyo, dsSagyo) Then Return False
            RaiseEvent ProgressBaer_changed(30, "30%")

            Dim lstAll As New List(Of Row_U000_U040)
            Dim vmInnsatu As New Innsatu_ViewModel
            If blnSekkeisyo_Data Then
                If Not vmInnsatu.GetList_T000_T040_L000(dsSekkeisyo, lstAll, L000) Then Return False
                recU030_Kijyun = dsSekkeisyo.T030.FirstOrDefault(Function(r) r.L000_設計書No = L000)
            Else
                If Not vmInnsatu.GetList_U000_U040_L000(dsSagyo, lstAll, L000) Then Return False
                recU030_Kijyun = dsSagyo.U030.FirstOrDefault(Function(r) r.L000_設計書No = L000)
            End If
            RaiseEvent ProgressBaer_changed(60, "60%")

            Load_Sekeisyo_Kijyun_Taisyo(lstAll, L000, int基準枠, intSekisanNo, int積算検索実指示, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dic定数, dicL005)
            RaiseEvent ProgressBaer_changed(100, "100%")
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits the lines lstAll of design document L000 by estimate: the base estimate (intSekisanNo(0), else the first
    ''' estimate of the document) into lstU000_U040_Kijyun and the compared one (intSekisanNo(1), none for -1) into
    ''' lstU000_U040_Taisyo; with 基準枠 2 the two swap. int積算検索実指示 gets the estimate numbers used. The offsets of
    ''' the 高度化 estimates are applied (Load_Sekeisyo_Sub). dicL005 gets, for each 設計書階引用ID, the indexes of the
    ''' base lines that share it ("i,j,..") and, under ID + 1000000, those of the compared lines. dic定数 gets 設計書No,
    ''' 積算No, 基準枠, 基準積算 (the estimate of the base lines) and 積算枠1/積算枠2 (the estimate numbers, "使用しない" for
    ''' none), as GetSekisamMode writes them and the Option settings read them.
    ''' </summary>
    Public Sub Load_Sekeisyo_Kijyun_Taisyo(ByVal lstAll As List(Of Row_U000_U040), ByVal L000 As Integer, ByVal int基準枠 As Integer,
                                          ByVal intSekisanNo() As Integer, ByRef int積算検索実指示() As Integer,
                                          ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                          ByVal dic定数 As Dictionary(Of String, Object), ByVal dicL005 As Dictionary(Of Integer, String))
        Dim lstSekisanNo As List(Of Integer) = lstAll.Where(Function(r) r.U040_L001_積算No.HasValue).Select(Function(r) r.U040_L001_積算No.Value).Distinct().OrderBy(Function(n) n).ToList()
        If int積算検索実指示 Is Nothing OrElse int積算検索実指示.Length < 2 Then int積算検索実指示 = New Integer() {-1, -1}
        Dim intNo0 As Integer = If(intSekisanNo IsNot Nothing AndAlso intSekisanNo.Length > 0 AndAlso intSekisanNo(0) > -1, intSekisanNo(0), If(lstSekisanNo.Count > 0, lstSekisanNo(0), -1))
        Dim intNo1 As Integer = If(intSekisanNo IsNot Nothing AndAlso intSekisanNo.Length > 1, intSekisanNo(1), -1)
        int積算検索実指示(0) = intNo0
        int積算検索実指示(1) = intNo1

        Dim lst0 As List(Of Row_U000_U040) = lstAll.Where(Function(r) r.U040_L001_積算No.GetValueOrDefault(-1) = intNo0).ToList()
        Dim lst1 As List(Of Row_U000_U040) = If(intNo1 > -1, lstAll.Where(Function(r) r.U040_L001_積算No.GetValueOrDefault(-1) = intNo1).ToList(), New List(Of Row_U000_U040))
        Load_Sekeisyo_Sub(lst0)
        Load_Sekeisyo_Sub(lst1)
        lstU000_U040_Kijyun.Clear()
        lstU000_U040_Taisyo.Clear()
        If int基準枠 = 2 AndAlso lst1.Count > 0 Then
            lstU000_U040_Kijyun.AddRange(lst1)
            lstU000_U040_Taisyo.AddRange(lst0)
        Else
            lstU000_U040_Kijyun.AddRange(lst0)
            lstU000_U040_Taisyo.AddRange(lst1)
        End If

        dicL005.Clear()
        For Each pair In {New With {.lst = lstU000_U040_Kijyun, .add = 0}, New With {.lst = lstU000_U040_Taisyo, .add = 1000000}}
            For i As Integer = 0 To pair.lst.Count - 1
                If Not pair.lst(i).U000_L005_設計書階引用ID.HasValue Then Continue For
                Dim key As Integer = pair.lst(i).U000_L005_設計書階引用ID.Value + pair.add
                dicL005(key) = If(dicL005.ContainsKey(key), dicL005(key) & ",", "") & i.ToString
            Next
        Next
        Dim dic As New SkClasses.Common.Dictionary
        dic.ValueSet(dic定数, "設計書No", L000)
        dic.ValueSet(dic定数, "積算No", intNo0)
        dic.ValueSet(dic定数, "基準枠", int基準枠)
        dic.ValueSet(dic定数, "基準積算", If(int基準枠 = 2 AndAlso lst1.Count > 0, intNo1, intNo0))
        dic.ValueSet(dic定数, "積算枠1", If(intNo0 = -1, "使用しない", intNo0.ToString))
        dic.ValueSet(dic定数, "積算枠2", If(intNo1 = -1, "使用しない", intNo1.ToString))
    End Sub

    ''' <summary>The ribbon button of the report at intNo (RibbonButton01_&lt;intNo+5&gt;_04) in the 帳票 group.</summary>
    Private Function CyohyoButton(ByVal Ribbon As Object, ByVal intNo As Integer) As RibbonButton
        If Ribbon Is Nothing Then Return Nothing
        Return TryCast(CType(Ribbon, FrameworkElement).FindName("RibbonButton01_" & (intNo + 5).ToString("D2") & "_04"), RibbonButton)
    End Function

    ''' <summary>
    ''' The ribbon button of the report at intNo: shown with the template's name (a page suffix "-P.n" set by the
    ''' preview is kept) and its output flag in Tag ("出力=True").
    ''' </summary>
    Public Function RibbonCyohyoSet(ByVal intNo As Integer, ByVal recTemplateProperty As TemplateProperty, ByVal Ribbon As Object,
                                    ByVal dicPageKomokuAll As Dictionary(Of String, Object)) As Boolean
        Try
            Dim btn As RibbonButton = CyohyoButton(Ribbon, intNo)
            If btn Is Nothing Then Return False
            Dim strLabel As String = CStr(If(btn.Label, ""))
            Dim strPage As String = If(strLabel.Contains("-P."), strLabel.Substring(strLabel.LastIndexOf("-P.")), "")
            btn.Label = recTemplateProperty.テンプレート名 & strPage
            Dim sd As New SkStringData
            btn.Tag = sd.PrmSet(CStr(If(btn.Tag, "")), "出力=" & CStr(If(recTemplateProperty.出力, "False")))
            btn.Visibility = Visibility.Visible
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Switches the output mode (RibbonButtonAll: 単独出力 ⇄ 一括出力; in 一括出力 its "_2.png" image, which the report
    ''' buttons read to toggle their 出力 check; in 単独出力 its "_3.png" image, for which they start Excel) and sets the
    ''' ribbon for it: one report button per template of the pattern (the others hidden) and the output buttons (preview,
    ''' printer, Excel, PDF) enabled while it has reports.
    ''' </summary>
    Public Function RibbonButtonAll_Checked(ByVal RibbonGroup_StuturyokuSaki As RibbonGroup, ByVal RibbonButtonAll As RibbonButton,
                                            ByVal RibbonButton_Preview As RibbonButton, ByVal RibbonButton_Printer As RibbonButton,
                                            ByVal RibbonButton_Excel As RibbonButton, ByVal RibbonButton_PDF As RibbonButton,
                                            ByVal lstTemplateProperty As List(Of TemplateProperty), ByVal Ribbon As Object,
                                            ByVal dicPageKomokuAll As Dictionary(Of String, Object), ByVal Group01_01 As RibbonGroup) As Boolean
        Try
            Dim blnAll As Boolean = CStr(RibbonButtonAll.Label) <> "一括出力"
            Dim strImage As String = If(blnAll, "Chohyo_32px_2", "Chohyo_32px_3")
            Dim rc As New H2Classes.WPF.Design.ResourceManager
            Dim sd As New SkStringData
            RibbonButtonAll.Label = If(blnAll, "一括出力", "単独出力")
            RibbonButtonAll.Tag = sd.PrmSet(sd.PrmSet(CStr(If(RibbonButtonAll.Tag, "")), "LargeImageSource=" & strImage & ".png"), "SmallImageSource=" & strImage & ".png")
            RibbonButtonAll.LargeImageSource = rc.CreateBitmapSource(strImage)
            RibbonButtonAll.SmallImageSource = rc.CreateBitmapSource(strImage)
            Dim intCount As Integer = If(lstTemplateProperty Is Nothing, 0, lstTemplateProperty.Count)
            For i As Integer = 0 To 9
                Dim btn As RibbonButton = CyohyoButton(Ribbon, i)
                If btn Is Nothing Then Continue For
                If i < intCount Then
                    RibbonCyohyoSet(i, lstTemplateProperty(i), Ribbon, dicPageKomokuAll)
                Else
                    btn.Visibility = Visibility.Collapsed
                End If
            Next
            For Each b As RibbonButton In {RibbonButton_Preview, RibbonButton_Printer, RibbonButton_Excel, RibbonButton_PDF}
                If b IsNot Nothing Then b.IsEnabled = intCount > 0
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the report pattern strパターンID: its templates into lstTemplateProperty and their IDs into strTemplateID,
    ''' each template's row of the template list (GcSSTeigi) and ribbon button, the template names on the preview
    ''' tabs (TabItem_01..), and the pattern ID into dic定数.
    ''' </summary>
    Public Function setPrintPatern(ByVal strパターンID As String, ByVal dic帳票 As Dictionary(Of String, Object),
                                   ByRef dic定数 As Dictionary(Of String, Object), ByRef lstTemplateProperty As List(Of TemplateProperty),
                                   ByRef strTemplateID() As String, ByVal TabControl1 As TabControl, ByVal Ribbon As Object,
                                   ByVal gPreviewPath As String, ByVal GcSSTeigi As GcSpreadGrid,
                                   ByRef dicPageKomokuAll As Dictionary(Of String, Object)) As Boolean
        Try
            If dic帳票 Is Nothing OrElse String.IsNullOrEmpty(strパターンID) OrElse Not dic帳票.ContainsKey(strパターンID) Then Return False
            Dim dic帳票パターン = TryCast(dic帳票(strパターンID), Dictionary(Of String, Object))
            lstTemplateproperty_Set(dic帳票パターン, strTemplateID, lstTemplateProperty, Ribbon, dicPageKomokuAll)
            Dim dic As New SkClasses.Common.Dictionary
            dic.ValueSet(dic定数, "パターンID", strパターンID)
            Dim vmPatern As New H2_Insatu_ViewModelPatern
            For i As Integer = 0 To lstTemplateProperty.Count - 1
                Dim rec As TemplateProperty = lstTemplateProperty(i)
                Dim dic単票定義 As Dictionary(Of String, Object) = Nothing
                If rec.テンプレートID IsNot Nothing AndAlso dic帳票パターン.ContainsKey(rec.テンプレートID) Then dic単票定義 = TryCast(dic帳票パターン(rec.テンプレートID), Dictionary(Of String, Object))
                If GcSSTeigi IsNot Nothing AndAlso dic単票定義 IsNot Nothing AndAlso i < GcSSTeigi.RowCount Then
                    vmPatern.gcSSTeigiSentaku_Set_sub(i, rec, GcSSTeigi, dic単票定義)
                End If
                RibbonCyohyoSet(i, rec, Ribbon, dicPageKomokuAll)
                If TabControl1 IsNot Nothing Then
                    Dim tab = TryCast(TabControl1.FindName("TabItem_" & (i + 1).ToString("D2")), TabItem)
                    If tab IsNot Nothing Then tab.Header = rec.テンプレート名
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A pattern chosen in a pattern combo box (the 006 pattern box, or a plain combo box by its SelectedValue; strパターンID
    ''' itself when ComboBox is Nothing) becomes the report
    ''' pattern: its code re-assignment pattern, the captions, and the pattern's templates (setPrintPatern; the page
    ''' lists of the previous pattern are dropped).
    ''' </summary>
    Public Function ComboBox_ChyohyoPaternSelectionChanged(ByVal ComboBox As Object, ByRef strパターンID As String,
                                                           ByRef strコード付替パターンID As String,
                                                           ByVal dic帳票 As Dictionary(Of String, Object), ByVal dicコード付替 As Dictionary(Of String, Object),
                                                           ByRef dic定数 As Dictionary(Of String, Object),
                                                           ByVal TextBlock_ChyohyoPatern As TextBlock, ByVal TextBlock_CodeTukekaePatern As TextBlock,
                                                           ByVal TextBlock_ChyohyoPaternBiko As TextBlock, ByVal gPreviewPath As String,
                                                           ByVal GcSSTeigi As GcSpreadGrid, ByVal TabControl1 As TabControl, ByVal Ribbon As Object,
                                                           ByVal TextBlock_ChyohyoPaternMei As TextBlock,
                                                           ByRef lstTemplateProperty As List(Of TemplateProperty), ByRef strTemplateID() As String,
                                                           ByVal intSekisanNo() As Integer, ByRef dicPageKomokuAll As Dictionary(Of String, Object),
                                                           ByRef int印刷枠変更F As Integer) As Boolean
        Try
            Dim sel = TryCast(ComboBox, H2.Select.Select_View_ComboBox)
            Dim cmb = TryCast(ComboBox, System.Windows.Controls.ComboBox)
            If sel IsNot Nothing AndAlso sel.SelectedItem IsNot Nothing Then
                strパターンID = sel.SelectedItem.ID
            ElseIf cmb IsNot Nothing AndAlso cmb.SelectedValue IsNot Nothing Then
                strパターンID = CStr(cmb.SelectedValue)
            End If
            If dic帳票 Is Nothing OrElse String.IsNullOrEmpty(strパターンID) OrElse Not dic帳票.ContainsKey(strパターンID) Then Return False
            If Not CodeTuekekaePatern_Set(strパターンID, strコード付替パターンID, dic帳票, dicコード付替) Then Return False
            Dim dicコード付替パターン As Dictionary(Of String, Object) = Nothing
            If dicコード付替 IsNot Nothing AndAlso Not String.IsNullOrEmpty(strコード付替パターンID) AndAlso dicコード付替.ContainsKey(strコード付替パターンID) Then
                dicコード付替パターン = TryCast(dicコード付替(strコード付替パターンID), Dictionary(Of String, Object))
            End If
            chyohyoPaternmei(TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPatern, TextBlock_ChyohyoPaternMei, TextBlock_ChyohyoPaternBiko,
                             TryCast(dic帳票(strパターンID), Dictionary(Of String, Object)), dicコード付替パターン)
            If dicPageKomokuAll IsNot Nothing Then dicPageKomokuAll.Clear()
            Return setPrintPatern(strパターンID, dic帳票, dic定数, lstTemplateProperty, strTemplateID, TabControl1, Ribbon, gPreviewPath, GcSSTeigi, dicPageKomokuAll)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The page offset of the report at intNo: the pages of the reports before it that are output (出力 True) and have
    ''' been laid out (their page lists in dicPageKomokuAll; a cover counts one page) go to intRuisekiPageNo.
    ''' </summary>
    Public Function CyohyoPageKeisan(ByRef intRuisekiPageNo As Integer, ByVal intNo As Integer, ByVal lstTemplateProperty As List(Of TemplateProperty),
                                     ByVal TabControl1 As TabControl, ByVal dicPageKomokuAll As Dictionary(Of String, Object)) As Boolean
        Try
            intRuisekiPageNo = 0
            Dim vmHyoji As New H2_Insatu_ViewModelHyoji
            For i As Integer = 0 To Math.Min(intNo, lstTemplateProperty.Count) - 1
                Dim rec As TemplateProperty = lstTemplateProperty(i)
                If LCase(CStr(If(rec.出力, ""))) <> "true" Then Continue For
                If CInt(Val(rec.帳票種類)) = 0 Then
                    intRuisekiPageNo += 1
                ElseIf dicPageKomokuAll IsNot Nothing Then
                    intRuisekiPageNo += vmHyoji.GetHukusuTankahyoPageCount(rec, dicPageKomokuAll)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the panels of the print window for its state: intMode -2 is the table list (全表一覧: page, zoom and guide
    ''' panels hidden), otherwise a report's preview (recTemplateProperty; page scroll over its pages, zoom, the
    ''' 工種別 check box for a 工種別内訳 report) or, with no report, the starting guide. The progress panel is hidden.
    ''' </summary>
    Public Function Disp_Panel(ByVal intMode As Integer, ByVal recTemplateProperty As TemplateProperty,
                               ByVal ScrollBar_Cyohyo As System.Windows.Controls.Primitives.ScrollBar,
                               ByVal StackPanel_PageShitei As StackPanel, ByVal StackPanel_Syukusyaku As StackPanel,
                               ByVal StackPanel_PreviewGaido As StackPanel, ByVal StackPanel_progress As StackPanel,
                               ByVal TabControl0 As TabControl, ByVal TabControl1 As TabControl,
                               ByVal dicPageKomokuAll As Dictionary(Of String, Object), ByVal StackPanel_ChyohyoPatern As StackPanel,
                               ByVal CheckBox_Kosyubetu As CheckBox, ByVal ToggleButton_Hyojikirikae As System.Windows.Controls.Primitives.ToggleButton,
                               ByVal GcSS_00 As GcSpreadGrid, ByVal StackPanel_Statusbar As StackPanel,
                               ByVal dicItiranPageNo As Dictionary(Of String, Integer)) As Boolean
        Try
            If StackPanel_progress IsNot Nothing Then StackPanel_progress.Visibility = Visibility.Collapsed
            Dim blnPreview As Boolean = intMode <> -2 AndAlso recTemplateProperty IsNot Nothing
            StackPanel_PageShitei.Visibility = If(blnPreview, Visibility.Visible, Visibility.Collapsed)
            StackPanel_Syukusyaku.Visibility = If(blnPreview, Visibility.Visible, Visibility.Collapsed)
            StackPanel_PreviewGaido.Visibility = If(intMode <> -2 AndAlso recTemplateProperty Is Nothing, Visibility.Visible, Visibility.Collapsed)
            If StackPanel_ChyohyoPatern IsNot Nothing Then StackPanel_ChyohyoPatern.Visibility = Visibility.Visible
            If StackPanel_Statusbar IsNot Nothing Then StackPanel_Statusbar.Visibility = Visibility.Visible
            If CheckBox_Kosyubetu IsNot Nothing Then
                CheckBox_Kosyubetu.Visibility = If(blnPreview AndAlso CInt(Val(recTemplateProperty.帳票種類)) = 1, Visibility.Visible, Visibility.Collapsed)
            End If
            If intMode = -2 AndAlso TabControl1 IsNot Nothing Then TabControl1.SelectedIndex = 0
            If blnPreview AndAlso ScrollBar_Cyohyo IsNot Nothing Then
                Dim intPages As Integer = 0
                If dicPageKomokuAll IsNot Nothing Then intPages = New H2_Insatu_ViewModelHyoji().GetHukusuTankahyoPageCount(recTemplateProperty, dicPageKomokuAll)
                ScrollBar_Cyohyo.Minimum = 1
                ScrollBar_Cyohyo.Maximum = Math.Max(1, intPages)
                Dim intPage As Integer = 1
                If dicItiranPageNo IsNot Nothing AndAlso dicItiranPageNo.ContainsKey(If(recTemplateProperty.テンプレートID, "")) Then intPage = dicItiranPageNo(recTemplateProperty.テンプレートID)
                ScrollBar_Cyohyo.Value = Math.Min(Math.Max(1, intPage), ScrollBar_Cyohyo.Maximum)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' After a drag-fill in the table list: the filled cells take the value of the dragged row (intRow) in their
    ''' column, and a filled コード or 明細備考 is stored as an edit of that row would be (CodeUpdate as 手入力,
    ''' MeisaiBikoUpdate).
    ''' </summary>
    Public Sub DragFillMoji(ByVal GcSS_00 As GcSpreadGrid, ByVal e As GrapeCity.Windows.SpreadGrid.DragEventArgs, ByVal intRow As Integer,
                            ByRef lstU000_U040_Kijyun As List(Of Row_U000_U040), ByRef lstU000_U040_Taisyo As List(Of Row_U000_U040),
                            ByRef lstZenhyoList As List(Of ZenhyoList), ByRef lstTreeView_Model As List(Of TreeView_Model),
                            ByVal RibbonComboBox_TreeHeder_Text As String, ByVal TabControl1 As TabControl,
                            ByVal lstTemplateProperty As List(Of TemplateProperty), ByVal dicL005 As Dictionary(Of Integer, String))
        Try
            If GcSS_00 Is Nothing OrElse e Is Nothing OrElse e.ToRange Is Nothing OrElse intRow < 0 Then Exit Sub
            Dim r = e.ToRange
            For row As Integer = r.Row To r.Row + r.RowCount - 1
                If row = intRow Then Continue For
                For col As Integer = r.Column To r.Column + r.ColumnCount - 1
                    GcSS_00.Cells(row, col).Value = GcSS_00.Cells(intRow, col).Value
                    Select Case GcSS_00.Columns(col).Name
                        Case "コード"
                            CodeUpdate("手入力", GcSS_00, row, CStr(GcSS_00.Cells(row, col).Value), lstU000_U040_Kijyun, lstU000_U040_Taisyo, lstZenhyoList,
                                       lstTreeView_Model, RibbonComboBox_TreeHeder_Text, TabControl1, lstTemplateProperty, dicL005)
                        Case "明細備考"
                            MeisaiBikoUpdate(GcSS_00, row, lstU000_U040_Kijyun, lstZenhyoList)
                    End Select
                Next
            Next
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

End Class
