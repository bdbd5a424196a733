Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports System.IO.Compression
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Windows.SpreadGrid
Partial Public Class H2_Insatu
    Inherits Window

    ''' <summary>
    ''' Builds the whole preview in one pass: it loads the design data, picks the report kind, and
    ''' fills the main sheet (GcSS_Hiroshima00), the labour sheet (GcSS_Hiroshima01), the cover
    ''' sheet and, when a second template exists, the pledge sheet. Any exception skips the
    ''' remaining steps and is only logged by the outer Catch, so a failure can leave some sheets
    ''' filled and others not.
    ''' </summary>
    Private Sub Disp_Preview_Hiroshima()
        Dim blnPanternMode変更 As Boolean = False
        Dim c As TemplateProperty
        Dim dic定数 As New Dictionary
        Dim sd As New SkStringData
        Dim ViewModelHyoji As New H2_Insatu_ViewModelHyoji With {._dic定数 = _dic定数, ._dic追加項目 = _dic追加項目}
        Dim frTemplatePropertyAll As New List(Of TemplateProperty)
        Try
            ' Caps the description text at 100 units of height.
            TextBlock_HiroshimaSetumei.MaxHeight = 100
            ' Only the values 0 and 8 enter the build; any other value of _intSakuseiHiroshimaF
            ' skips the method entirely. A finished build sets 8, so calling again rebuilds the
            ' preview, while 0 also runs the 基準枠 step below.
            If _intSakuseiHiroshimaF = 0 OrElse _intSakuseiHiroshimaF = 8 Then


                ' The data object is created lazily so that every member read below has an
                ' instance to work on.
                If _HirosimaUtiwakeData Is Nothing Then
                    _HirosimaUtiwakeData = New H2_HiroshimaUtiwake
                End If

                TextBlock_HiroshimaSetumei.Text = _HirosimaUtiwakeData.広島県新様式内訳書説明
                _HirosimaUtiwakeData.AutoSet最低賃金 = RibbonCheckBox_HiroshimaUtiwake_RoumuIni.IsChecked
                ' The default is written only while the setting is empty, so a value the user has
                ' already stored is kept.
                If _HirosimaUtiwakeData.Get設定値("経費明細の追加明細出力初期値") = "" Then
                    _HirosimaUtiwakeData.Set設定値("経費明細の追加明細出力初期値", "出力する")
                End If
                '2022/06/24②
                If _intSakuseiHiroshimaF = 0 Then
                    ' On the first build (flag 0), 基準枠 is forced to 1 before GetSekisamMode reads
                    ' _dic定数, and Load_Sekeisyo below receives the same 基準枠 value.
                    _dic定数("基準枠") = 1
                    _H2_Insatu_ViewModel1.GetSekisamMode(_dic定数, _intSekisanNo)
                End If
                '作成帳票の種類を決定
                _HirosimaUtiwakeData.Is広島市経費区分出力 = _HirosimaUtiwakeData.広島市経費区分Check(_dsSekkeisyo, _dsSagyo, Global_Variable.Sekkeisyo_Data, _intSekisanNo)

                ' Auto-detection is replaced only when the 広島市 check returned False, and only for
                ' the three kinds listed in the Select. Any other result from Check経費区分 leaves
                ' 帳票種類 at 自動判別. Each replacement is logged as a warning so the chosen kind can be
                ' traced.
                If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.自動判別 AndAlso
                    _HirosimaUtiwakeData.Is広島市経費区分出力 = False Then
                    Select Case _HirosimaUtiwakeData.Check経費区分(_dsSekkeisyo, _dsSagyo, Global_Variable.Sekkeisyo_Data, _intSekisanNo)
                        Case 広島県内訳書種類.農林
                            myFilelog.Append("帳票種類判別で農林選択", EventLogEntryType.Warning, 2)
                            _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.農林
                        Case 広島県内訳書種類.治山林道
                            myFilelog.Append("帳票種類判別で治山林道選択", EventLogEntryType.Warning, 2)
                            _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.治山林道
                        Case 広島県内訳書種類.電気通信
                            myFilelog.Append("帳票種類判別で電気通信選択", EventLogEntryType.Warning, 2)
                            _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.電気通信
                    End Select
                End If

                ' For the three 福山市 kinds the header lock is switched off before
                ' Disp_Preview_Hiroshima_SSSet reads this checkbox further down.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水, 広島県内訳書種類.福山市水道
                        RibbonCheckBox_HiroshimaUtiwake_HeaderLock.IsChecked = False

                End Select
                '基準、対象工種のＵ000を取得
                If _lstU000_U040_Kijyun.Count = 0 And _lstU000_U040_Taisyo.Count = 0 Then
                    'ProgressBaer Start
                    AddHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
                    ' Progress handlers from both the view model and this window are attached only
                    ' for the duration of the load and removed again afterwards, so repeated loads
                    ' do not stack duplicate handlers. The data is loaded only when both U000
                    ' lists are still empty.
                    AddHandler ProgressBaer_changed, AddressOf Progress_Change
                    TextBlock_ProgressEscText.Visibility = Visibility.Collapsed
                    StackPanel_progress.Visibility = Visibility.Visible
                    ' Both elements start at -1 and are passed into Load_Sekeisyo.
                    Dim intKouSyu() As Integer = {-1, -1}
                    ' Load_Sekeisyo fills the lists, datasets and dictionaries passed to it. A
                    ' False result only shows a message, and the method carries on with whatever
                    ' the lists hold.
                    If Not _H2_Insatu_ViewModel1.Load_Sekeisyo(_intSekeisyoNo, _dic定数("基準枠"), _intSekisanNo, intKouSyu, _recU030_Kijyun, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo,
                                                              _dsSekkeisyo, _dsSagyo, _dic定数, _dicL005,
                                                              Global_Variable.CS_Sekkeisyo, Global_Variable.CS_Sagyo,
                                                              Global_Variable.Sekkeisyo_Data, RibbonTab_Hiroshima.IsSelected) Then
                        MessageBox.Show("設計書データの読み込みに失敗しました⇒" & _intSekeisyoNo)
                    End If
                    'ProgressBaer End
                    TextBlock_ProgressEscText.Visibility = Visibility.Visible
                    StackPanel_progress.Visibility = Visibility.Collapsed
                    RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change
                    RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
                End If


                ' Marks the design book as combined (合算) when any row has 設計書階層カウントNo equal to 11.
                ' A Nothing or empty list counts as not combined.
                If _lstU000_U040_Kijyun IsNot Nothing AndAlso _lstU000_U040_Kijyun.Count > 0 Then

                    If _lstU000_U040_Kijyun.Where(Function(a) a.U000_L002_設計書階層カウントNo.HasValue AndAlso
                                                         a.U000_L002_設計書階層カウントNo.Value = 11).FirstOrDefault IsNot Nothing Then
                        _HirosimaUtiwakeData.Is合算設計書 = True
                    Else
                        _HirosimaUtiwakeData.Is合算設計書 = False
                    End If
                Else
                    _HirosimaUtiwakeData.Is合算設計書 = False
                End If

                If _HirosimaUtiwakeData.Is合算設計書 Then
                    ' Takes the largest count below 300 whose last two digits lie between 10 and
                    ' 19. Because the combined flag requires a row with value 11, the sequence is
                    ' never empty when Max runs.
                    Dim maxNo = _lstU000_U040_Kijyun.Where(Function(a) a.U000_L002_設計書階層カウントNo.HasValue AndAlso
                                                            a.U000_L002_設計書階層カウントNo.Value < 300 AndAlso
                                                            (a.U000_L002_設計書階層カウントNo.Value Mod 100 >= 10 AndAlso
                                                             a.U000_L002_設計書階層カウントNo.Value Mod 100 < 20)).Select(Function(a) a.U000_L002_設計書階層カウントNo.Value).Max
                    ' Turns that count into the number of cost blocks. Example: maxNo 112 gives
                    ' (112\100)*10 + 112 Mod 10 + 1 = 10 + 2 + 1 = 13, and maxNo 13 gives 0 + 3 +
                    ' 1 = 4.
                    _HirosimaUtiwakeData.複数工事費数 = (maxNo \ 100) * 10 + maxNo Mod 10 + 1
                    Select Case _HirosimaUtiwakeData.帳票種類
                        Case 広島県内訳書種類.土木, 広島県内訳書種類.植栽管理業務, 広島県内訳書種類.農林, 広島県内訳書種類.治山林道, 広島県内訳書種類.電気通信,
                             広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水, 広島県内訳書種類.福山市水道, 広島県内訳書種類.地域維持業務
                            ' While the output mode is still -1, automatic setup is tried first
                            ' and the dialog is shown only if that fails. Success from either one
                            ' marks the data as edited. For every listed kind the 合算 output button
                            ' is shown, even when both attempts fail.
                            If _HirosimaUtiwakeData.工事費計出力項目Mode = -1 Then
                                If AutoCreat_Hiroshima_工事費計出力設定(Global_Variable.Sekkeisyo_Data, _intSekeisyoNo, _intSekisanNo(0), _HirosimaUtiwakeData) Then
                                    _intHiroshimaEditF = 1
                                ElseIf Show_Hiroshima_工事費計出力設定() Then
                                    _intHiroshimaEditF = 1
                                End If
                            End If
                            RibbonButton_HiroshimaUtiwake_GassanOutput.Visibility = Visibility.Visible
                        Case Else
                            RibbonButton_HiroshimaUtiwake_GassanOutput.Visibility = Visibility.Collapsed
                    End Select
                Else
                    RibbonButton_HiroshimaUtiwake_GassanOutput.Visibility = Visibility.Collapsed
                End If
                ' Labour rates are fetched only once per data object. The base date comes from
                ' 歩掛年月 and falls back to today when the key is missing, the text does not parse,
                ' or the parsed year is 2013. For example, a date in 2013 becomes Today, while a
                ' date in 2021 is used as parsed.
                If _HirosimaUtiwakeData.T114労務費 Is Nothing Then
                    Dim dt As New DateTime
                    If _dic定数.ContainsKey("歩掛年月") Then
                        If DateTime.TryParse(_dic定数("歩掛年月"), dt) Then
                            If dt.Year = 2013 Then
                                dt = Today()
                            End If
                        Else
                            dt = Today()
                        End If
                    Else
                        dt = Today()
                    End If

                    Dim lstRecRoumuT114 = New List(Of Row_T114)

                    ' Each data manager is built from its own connection string, and GetT114Roumu
                    ' fills lstRecRoumuT114 for the chosen date and report kind.
                    Dim dmHyo = New DataManager_Hyoujyun(Global_Variable.CS_Hyoujyun)
                    Dim dmUser = New DataManager_User(Global_Variable.CS_User)
                    Dim dmSonota = New DataManager_Sonota(Global_Variable.CS_Sonota)
                    _H2_Insatu_ViewModel1.GetT114Roumu(dt, lstRecRoumuT114, dmHyo, dmUser, dmSonota, Nothing, _HirosimaUtiwakeData.帳票種類)
                    _HirosimaUtiwakeData.T114労務費 = lstRecRoumuT114
                End If

                ' The subcontractor information is loaded only while Loaded下請負人情報Collection is
                ' False. Creat下請負人情報Collection runs right after 下請負人情報 is assigned.
                If Not _HirosimaUtiwakeData.Loaded下請負人情報Collection Then
                    _HirosimaUtiwakeData.下請負人情報 = _H2_Insatu_ViewModel1.Get下請負人データ(_dsGakusyu, "")
                    _HirosimaUtiwakeData.Creat下請負人情報Collection()
                    _HirosimaUtiwakeData.元請負人建設業許可番号 = _H2_Insatu_ViewModel1.Get下請負人データ(_dsGakusyu, "")
                    Dim str = _H2_Insatu_ViewModel1.Get下請負人データ(_dsGakusyu, "")
                    Dim str_2 = _H2_Insatu_ViewModel1.Get下請負人データ(_dsGakusyu, "")
                    If Not String.IsNullOrEmpty(str_2) AndAlso String.IsNullOrEmpty(_HirosimaUtiwakeData.Get設定値("入札者の出力設定")) Then
                        _HirosimaUtiwakeData.Set設定値("", str_2)
                    End If
                End If

                ' If no template is found the method leaves without a message, and
                ' _intSakuseiHiroshimaF is not set to 8.
                c = GetTemplateHiroshimaUtiwake()
                frTemplatePropertyAll.Add(c)
                If c Is Nothing Then
                    Exit Sub
                End If
                ' Copies the stored 直工積上レベル and 経費積上レベル into the definition grid, but only where
                ' the stored value is not blank and differs from the cell. The loop stops at the
                ' 経費積上レベル row, so a 直工積上レベル row placed after it is never updated.
                If Grid_HiroshimaTeigi.Visibility = Visibility.Visible Then
                    For i = 0 To GcSS_HiroshimaTeigi.RowCount - 1
                        Dim val = GcSS_HiroshimaTeigi.Cells(i, 1).Value
                        If val = "直工積上レベル" Then
                            Dim strLv = _HirosimaUtiwakeData.Get設定値("直工積上レベル")
                            If Not String.IsNullOrWhiteSpace(strLv) AndAlso GcSS_HiroshimaTeigi.Cells(i, 2).Value <> strLv Then
                                GcSS_HiroshimaTeigi.Cells(i, 2).Value = strLv
                            End If
                        ElseIf val = "経費積上レベル" Then
                            Dim strLv = _HirosimaUtiwakeData.Get設定値("経費積上レベル")
                            If Not String.IsNullOrWhiteSpace(strLv) AndAlso GcSS_HiroshimaTeigi.Cells(i, 2).Value <> strLv Then
                                GcSS_HiroshimaTeigi.Cells(i, 2).Value = strLv
                            End If
                            Exit For
                        End If
                    Next
                End If
                ' Builds _lstZenhyoList from the template and the base U000 rows. Like the status
                ' step that follows, a failure only shows a message.
                If Not _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(True, c, _lstZenhyoList, _lstU000_U040_Kijyun, RibbonComboBox_TreeHeder.Text, _dicItiranAll, _dic定数) Then
                    MessageBox.Show("表の一覧作成に失敗しました。")
                End If
                'Status設定
                If Not _H2_Insatu_ViewModel1.SentakuSyuturyoku(GcSS_00, Global_Variable.Program_Mode) Then
                    MessageBox.Show("表の一覧作成の表示に失敗しました。")
                End If

                ' The 土木災害簡略版 kind needs its own expense-detail setter. Every other kind shares
                ' the standard one, and both write into GcSS_00 and _lstZenhyoList.
                If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                    _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_HiroshimaKanryaku_Set(GcSS_00, c.経費明細情報, _lstZenhyoList, c.定義情報, _lstU000_U040_Kijyun, _dic定数)
                Else
                    _H2_Insatu_ViewModel1.ZenhyoList_KeihiMeisai_Set(GcSS_00, c.経費明細情報, _lstZenhyoList, c.定義情報, _lstU000_U040_Kijyun, _dic定数)
                End If

                ' The list is bound only after the expense details are set, so the grid shows the
                ' final rows and the loop below can read them back.
                GcSS_00.ItemsSource = _lstZenhyoList
                _blnHiroshimaPreview = True

                ' For each 経費明細 row, a semicolon-separated description is stored in _dic定数 under
                ' the row's 名称. For example, level 2 with code "A" begins "階層の深さ=2;コード_編集=A;". The
                ' call goes through the local dic定数, but the target passed in is _dic定数.
                For i As Integer = 0 To GcSS_00.RowCount - 1
                    If GcSS_00.Cells(i, "明細種別").Value = "経費明細" Then
                        dic定数.ValueSet(_dic定数, GcSS_00.Cells(i, "名称").Value, "階層の深さ=" & GcSS_00.Cells(i, "レベル").Value & ";コード_編集=" & GcSS_00.Cells(i, "コード_編集").Value & ";名称編集=" &
                                     GcSS_00.Cells(i, "名称編集").Value & ";規格編集=" & GcSS_00.Cells(i, "規格編集").Value & ";単位編集=" & GcSS_00.Cells(i, "単位編集").Value & ";数量編集=" & GcSS_00.Cells(i, "数量編集").Value)
                    End If
                Next
                ' MakeDicItiran fills dicItiran_All from the bound grid rows and the template
                ' definition. MakeKaiso then turns it into output keys.
                Dim dicItiran_All As New Dictionary(Of Decimal, String)
                Dim viewModel As New H2Classes.ViewModel.SeKeisyo
                viewModel.MakeDicItiran(dicItiran_All, GcSS_00, c.定義情報, _dicL002_L003, _lstU000_U040_Taisyo, _dic定数)
                Dim dicFormKomoku As New Dictionary(Of Integer, String)
                ' Registers a fresh, empty form-item dictionary under this template's ID in
                ' _dicPageKomokuAll.
                dic定数.ValueSet(_dicPageKomokuAll, c.テンプレートID, dicFormKomoku)

                ''1.ExcelのページのExcelのページにどれ位の行数が入るか。
                ''それはExcelの基本行/では計算ができない。それは調書の項目が毎回違うため。
                ''だからExcelのサイズをまず基本行/で取れるサイズを取得し、出力内容を出力した後にリサイズすることにする。
                ''Excelのサイズを取得、行数は調書の項目はどれ位の行数が入るかは後で判断する。    
                Dim templateKomokuPropertyAll As New List(Of TemplateKomokuProperty)
                '基本項目取得
                _H2_Insatu_ViewModel1.G2_SS_SetTemplateKomokuProperty(0, c, templateKomokuPropertyAll, _dic基本項目, _dic追加項目)
                ' These values are outputs of TemplateSize. KeisaiEndRow is later filled by
                ' G2_GetAtaiData_Hiroshima.
                Dim rowcount As Integer
                Dim KeisaiEndRow As Integer = 0 'Keisai終了(待機)行
                Dim intColm1_絶対 As Integer = 0 '印書始める列
                Dim intColm2_絶対 As Integer = 0 '印書終わる列
                Dim drs_0 As Integer = 0

                Dim insatuViewModel As New H2_Insatu_ViewModel
                ' A size failure throws, which skips everything below and lands in the outer
                ' Catch.
                If Not insatuViewModel.TemplateSize(1, c, intColm1_絶対, intColm2_絶対, rowcount, drs_0) Then
                    Throw New Exception("エクセルシートのサイズ取得に失敗しました")
                End If

                ' The row count is first cleared to drop old rows, then set to a minimum of 14.
                ' The 福山市 kinds override the template size with 15, and the grid only grows. For
                ' example, a template size of 40 gives 40 rows, and a 福山市 kind gives 15.
                GcSS_Hiroshima00.RowCount = 0
                GcSS_Hiroshima00.RowCount = 8 + 6
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市下水
                        rowcount = 15
                End Select

                If GcSS_Hiroshima00.RowCount < rowcount Then
                    GcSS_Hiroshima00.RowCount = rowcount
                End If


                Dim dicKeys As New Dictionary(Of Decimal, String)
                Dim dicKomokuAll As New Dictionary(Of Decimal, String)
                ' dicKeys built here is what G2_GetAtaiData_Hiroshima uses to place values. A
                ' failure only shows a message.
                If Not viewModel.MakeKaiso(False, dicKeys, dicKomokuAll, dicItiran_All, _lstU000_U040_Kijyun, 0, c.帳票種類, _dic定数) Then
                    MessageBox.Show("出力用キーの作成に失敗しました")
                End If
                ' A separate display view model carries the same constant and extra-item
                ' dictionaries into every display call below.
                Dim linevm As New H2_Insatu_ViewModelHyoji
                linevm._dic定数 = _dic定数
                linevm._dic追加項目 = _dic追加項目
                '選択されたパターンIDのパスが帳票の本当ID（先のバージョンによって親パスがついたパス）
                If Not Check_Hiroshimaken帳票パターン(_パターンID, _dic帳票) Then
                    '別パスにしよう
                    Dim idNew As String = Nothing
                    Dim idNewZenPath As String = Nothing
                    ' When the selected pattern fails the check, a replacement pattern is looked
                    ' for. The user is told about the switch, and the usual pattern-change routine
                    ' reloads _lstTemplateProperty and the related state for the new ID.
                    If GetHiroshimaken帳票パターン(idNew, idNewZenPath, _dic帳票) Then
                        Dim ShowMessage = "帳票を" & idNewZenPath & "に切り替えます。"
                        ShowMessage &= vbCrLf & "他の工種または年度の帳票を使用する場合、帳票パターンを切り替えてください。"

                        MessageBox.Show(Me, ShowMessage, "確認")
                        _パターンID = idNew
                        Try
                            _H2_Insatu_ViewModel1.ComboBox_ChyohyoPaternSelectionChanged(Nothing, _パターンID, _コード付替パターンID, _dic帳票, _dicコード付替, _dic定数, TextBlock_ChyohyoPatern, TextBlock_CodeTukekaePatern, TextBlock_ChyohyoPaternBiko,
                         gPreviewPath, GcSSTeigi, TabControl1, Ribbon, TextBlock_ChyohyoPaternMei, _lstTemplateProperty, _strTemplateID, _intSekisanNo, _dicPageKomokuAll, _int印刷枠変更F)

                            ' _intConboBoxChangeF is 1 only while both combo boxes are given the
                            ' new selection, and is set back to 0 afterwards.
                            _intConboBoxChangeF = 1
                            ' The selection row carries the new pattern ID as both ID and
                            ' Kaisou_ID, with Kaisou_HyoujyunUser set to 0.
                            Dim selrec_base = New Row_Select_Base
                            selrec_base.ID = _パターンID
                            selrec_base.Kaisou_ID = selrec_base.ID
                            selrec_base.Kaisou_HyoujyunUser = 0
                            ComboBox_ChyohyoPatern.SelectedItem = selrec_base
                            ComboBox_ChyohyoPatern_1.SelectedItem = selrec_base
                            RibbonTab_Hiroshima.IsEnabled = True
                            _intConboBoxChangeF = 0
                            blnPanternMode変更 = True
                        Catch ex As Exception
                            ' A failure while switching is only logged, and blnPanternMode変更 stays
                            ' False, so the cover and pledge sheets are skipped.
                            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                        End Try
                        TextBlock_Hiroshima_Hyoshi.Visibility = Windows.Visibility.Collapsed
                    Else
                        '別パスがない場合、表紙を出せってことだろ、表紙帳票表示
                        MessageBox.Show("広島県新様式内訳書に対応した様式１（表紙）の帳票が登録されていません。" & vbCrLf &
                                        "様式１（表紙）は出力できません。", "確認")
                        ' With no usable pattern the cover grid is hidden and the notice text is
                        ' shown. blnPanternMode変更 stays False.
                        GcSS_Hiroshima_Hyoshi.Visibility = Windows.Visibility.Collapsed
                        TextBlock_Hiroshima_Hyoshi.Visibility = Windows.Visibility.Visible
                    End If

                Else
                    ' A valid pattern goes straight to the cover and pledge display.
                    blnPanternMode変更 = True
                    RibbonTab_Hiroshima.IsEnabled = True
                End If

                ' The first template is treated as the cover. If _lstTemplateProperty is empty,
                ' this index throws and the outer Catch takes over.
                Dim c_hyoujo = _lstTemplateProperty(0)
                _HirosimaUtiwakeData.表紙TemplateProperty = c_hyoujo
                If blnPanternMode変更 Then

                    If GcSS_Hiroshima_Hyoshi.Visibility <> Windows.Visibility.Visible Then
                        GcSS_Hiroshima_Hyoshi.Visibility = Windows.Visibility.Visible
                    End If
                    ' Mode 1 fills the cover sheet. Only when that succeeds are its default fonts
                    ' copied to the main and labour sheets so that all three look alike.
                    If linevm.Disp_Sonota_Hiroshima(1, c_hyoujo, _dic設定値, _dic帳票, _dic定数, _dic基本項目, _dic追加項目, _パターンID, _strTemplateID, gstrWorkExcelFileFullPath,
                                                _strTemplateExcelFileWorkPath, GcSS_Hiroshima_Hyoshi, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo,
                                                H2_Insatu_ViewModelHyoji.HyoshiMode.Preview, _H2_InsatuSttei_UC1_Hiroshima) Then

                        Dim styleinfo = GcSS_Hiroshima_Hyoshi.DefaultStyle
                        GcSS_Hiroshima00.DefaultStyle.FontFamily = styleinfo.FontFamily
                        GcSS_Hiroshima00.DefaultStyle.FontSize = styleinfo.FontSize
                        GcSS_Hiroshima00.DefaultStyle.FontStretch = styleinfo.FontStretch
                        GcSS_Hiroshima00.DefaultStyle.FontStyle = styleinfo.FontStyle

                        GcSS_Hiroshima01.DefaultStyle.FontFamily = styleinfo.FontFamily
                        GcSS_Hiroshima01.DefaultStyle.FontSize = styleinfo.FontSize
                        GcSS_Hiroshima01.DefaultStyle.FontStretch = styleinfo.FontStretch
                        GcSS_Hiroshima01.DefaultStyle.FontStyle = styleinfo.FontStyle
                        styleinfo = Nothing

                        ' Writes the company name output and sets the input watermarks, using the
                        ' same Is出力氏名 flag for both.
                        GcSS_Hiroshima_Hyoshi_社名出力(_HirosimaUtiwakeData.Is出力氏名, _dic定数, c_hyoujo)
                        HirosimaUtiwake_表紙入力項目WaterMarkSet(_HirosimaUtiwakeData.Is出力氏名, _HirosimaUtiwakeData.表紙TemplateProperty, True)

                    End If
                End If
                ' The pledge tab is used only when a second template exists and the pattern was
                ' accepted.
                If blnPanternMode変更 AndAlso _lstTemplateProperty.Count > 1 Then
                    TabItem_HiroshimaSeiyaku.Visibility = Visibility.Visible

                    If GcSS_Hiroshima_Seiyaku.Visibility <> Windows.Visibility.Visible Then
                        GcSS_Hiroshima_Seiyaku.Visibility = Windows.Visibility.Visible
                    End If
                    If linevm.Disp_Sonota_Hiroshima(2, _lstTemplateProperty(1), _dic設定値, _dic帳票, _dic定数, _dic基本項目, _dic追加項目, _パターンID, _strTemplateID, gstrWorkExcelFileFullPath,
                                                _strTemplateExcelFileWorkPath, GcSS_Hiroshima_Seiyaku, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo,
                                                H2_Insatu_ViewModelHyoji.HyoshiMode.Preview, _H2_InsatuSttei_UC1_Hiroshima_2) Then

                        ' The fonts come from the cover sheet rather than the pledge sheet, so the
                        ' cover and the pledge sheet match.
                        Dim styleinfo = GcSS_Hiroshima_Hyoshi.DefaultStyle
                        GcSS_Hiroshima_Seiyaku.DefaultStyle.FontFamily = styleinfo.FontFamily
                        GcSS_Hiroshima_Seiyaku.DefaultStyle.FontSize = styleinfo.FontSize
                        GcSS_Hiroshima_Seiyaku.DefaultStyle.FontStretch = styleinfo.FontStretch
                        GcSS_Hiroshima_Seiyaku.DefaultStyle.FontStyle = styleinfo.FontStyle
                        styleinfo = Nothing
                        '社名・代表者名
                        GcSS_Hiroshima_Sonota_出力("出力会社名", _dic定数, _lstTemplateProperty(1), GcSS_Hiroshima_Seiyaku)

                    End If

                Else
                    ' When the pledge tab is hidden while it is selected, selection moves to index
                    ' 1 so that a visible tab stays active.
                    TabItem_HiroshimaSeiyaku.Visibility = Visibility.Hidden
                    If TabControl_Hiroshima.SelectedItem Is TabItem_HiroshimaSeiyaku Then
                        TabControl_Hiroshima.SelectedIndex = 1
                    End If
                End If

                '内訳書を表示
                linevm.Disp_Preview_Hiroshima_SSSet(GcSS_Hiroshima00, _HirosimaUtiwakeData, RibbonCheckBox_HiroshimaUtiwake_HeaderLock.IsChecked)
                ' The subcontractor cells are set after the sheet layout from
                ' Disp_Preview_Hiroshima_SSSet.
                linevm.Disp_Preview_Hiroshima_SS下請負人CellSet(GcSS_Hiroshima00, _HirosimaUtiwakeData)
                ' The accumulation levels come from the template definition, and empty ones get
                ' defaults by kind. 土木災害簡略版 is always forced to "1". The 福山市土木 and 下水 kinds use
                ' "4" when FukuyamaVersion is below 20200706 (for example 20190401) and "5_内訳表"
                ' from that value upward. 福山市水道 defaults to "2", and all other kinds default to
                ' "4_内訳表".
                Dim str直工積上レベル = sd.PrmGet(c.定義情報, "直工積上レベル")
                Dim str経費積上レベル = sd.PrmGet(c.定義情報, "経費積上レベル")
                Dim str直工積上開始レベル = sd.PrmGet(c.定義情報, "直工積上開始レベル")
                Dim str経費積上開始レベル = sd.PrmGet(c.定義情報, "経費積上開始レベル")
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        str直工積上レベル = "1"
                        str経費積上レベル = "1"
                    Case 広島県内訳書種類.福山市水道
                        If str直工積上レベル = "" Then
                            str直工積上レベル = "2"
                        End If
                        If str経費積上レベル = "" Then
                            str経費積上レベル = "2"
                        End If
                    Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        If _HirosimaUtiwakeData.FukuyamaVersion < 20200706 Then
                            If str直工積上レベル = "" Then
                                str直工積上レベル = "4"
                            End If
                            If str経費積上レベル = "" Then
                                str経費積上レベル = "4"
                            End If
                        Else
                            If str直工積上レベル = "" Then
                                str直工積上レベル = "5_内訳表"
                            End If
                            If str経費積上レベル = "" Then
                                str経費積上レベル = "5_内訳表"
                            End If
                        End If
                    Case Else
                        If str直工積上レベル = "" Then
                            str直工積上レベル = "4_内訳表"
                        End If
                        If str経費積上レベル = "" Then
                            str経費積上レベル = "4_内訳表"
                        End If
                End Select
                ' Shares the base items with the data object before the value fill reads it.
                _HirosimaUtiwakeData.dic基本項目 = _dic基本項目

                ' The tax rate is stored as a percentage and converted to a fraction, so "10"
                ' becomes 0.1. If the text does not parse, 消費税率 keeps its previous value.
                If _dic定数.ContainsKey("経費計算変数_0") Then
                    Dim dic経費計算変数_0 = TryCast(_dic定数("経費計算変数_0"), Dictionary(Of String, Object))
                    If dic経費計算変数_0 IsNot Nothing AndAlso dic経費計算変数_0.ContainsKey("消費税率") Then
                        Dim decT As Decimal
                        If Decimal.TryParse(dic経費計算変数_0("消費税率"), decT) Then
                            _HirosimaUtiwakeData.消費税率 = decT / 100.0
                        Else
                            decT = 0.08D
                        End If
                    End If
                End If
                ' recOut is passed into the value fill below.
                Dim recOut As New Row_U000_U040

                Dim arrHyomatuProperty As List(Of HyomatuProperty) = Nothing
                ' Fills the main sheet with amounts using the output keys and the accumulation
                ' levels chosen above. A failure only shows a message.
                If Not linevm.G2_GetAtaiData_Hiroshima(GcSS_Hiroshima00, c, templateKomokuPropertyAll, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, dicKeys, _dicL002_L003, KeisaiEndRow,
                                             arrHyomatuProperty, 0, str直工積上レベル, str経費積上レベル, str直工積上開始レベル,
                                             str経費積上開始レベル, _HirosimaUtiwakeData, recOut) Then
                    MessageBox.Show("出力の作成に失敗しました")
                End If

                ' The labour sheet is cleared before its layout is rebuilt.
                GcSS_Hiroshima01.RowCount = 0
                '労務調書を表示
                linevm.Disp_Preview_Hiroshima労務調書_SSSet(GcSS_Hiroshima01, _HirosimaUtiwakeData)
                '下請負人を表示
                Dim inteCountSimoukeNinn As Integer = _HirosimaUtiwakeData.下請負表示列数

                ' Column 13 (written as 16 - 3) is shown only when at least one subcontractor
                ' column is displayed.
                If inteCountSimoukeNinn = 0 Then
                    GcSS_Hiroshima00.Columns(16 - 3).IsVisible = False
                Else
                    GcSS_Hiroshima00.Columns(16 - 3).IsVisible = True
                End If
                ' For subcontractor i, the main sheet uses column 14+i and the labour sheet uses
                ' the pair at start+2i and start+2i+1. A column is visible only when i is within
                ' 下請負表示列数. For example, a count of 3 shows columns 15 to 17 and hides 18 to 24.
                For i = 1 To 10 '最終列全部の下請人が一括
                    If i > inteCountSimoukeNinn Then

                        GcSS_Hiroshima00.Columns(14 + i).IsVisible = False
                        GcSS_Hiroshima01.Columns(_intCol労務入力開始列 + i * 2).IsVisible = False
                        GcSS_Hiroshima01.Columns(_intCol労務入力開始列 + 1 + i * 2).IsVisible = False

                    Else
                        GcSS_Hiroshima00.Columns(14 + i).IsVisible = True
                        GcSS_Hiroshima01.Columns(_intCol労務入力開始列 + i * 2).IsVisible = True
                        GcSS_Hiroshima01.Columns(_intCol労務入力開始列 + 1 + i * 2).IsVisible = True

                    End If

                Next

                ' Column 12 follows the 技術提案列Visible flag.
                If _HirosimaUtiwakeData.技術提案列Visible Then
                    GcSS_Hiroshima00.Columns(12).IsVisible = True
                Else
                    GcSS_Hiroshima00.Columns(12).IsVisible = False
                End If

                ' A negative result means the stored input no longer matches the design book. The
                ' wording depends on whether amounts changed or rows could not be matched. The
                ' default answer is No, and any answer other than No clears the subcontractor
                ' amounts. The edit flag is set whatever the user answers.
                Select Case linevm.Disp_Preview_Hiroshima_内訳書データSet(GcSS_Hiroshima00, _HirosimaUtiwakeData)
                    Case Is < 0
                        Dim clear下請負人 = False

                        If _HirosimaUtiwakeData.内訳書金額変更有無 Then
                            If MessageBox.Show("前回作成時と内訳書の金額が変更された行（金額が赤い行）があります。" & vbCrLf &
                                           "以前の入力値と整合がとれない為、下請負人の入力された金額をクリアしますか？。", "確認", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.No) <> MessageBoxResult.No Then
                                clear下請負人 = True
                            End If
                        Else
                            If MessageBox.Show("明細の追加や名称変更等により設計書に以前の入力値と照合できない明細（名称が赤い行）があります。" & vbCrLf &
                                           "以前の入力値と整合がとれない為、下請負人の入力された金額をクリアしますか？。", "確認", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.No) <> MessageBoxResult.No Then
                                clear下請負人 = True
                            End If
                        End If

                        If clear下請負人 Then
                            Select Case _HirosimaUtiwakeData.帳票種類
                                Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水, 広島県内訳書種類.福山市水道
                                    ' Clearing uses the 福山市 layout or the standard one, each given
                                    ' 10 and the detail start row offset, and also drops the
                                    ' stored labour wages.
                                    linevm.Disp_Preview_Hiroshima_内訳書データClear_Fukuyama(GcSS_Hiroshima00,
                                                                                                10, _HirosimaUtiwakeData.Get内訳明細開始RowOffset)
                                Case Else
                                    linevm.Disp_Preview_Hiroshima_内訳書データClear(GcSS_Hiroshima00,
                                                                                     10, _HirosimaUtiwakeData.Get内訳明細開始RowOffset)

                            End Select
                            _HirosimaUtiwakeData.dic労務賃金 = Nothing
                        End If
                        _intHiroshimaEditF = 1
                End Select
                ' The 福山市 kinds have their own footer layout, and all other kinds share the
                ' standard footer.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水, 広島県内訳書種類.福山市水道
                        linevm.Disp_Preview_Hiroshima_内訳書フッダ_Fukuyama(GcSS_Hiroshima00, _HirosimaUtiwakeData)

                    Case Else
                        'フッダーを表示
                        linevm.Disp_Preview_Hiroshima_内訳書フッダ(GcSS_Hiroshima00, _HirosimaUtiwakeData)

                End Select
                ' Labour costs are written before the labour wages, and both go onto the labour
                ' sheet after the main sheet is complete.
                linevm.Disp_Preview_Hiroshima_労務調書労務費Set(GcSS_Hiroshima01, _HirosimaUtiwakeData)

                linevm.Disp_Preview_Hiroshima_労務賃金Set(GcSS_Hiroshima01, _HirosimaUtiwakeData)

                CheckHiroshimaUtiwakeRoumuAll()

                ' Marks the preview as built. A later call with flag 8 rebuilds it but skips the
                ' first-build 基準枠 step.
                _intSakuseiHiroshimaF = 8
                _blnButton_HiroshimaUtiwakeReview_IsEnabled = False

            End If

        Catch ex As Exception
            ' Errors are written to the event log and the file log at level 1 without a message
            ' box. The flag is not set to 8 in this case.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub
End Class
