' Builds the on-screen preview of one template's report in its own tab, then passes the finished
' pages on to output. Per-pattern definition options are first written into the shared _dic定数, and
' a saved copy puts it back when the method ends. Page layout is then either generated, through
' the Excel template, the progress events and the multi-unit-price-table page calculation, or
' reused from _dicPageKomokuAll when _intSakuseiF is not 0. Cumulative page numbers are written
' into the page index, the table list and tree are rebuilt, and Disp_Preview_Syuturyoku produces
' the output. The ByRef int累積ページ番号Offset carries the last cumulative page number from one call to
' the next, so templates processed in sequence are numbered continuously.
Option Strict Off
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interactivity
Imports Microsoft.Windows.Controls
Imports Microsoft.Windows.Controls.Ribbon
Imports FarPoint.Win
Imports System.IO
Imports System.Resources.ResXResourceSet
Imports System.Windows.Threading
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports System.Windows.Media.Animation
Imports GrapeCity.Spreadsheet.LeoAdapter
Imports H2.Innsatu.View
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkFile
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SK = SkClasses.Win
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.Win
Imports FarPoint.Excel
Imports D = H2.Innsatu.ModelData

Partial Public Class H2_Insatu

    Private Sub Disp_Preview_sub(ByVal intNo As Integer, ByVal strSyuturyokuMode As String, ByVal strTemplateID As String, recTemplateProperty As TemplateProperty, ByVal intSekeisyoNo As Integer, ByVal intSekisanNo() As Integer, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040), ByRef strFilePath As String, ByRef strFilePathAll As String, ByRef oXls As Object, ByRef int累積ページ番号Offset As Integer)

        '処理中はスクロール等の処理を禁止して、子スレッドの実行中にスクロールする誤操作を避ける
        Dim sm As New SkStringData
        ' The template definition can request overwriting the client's workbook, which turns on
        ' the fast-output flag; this method only ever sets the flag to True and never clears it.
        If sm.PrmGet(recTemplateProperty.定義情報, "特殊な様式") = "発注者エクセルに上書き" Then
            _bln高速出力F = True
        End If
        myFilelog.AppendWithMemoryWorkingSet64("[出力開始 _bln高速出力F=" & _bln高速出力F & ":出力モード=" & strSyuturyokuMode & ":TemplateID=" & strTemplateID & "]", EventLogEntryType.Information, 110)

        '追加項目でテキスト帳票選択時に切り替えを抑止する。戻すときはオリジナルの文字列を戻す。
        Dim kumitateDic As New Dictionary
        Dim dic定数退避 As New Dictionary(Of String, Object)
        ' A snapshot of _dic定数 is taken before the pattern's options and the checkbox state are
        ' written into it; the Finally block copies it back, so those overrides last only for this
        ' call, even when it exits early or fails.
        kumitateDic.dicCopy(dic定数退避, _dic定数)

        Try
            ' Report type 0 is the cover sheet; every other type starts by clearing the shared
            ' list grid GcSS_00.
            If _lstTemplateProperty(intNo).帳票種類 <> 0 Then
                GCss_00クリア()
            End If

            ' gintEsc is reset to 1 here; the cover path replaces it with the result of
            ' Disp_Preview_Hyoshi, and a value of 2 after generation stops the method.
            gintEsc = 1

            Me.Cursor = Cursors.Wait

            ' A fresh display view model is created on each call and given the form's constant and
            ' additional-item dictionaries; it is disposed near the end of the Try block.
            Dim H2_Insatu_ViewModelHyoji As New H2_Insatu_ViewModelHyoji
            H2_Insatu_ViewModelHyoji._dic定数 = _dic定数
            H2_Insatu_ViewModelHyoji._dic追加項目 = _dic追加項目

            Dim sv As SkStringMath
            Dim tbi As New TabItem
            sv = New SkStringMath

            Dim Dicpage As Dictionary(Of Integer, String)
            Dim Dicpage複数単価表ページ番号 As Dictionary(Of Integer, Integer)
            Dim Dicpage複数単価表調整ページ番号 As Dictionary(Of Integer, String)
            Dim Dicpage複数単価表調整行高さ As Dictionary(Of Integer, Double)

            ' Template tabs are numbered 01 to 10, and template index intNo is shown in tab intNo
            ' + 1, so an index above 9 has no tab to use.
            If intNo > 9 Then
                MessageBox.Show("パターンに登録されている定義が多くて処理できません。中止します。⇒" & intNo & ":" & recTemplateProperty.テンプレート名)
                Exit Sub
            End If

            '#480
            _H2_Insatu_ViewModel1.dicPageKomokuAll_テキスト削除(_lstTemplateProperty(intNo).テンプレートID)

            ' Every visible tab except this template's own tab intNo + 1 is disabled, including
            ' tab 00, so the user cannot switch tabs while the preview is built; the Finally block
            ' re-enables the same set.
            For i1 As Integer = 0 To 10
                Dim strNo1 As String = sv.StrSuti("D2", i1)
                If intNo + 1 <> i1 Then
                    If CType(TabControl1.FindName("TabItem_" & strNo1), TabItem).Visibility = Visibility.Visible Then
                        CType(TabControl1.FindName("TabItem_" & strNo1), TabItem).IsEnabled = False
                    End If
                End If
            Next

            ' The cover tab is refreshed only when the selected tab is one of the template tabs 1
            ' to 10; a failure is only reported and processing continues.
            If TabControl1.SelectedIndex > 0 And TabControl1.SelectedIndex < 11 Then
                Dim strNo As String = sv.StrSuti("D2", TabControl1.SelectedIndex)

                '表紙タブの更新
                If _H2_Insatu_ViewModel1.Hyoshi_Update(_dic設定値, _dic基本項目, _dic追加項目, TabControl1, CType(TabControl1.FindName("TabItem_" & strNo), TabItem), _lstTemplateProperty) = False Then
                    MessageBox.Show("表紙タブの更新に失敗しました")
                End If
            End If

            Dim strNo12 As String = sv.StrSuti("D2", intNo + 1)
            Dim tbi1 As TabItem = CType(TabControl1.FindName("TabItem_" & strNo12), TabItem)

            ' The tab's Tag holds its two-character suffix, the same one used to find its grid,
            ' scroll viewer and template grid by name.
            CType(TabControl1.FindName("TabItem_" & strNo12), TabItem).Tag = strNo12

            ' An incomplete template stops the method before the page index, the panels or the
            ' page dictionaries are changed.
            If _H2_Insatu_ViewModel1.TemplateCheck(recTemplateProperty) = False Then
                MessageBox.Show("テンプレートの設定が不十分なので表示できません。①編集ボタンをクリック②詳細定義にチェック③詳細設定ボタンをクリックして、定義画面で設定を確認してください。")
                Exit Sub
            End If

            ' The list page number for this template is reset to 1, adding the entry if the
            ' template has not been shown before.
            If _dicItiranPageNo.ContainsKey(recTemplateProperty.テンプレートID) = True Then
                _dicItiranPageNo(recTemplateProperty.テンプレートID) = 1
            Else
                _dicItiranPageNo.Add(recTemplateProperty.テンプレートID, 1)
            End If

            ' The flag stays at 1 only while Disp_Panel rearranges the panels and the page scroll
            ' bar, and it is set back to 0 right after.
            _intScrollBar_Cyohyo_ValueChangedF = 1
            _H2_Insatu_ViewModel1.Disp_Panel(0, _lstTemplateProperty(intNo), ScrollBar_Cyohyo, StackPanel_PageShitei, StackPanel_Syukusyaku, StackPanel_PreviewGaido, StackPanel_progress, TabControl0, TabControl1, _dicPageKomokuAll, StackPanel_ChyohyoPatern, CheckBox_Kosyubetu, ToggleButton_Hyojikirikae, GcSS_00, StackPanel_Statusbar, _dicItiranPageNo)
            _intScrollBar_Cyohyo_ValueChangedF = 0

            ' -1 matches no real page number, so the next page requested never equals the one
            ' stored as last shown.
            _intPageNo_old = -1

            ' The pattern's definition string is split into separate entries of _dic定数 that the
            ' generation code reads; only patterns whose entry has 定義情報 get these overrides.
            If _dic帳票(_パターンID).containskey("定義情報") = True Then
                kumitateDic.ValueSet(_dic定数, "数量欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "数量欄小数桁"))
                kumitateDic.ValueSet(_dic定数, "単価欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "単価欄小数桁"))
                kumitateDic.ValueSet(_dic定数, "金額欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "金額欄小数桁"))
                '#324
                kumitateDic.ValueSet(_dic定数, "表題数量_桁指定欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題数量_桁指定欄小数桁"))
                kumitateDic.ValueSet(_dic定数, "表題単位当_桁指定欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題単位当_桁指定欄小数桁"))
                kumitateDic.ValueSet(_dic定数, "表題合計_桁指定欄小数桁", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題合計_桁指定欄小数桁"))

                kumitateDic.ValueSet(_dic定数, "明細プロパティ設定の規格表示", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "明細プロパティ設定の規格表示"))
                kumitateDic.ValueSet(_dic定数, "ページ番号出力指定", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "ページ番号出力指定"))
                ' The value read under 会社名出力指定 is stored under a different key, 出力会社名出力指定, which
                ' is the name later code reads.
                kumitateDic.ValueSet(_dic定数, "出力会社名出力指定", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "会社名出力指定"))
                kumitateDic.ValueSet(_dic定数, "金抜き出力指定", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "金抜き出力指定"))
                kumitateDic.ValueSet(_dic定数, "文字数値型の無効指定", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "文字数値型の無効指定"))
                '#208、#209
                kumitateDic.ValueSet(_dic定数, "プリンター_余白上", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白上"))
                kumitateDic.ValueSet(_dic定数, "プリンター_余白下", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白下"))
                kumitateDic.ValueSet(_dic定数, "プリンター_余白左", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白左"))
                kumitateDic.ValueSet(_dic定数, "プリンター_余白右", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_余白右"))
                '#258
                kumitateDic.ValueSet(_dic定数, "プリンター_縮小率", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "プリンター_縮小率"))
                '#341
                kumitateDic.ValueSet(_dic定数, "偶数ページ挿入", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "偶数ページ挿入"))
                kumitateDic.ValueSet(_dic定数, "工事の点在", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "工事の点在"))
                kumitateDic.ValueSet(_dic定数, "レベル指定セルのマージ", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "レベル指定セルのマージ"))
                kumitateDic.ValueSet(_dic定数, "変更設計で変更時のみ出力する", sm.PrmGet(_dic帳票(_パターンID)("定義情報"), "変更設計で変更時のみ出力する"))
            End If

            Dim intTabNo As Integer = 0
            ' intTabNo starts at 0 and is passed to the page calculation and to every later
            ' generation call for this tab.
            _H2_Insatu_ViewModel1.CyohyoPageKeisan(intTabNo, intNo, _lstTemplateProperty, TabControl1, _dicPageKomokuAll)

            ' After the page calculation the template list is checked again, and the method stops
            ' if it has no entry at intNo.
            If _lstTemplateProperty.Count - 1 < intNo Then
                Exit Sub
            End If
            MakeZenhyolist_Check(False) '全表一覧用データ作成

            _Grid_ColumnDefinition_TabControl0_Collespand = False


            ' The tab shows its spreadsheet grid; its scroll viewer is hidden and its content
            ' dropped, so nothing from an earlier display stays behind.
            CType(TabControl1.FindName("GcSS_" & strNo12), GcSpreadGrid).Visibility = Visibility.Visible
            CType(TabControl1.FindName("ScrollViewer_" & strNo12), ScrollViewer).Visibility = Visibility.Collapsed
            CType(TabControl1.FindName("ScrollViewer_" & strNo12), ScrollViewer).Content = Nothing
            ' For a cover sheet, the result of Disp_Preview_Hyoshi goes into gintEsc and the
            ' returned path is prefixed with [表紙] so the caller can tell it apart; the method then
            ' returns, with the Finally block still restoring state.
            If _lstTemplateProperty(intNo).帳票種類 = 0 Then
                gintEsc = Disp_Preview_Hyoshi(intTabNo, strSyuturyokuMode, recTemplateProperty, strNo12, strFilePath)
                strFilePath = "[表紙]" & strFilePath
                Exit Sub
            End If

            Dim strNo2 As String = sv.StrSuti("D2", intNo + 1)
            Dim SeKeisyo As New H2Classes.ViewModel.SeKeisyo
            Dim dicItiran As New Dictionary(Of Decimal, String)

            ' Types 1 and 2 share the breakdown preparation, which fills dicItiran and the list
            ' grid from the reference and target rows.
            If _lstTemplateProperty(intNo).帳票種類 = 1 Or _lstTemplateProperty(intNo).帳票種類 = 2 Then
                _H2_Insatu_ViewModel1.disp_準備_工種別内訳(intNo, _dic定数, _dic帳票, recTemplateProperty, _lstTemplateProperty, _lstZenhyoList, GcSS_00, dicItiran, _intSortF, _lstU000_U040_Kijyun, _dicL002_L003, _lstU000_U040_Taisyo)
            End If

            ' For type 2 the list grid's sort is cleared and stacked selection is applied without
            ' showing the full table list.
            If _lstTemplateProperty(intNo).帳票種類 = 2 Then
                '複数複合単価表は、全表一覧を表示しない
                GcSS_00.SortDescriptions.Clear()

                _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(_lstZenhyoList, GcSS_00)

            End If

            ' Type 3 builds the full table list and then fills dicItiran from the list grid, the
            ' template definition and the target rows.
            If _lstTemplateProperty(intNo).帳票種類 = 3 Then

                GcSS_00.SortDescriptions.Clear()


                MakeZenhyolist(True, _lstTemplateProperty(intNo))

                SeKeisyo.MakeDicItiran(dicItiran, GcSS_00, recTemplateProperty.定義情報, _dicL002_L003, lstU000_U040_Taisyo, _dic定数)

            End If

            ' The new grids are only placeholders; both variables are replaced at once by the
            ' tab's own named grids.
            Dim gcSS_Base As GcSpreadGrid = New GcSpreadGrid
            Dim gcSS_Template As GcSpreadGrid = New GcSpreadGrid
            gcSS_Base = CType(TabControl1.FindName("GcSS_" & strNo2), GcSpreadGrid)

            gcSS_Template = CType(TabControl1.FindName("GcSS_Template_" & strNo2), GcSpreadGrid)

            ' Each handler is removed before it is added, so repeated calls never attach
            ' Progress_Change twice to the same event.
            RemoveHandler H2_Insatu_ViewModelHyoji.ProgressBaer_changed, AddressOf Progress_Change
            AddHandler H2_Insatu_ViewModelHyoji.ProgressBaer_changed, AddressOf Progress_Change
            RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
            AddHandler ProgressBaer_changed, AddressOf Progress_Change


            CType(TabControl1.FindName("TabItem_" & strNo2), TabItem).Header = recTemplateProperty.テンプレート名
            CType(TabControl1.FindName("TabItem_" & strNo2), TabItem).Visibility = Visibility.Visible

            ' Grid lines and headers are hidden so the sheet looks like a printed page.
            gcSS_Base.VerticalGridLine = New BorderLine(Colors.Gray, BorderLineStyle.None)
            gcSS_Base.HorizontalGridLine = New BorderLine(Colors.Gray, BorderLineStyle.None)
            gcSS_Base.RowHeader.IsVisible = False
            gcSS_Base.ColumnHeader.IsVisible = False

            ' The tab for this template is selected; the cumulative page logic below relies on
            ' SelectedIndex - 1 then being intNo.
            TabControl1.SelectedIndex = intNo + 1

            ProgressBar1.Value = 1
            StackPanel_progress.Visibility = Visibility.Visible
            TextBlock_ProgressText.Text = ""
            ' The progress display is shown and started at 1% before the long generation work
            ' begins.
            Progress_Change(1, "1%")

            ' _intSortF stays at 1 while pages are generated and goes back to 0 once the page
            ' sheet has been sized.
            _intSortF = 1

            Dicpage = New Dictionary(Of Integer, String)
            ' When _intSakuseiF is 0 the pages are generated; the empty Dicpage is registered
            ' first so the template's key exists while generation fills that same dictionary.
            If _intSakuseiF = 0 Then
                kumitateDic.ValueSet(_dicPageKomokuAll, recTemplateProperty.テンプレートID, Dicpage)

                ' A failure to extract and save the Excel template is only reported, and
                ' generation still goes ahead.
                If H2_Insatu_ViewModelHyoji.ExecTemplate_gcSS_Open(_パターンID, recTemplateProperty, gcSS_Template, gcSS_Base, _strTemplateExcelFileWorkPath) = False Then
                    MessageBox.Show("エクセルテンプレートファイルの取り出しと保存に失敗しました⇒" & _strTemplateExcelFileWorkPath)
                End If

                '起点タブDataGridページ計算


                kumitateDic.ValueSet(_dic定数, "CheckBox_KisotankaHyoji", CheckBox_KisotankaHyoji.IsChecked.ToString)


                ' The main generation pass fills Dicpage with this template's pages and works
                ' through GcSpreadGrid1 and the tab's base grid.
                H2_Insatu_ViewModelHyoji.G2_Renzoku(
                                                intTabNo,
                                                strTemplateID,
                                                _strTemplateExcelFileWorkPath,
                                                gstrWorkExcelFileFullPath,
                                                GcSpreadGrid1,
                                                gcSS_Base,
                                                dicItiran,
                                                _dicL002_L003,
                                                recTemplateProperty,
                                                intSekisanNo,
                                                lstU000_U040_Kijyun,
                                                lstU000_U040_Taisyo,
                                                _recU030_Kijyun,
                                                _recU030_Taisyo,
                                                _パターンID,
                                                Dicpage,
                                                _dic基本項目,
                                                _dic追加項目,
                                                _dicL005,
                                                _dic定数,
                                                _dsSekkeisyo,
                                                _dsSagyo)

                ' A gintEsc value of 2 after generation ends the method here, and the Finally
                ' block still cleans up.
                If gintEsc = 2 Then
                    Exit Sub
                End If

                ' The stored page is reset again so the view built next is drawn fresh instead of
                ' being skipped as already shown.
                _intPageNo_old = -1

                'ビュー作成
                ScrollBar_Cyohyo_Changed(1)

                'メインタブにマスタテンプレートを保存
                Trace.WriteLine($"Disp_Preview_sub　マスタテンプレート保存　開始(タブNo.{intNo});{Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff")}")
                ' The tab's master template grid takes the size of GcSpreadGrid1 and is loaded
                ' with the "最小ページ" template; a load failure throws, which leads to the Catch
                ' block.
                Dim gcSS_Template_G2 As GcSpreadGrid = CType(TabControl1.FindName("GcSS_Template_" & strNo12), GcSpreadGrid)
                gcSS_Template_G2.ColumnCount = GcSpreadGrid1.ColumnCount
                gcSS_Template_G2.RowCount = GcSpreadGrid1.RowCount
                gcSS_Template_G2.Tag = "Template_" & strNo12

                Dim strTemplateFilePath As String = ""
                If _H2_Insatu_ViewModel1.TemplateRead(gcSS_Template_G2, _strTemplateExcelFileWorkPath, strTemplateFilePath, recTemplateProperty.管理区分, _パターンID, recTemplateProperty.テンプレートID, "最小ページ") = False Then
                    Throw New Exception("テンプレートンの読み込みに失敗しました。⇒" & recTemplateProperty.テンプレートID)
                End If
                Trace.WriteLine($"Disp_Preview_sub　複数単価表ページ計算　開始(タブNo.{intNo});{Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff")}")
                ' The multi-unit-price-table pass splits the generated pages and fills the three
                ' Dicpage複数単価表 dictionaries, which are stored and used for output below.
                H2_Insatu_ViewModelHyoji.HukusuTankahyo(intTabNo, strTemplateID, 1, gcSS_Template, gcSS_Base, recTemplateProperty, Nothing, Nothing, dicItiran, Dicpage, Dicpage複数単価表調整ページ番号, Dicpage複数単価表ページ番号, Dicpage複数単価表調整行高さ)
                Trace.WriteLine($"Disp_Preview_sub　複数単価表ページ計算　終了(タブNo.{intNo});{Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff")}")

                '２段積方式の調整行の行高さを元に戻す
                If recTemplateProperty.IsPDF読込の表に合わせる Then
                    ' In the two-row stacking layout, template rows hidden for adjustment are
                    ' shown again at height 10.
                    For Each row1 As Row In gcSS_Template.Rows
                        If row1.IsVisible = False Then
                            row1.IsVisible = True
                            row1.Height = 10
                        End If
                    Next
                End If


                ' The height is divided by the zoom value so the scaled sheet fills the tab; for
                ' example, 600 at a zoom of 0.5 gives 1200.
                gcSS_Base.Height = TabControl1.ActualHeight * (1 / ScaleSlider.Value)
                _intSortF = 0

                ' Dicpage is stored again under the template ID, and the extra page dictionaries
                ' are kept only for one-page multi-table and hide-empty-rows templates.
                kumitateDic.ValueSet(_dicPageKomokuAll, recTemplateProperty.テンプレートID, Dicpage)
                If recTemplateProperty.Is1ページ複数単価表 = True OrElse recTemplateProperty.Is未入力明細非表示 = True Then
                    kumitateDic.ValueSet(_dicPageKomokuAll, "複数単価表ページ番号_" & recTemplateProperty.テンプレートID, Dicpage複数単価表ページ番号)
                    kumitateDic.ValueSet(_dicPageKomokuAll, "調整ページ番号_" & recTemplateProperty.テンプレートID, Dicpage複数単価表調整ページ番号)
                    kumitateDic.ValueSet(_dicPageKomokuAll, "調整行高さ_" & recTemplateProperty.テンプレートID, Dicpage複数単価表調整行高さ)
                End If

                Dim maxPageNo As Integer
                ' For one-page multi-table templates the page count comes from the multi-table
                ' page numbers, and the current page is clamped to it; for example, a scroll value
                ' of 7 with 5 pages shows page 5.
                If recTemplateProperty.Is1ページ複数単価表 = True Then
                    maxPageNo = H2_Insatu_ViewModelHyoji.GetHukusuTankahyoPageCount(Dicpage複数単価表ページ番号)
                    _intPageNo_old = -1
                    If ScrollBar_Cyohyo.Value > maxPageNo Then
                        ScrollBar_Cyohyo_HukusuTankahyo_Changed(maxPageNo)
                    Else
                        ScrollBar_Cyohyo_HukusuTankahyo_Changed(ScrollBar_Cyohyo.Value)
                    End If
                Else
                    maxPageNo = Dicpage.Count
                End If


                ' The scroll bar can reach every page: the multi-table page count, or the number
                ' of entries in Dicpage otherwise.
                ScrollBar_Cyohyo.Maximum = maxPageNo

                For i1 As Integer = 1 To 1
                    Dim strNo000 As String = sv.StrSuti("D2", i1)
                    ' The ribbon button's label keeps the text before its first "-" and gets the
                    ' page count appended, so "明細-P.3" becomes "明細-P.8" when there are 8 pages.
                    CType(Ribbon.FindName("RibbonButton" & strNo000 & "_" & sv.StrSuti("D2", intNo + 5) & "_04"), RibbonButton).Label = Split(CType(Ribbon.FindName("RibbonButton" & strNo000 & "_" & sv.StrSuti("D2", intNo + 5) & "_04"), RibbonButton).Label, "-")(0) & "-P." & maxPageNo
                Next

                ' For types 1 and 2, each list entry gets a cumulative page number, its display
                ' page plus the offset carried in from earlier templates.
                If recTemplateProperty.帳票種類 = 2 Or recTemplateProperty.帳票種類 = 1 Then
                    Dim dicItiranTemp As Dictionary(Of Decimal, String) = New Dictionary(Of Decimal, String)
                    kumitateDic.dicCopy(dicItiranTemp, dicItiran)
                    ' This looks up the multi-table page numbers of the selected tab's template,
                    ' which is this template because SelectedIndex was set to intNo + 1.
                    If _dicPageKomokuAll.ContainsKey("複数単価表ページ番号_" & _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID) = True Then
                        Dim dicIchiran複数単価表 As New Dictionary(Of Integer, Integer)
                        dicIchiran複数単価表 = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, "複数単価表ページ番号_" & _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicIchiran複数単価表)
                        Dim wintMaxPageNo As Integer = -1
                        For Each item As KeyValuePair(Of Decimal, String) In dicItiranTemp
                            If IsNumeric(sm.PrmGet(item.Value, "表示ページ番号")) = True Then
                                Dim 表示ページ番号 As Integer = sm.PrmGet(item.Value, "表示ページ番号")
                                If dicIchiran複数単価表.ContainsKey(表示ページ番号) = True Then
                                    ' The display page is first mapped through the multi-table
                                    ' page numbers; with an offset of 12 and display page 3 mapped
                                    ' to 2, the entry gets 累積ページ番号=14.
                                    dicItiran(item.Key) = sm.PrmSet(item.Value, "累積ページ番号=" & int累積ページ番号Offset + dicIchiran複数単価表(表示ページ番号))
                                    If wintMaxPageNo < int累積ページ番号Offset + dicIchiran複数単価表(表示ページ番号) Then
                                        wintMaxPageNo = int累積ページ番号Offset + dicIchiran複数単価表(表示ページ番号)
                                    End If
                                End If
                            End If
                        Next
                        ' The offset advances to the highest cumulative page given out; if no
                        ' entry had a usable page, it stays as it was.
                        If wintMaxPageNo > -1 Then
                            int累積ページ番号Offset = wintMaxPageNo
                        End If
                    Else
                        Dim wintMaxPageNo As Integer = -1

                        For Each item As KeyValuePair(Of Decimal, String) In dicItiranTemp
                            ' Here an entry is renumbered only if it already has numeric display
                            ' and cumulative page numbers; with an offset of 12 and display page
                            ' 3, it gets 15.
                            If IsNumeric(sm.PrmGet(item.Value, "表示ページ番号")) = True AndAlso IsNumeric(sm.PrmGet(item.Value, "累積ページ番号")) = True Then
                                Dim 表示ページ番号 As Integer = sm.PrmGet(item.Value, "表示ページ番号")
                                dicItiran(item.Key) = sm.PrmSet(item.Value, "累積ページ番号=" & int累積ページ番号Offset + 表示ページ番号)
                                If wintMaxPageNo < int累積ページ番号Offset + 表示ページ番号 Then
                                    wintMaxPageNo = int累積ページ番号Offset + 表示ページ番号
                                End If
                            End If
                        Next
                        If wintMaxPageNo > -1 Then
                            int累積ページ番号Offset = wintMaxPageNo
                        End If

                    End If
                    ' The renumbered entries are copied into the working copy, which is stored as
                    ' this template's page index in _dicItiranAll.
                    kumitateDic.dicCopy(dicItiranTemp, dicItiran)
                    _dicItiranAll(recTemplateProperty.テンプレートID) = dicItiranTemp
                End If

                If recTemplateProperty.Is1ページ複数単価表 = True Then
                    '1ページ代価表は、以下で複数単価表ページ番号を更新する
                    H2_Insatu_ViewModelHyoji.ItiranAll表示ページ振替(intTabNo, recTemplateProperty, _dicItiranAll, Dicpage複数単価表ページ番号)
                End If

            Else
                ' When pages are not regenerated, the dictionaries saved earlier are read back,
                ' and any missing key gives an empty dictionary of the right type.
                Dicpage = kumitateDic.ValueGet(_dicPageKomokuAll, recTemplateProperty.テンプレートID, New Dictionary(Of Integer, String))
                Dicpage複数単価表ページ番号 = kumitateDic.ValueGet(_dicPageKomokuAll, "複数単価表ページ番号_" & recTemplateProperty.テンプレートID, New Dictionary(Of Integer, Integer))
                Dicpage複数単価表調整ページ番号 = kumitateDic.ValueGet(_dicPageKomokuAll, "調整ページ番号_" & recTemplateProperty.テンプレートID, New Dictionary(Of Integer, String))
                Dicpage複数単価表調整行高さ = kumitateDic.ValueGet(_dicPageKomokuAll, "調整行高さ_" & recTemplateProperty.テンプレートID, New Dictionary(Of Integer, Double))
            End If

            '全表一覧タブ作成
            If _H2_Insatu_ViewModel1.G2_SS_MakeHyoList(CheckBox_KisotankaHyoji.IsChecked, recTemplateProperty, _lstZenhyoList, _lstU000_U040_Kijyun, RibbonComboBox_TreeHeder.Text, _dicItiranAll, _dic定数) = False Then
                MessageBox.Show("表の一覧作成に失敗しました。")
            End If

            ZenhyoList_Tumiage_Select_Pre()

            TreeView_Make_All(0)

            _H2_Insatu_ViewModel1.ScaleSliderChanged(TabControl1, ScaleSlider, _lstTemplateProperty)


            ' The finished preview pages, with the multi-table adjustment pages and row heights,
            ' are written out in the requested output mode; the output paths and the workbook
            ' object return to the caller ByRef.
            Disp_Preview_Syuturyoku(intNo, strSyuturyokuMode, Dicpage, recTemplateProperty, strFilePath, strFilePathAll, Dicpage複数単価表調整ページ番号, Dicpage複数単価表調整行高さ, _dic帳票, oXls)

            ' For type 3 the full table list is built again after output, this time following the
            ' checkbox state, and stacked selection is applied to the list grid.
            If _lstTemplateProperty(intNo).帳票種類 = 3 Then

                GcSS_00.SortDescriptions.Clear()


                MakeZenhyolist(CheckBox_KisotankaHyoji.IsChecked, _lstTemplateProperty(intNo))

                _H2_Insatu_ViewModel1.ZenhyoList_Tumiage_Select(_lstZenhyoList, GcSS_00)
            End If


            H2_Insatu_ViewModelHyoji.Dispose()

            'ページ一覧が0件ならシートを非表示
            If _dicPageKomokuAll.ContainsKey(_lstTemplateProperty(intNo).テンプレートID) = True Then
                If _dicPageKomokuAll(_lstTemplateProperty(intNo).テンプレートID).count = 0 Then
                    gcSS_Base.Visibility = Visibility.Hidden
                End If
            End If
            gblnDicKoumoku退避F = False
            If _dicPageKomokuAll.ContainsKey(_lstTemplateProperty(intNo).テンプレートID) = True AndAlso gblnDicKoumoku退避F = True Then

                'ログ採取

                Dim strDic定数File_FullPath As String = IO.Path.Combine(gstrWorkExcelFileFullPath, _lstTemplateProperty(intNo).テンプレートID & ".txt")
                Dim strDic複数単価表ページ番号定数File_FullPath As String = IO.Path.Combine(gstrWorkExcelFileFullPath, "複数単価表ページ番号_" & _lstTemplateProperty(intNo).テンプレートID & ".txt")
                Dim strDic調整ページ番号定数File_FullPath As String = IO.Path.Combine(gstrWorkExcelFileFullPath, "調整ページ番号_" & _lstTemplateProperty(intNo).テンプレートID & ".txt")
                Dim strDic調整行高さ定数File_FullPath As String = IO.Path.Combine(gstrWorkExcelFileFullPath, "調整行高さ_" & _lstTemplateProperty(intNo).テンプレートID & ".txt")

                'テキストファイルがあったら削除
                _H2_Insatu_ViewModel1.dicPageKomokuAll_テキスト削除(_lstTemplateProperty(intNo).テンプレートID)
                Dim skfile As New SkFile

                For Each item As Object In CType(_dicPageKomokuAll(_lstTemplateProperty(intNo).テンプレートID), Object)
                    skfile.Textfile_Append(strDic定数File_FullPath, item.key & "," & item.value & "[ページ区切]")

                Next

                If _dicPageKomokuAll.ContainsKey("複数単価表ページ番号_" & _lstTemplateProperty(intNo).テンプレートID) = True Then
                    For Each item As Object In CType(_dicPageKomokuAll("複数単価表ページ番号_" & _lstTemplateProperty(intNo).テンプレートID), Object)
                        skfile.Textfile_Append(strDic複数単価表ページ番号定数File_FullPath, item.key & "," & item.value & "[ページ区切]")
                    Next
                End If

                If _dicPageKomokuAll.ContainsKey("調整ページ番号_" & _lstTemplateProperty(intNo).テンプレートID) = True Then
                    For Each item As Object In CType(_dicPageKomokuAll("調整ページ番号_" & _lstTemplateProperty(intNo).テンプレートID), Object)
                        skfile.Textfile_Append(strDic調整ページ番号定数File_FullPath, item.key & "," & item.value & "[ページ区切]")
                    Next
                End If
                If _dicPageKomokuAll.ContainsKey("調整行高さ_" & _lstTemplateProperty(intNo).テンプレートID) = True Then
                    For Each item As Object In CType(_dicPageKomokuAll("調整行高さ_" & _lstTemplateProperty(intNo).テンプレートID), Object)
                        skfile.Textfile_Append(strDic調整行高さ定数File_FullPath, item.key & "," & item.value & "[ページ区切]")
                    Next
                End If

                Dim Dic_Base As New Dictionary(Of String, Object)
                For Each item As KeyValuePair(Of String, Object) In _dicPageKomokuAll
                    Dic_Base.Add(item.Key, item.Value)
                    If TypeOf item.Value Is Dictionary(Of String, Object) Then
                        For Each item2 As Object In CType(item.Value, Object)
                            Dic_Base(item.Key)(CType(item2, Object).key) = ""
                        Next
                    End If
                Next
                _dicPageKomokuAll.Clear()
                kumitateDic.dicCopy(_dicPageKomokuAll, Dic_Base)
            End If

        Catch ex As Exception
            ' Any failure is written to the event log and the file log and shown to the user; the
            ' Finally block still restores the tabs, the constants and the cursor.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Disp_Preview_Subの処理に失敗しました" & ex.Message)

        Finally
            ' Cleanup runs on every exit path, including the early Exit Sub paths and exceptions.
            StackPanel_progress.Visibility = Visibility.Collapsed

            Dim sv As New SkStringMath
            ' The same loop as at the start re-enables every visible tab except this template's
            ' own.
            For i1 As Integer = 0 To 10
                Dim strNo As String = sv.StrSuti("D2", i1)
                If intNo + 1 <> i1 Then
                    If CType(TabControl1.FindName("TabItem_" & strNo), TabItem).Visibility = Visibility.Visible Then
                        CType(TabControl1.FindName("TabItem_" & strNo), TabItem).IsEnabled = True
                    End If
                End If
            Next

            ' _dic定数 gets back the values saved at the start, which undoes the pattern options and
            ' the checkbox entry written during this call.
            kumitateDic.dicCopy(_dic定数, dic定数退避)
            'スレッドに戻ると、Curzorが元に戻っていまっているため、スレッド終了時にもう一度設定
            Me.Cursor = Cursors.Arrow
            ' Removing a handler that is not attached does nothing, so these detaches are harmless
            ' even on paths that returned before the handlers were added.
            RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
            RemoveHandler _H2_Insatu_ViewModel1.Update_ProgressChanged, AddressOf Update_ProgressChanged
            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change

        End Try
    End Sub

End Class
