' Builds the preview or the printer, Excel and PDF output for the selected form pattern, and
' rebuilds the selection grid GcSS_00 while keeping its output check marks. Disp_Preview locks the
' window and clears the shared page dictionaries. It then fills per-run settings in _dic定数, hands
' each template to Disp_Preview_sub and, for file or printer output, passes the collected results
' to 最終エクセル出力. In "工事の点在" mode the templates run once for the whole job and once per design
' number, and page data is cached under keys prefixed by the pass number. The Finally block undoes
' the per-run state and unlocks the window however the run ends.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Microsoft.Office.Interop

Partial Public Class H2_Insatu
    Inherits Window

#Region "フィールド"

#End Region


#Region " Singleton サポート "

#End Region

#Region " Private 変数"



    ''' <summary>
    ''' One-shot flag read by GCss_00クリア: when True, the next call rebuilds the grid but skips
    ''' restoring the saved 出力 check marks, and resets the flag to False.
    ''' </summary>
    Private _blnWeldenixPreview As Boolean   ' 2021/12/21 追加

#End Region

#Region " コントロール "
#End Region

    Private Sub Disp_Preview(ByVal strSyuturyokuMode As String)
        Dim _H2_Insatu_ViewModel As New H2_Insatu_ViewModel
        Dim excelApp As Excel.Application
        Dim dtimeTime As DateTime = Now()

#Region "変数定義"
        ' 2021/04/20 追加開始 ---------------------------------------------------------->>>>>
        Dim _Process As New SkClasses.Common.Diagnostics.Process
        ' _Mershal is kept for the Finally block, which releases the Excel COM object through it,
        ' and is also passed to 最終エクセル出力.
        Dim _Mershal As New SkClasses.Common.Runtime.Mershal
        ' 2021/04/20 追加終了 ----------------------------------------------------------<<<<<

        '-----*----- ☆ 2020/1/15 工事管理対応 ----- 
        _dicItiranAll.Clear()
        ' Page data from the previous run is discarded first, so pages collected in this run do
        ' not mix with old ones.
        _dicItiranPageNo.Clear()
        _dicPageKomokuAll.Clear()
        '-----*----- ☆ 2020/1/15 工事管理対応 ----- 
        _dicPageKomokuAll_点在高速化用.Clear()

        ' mid is a progress trail written to the logs on failure. "2" is appended after set-up,
        ' "3" for each template that passes the skip checks and "4" before the final output, so
        ' "12334" means two templates were handled and the final step was reached.
        Dim mid As String = "1"

#End Region

        '###############################################################################
        Try
#Region "テンプレート"
            Dim cDic As New SkClasses.Common.Dictionary
            Dim cStrMath As New SkClasses.Common.SkStringMath.SkStringMath
            Dim cStrData As New SkClasses.Common.SkStringMath.SkStringData
#End Region

            ' The ribbon, tabs and pattern panels stay disabled for the whole run; the Finally
            ' block re-enables them on every exit path.
            _H2_Insatu_ViewModel1.GamenIsEnable(False, Grid_View, Ribbon, TabControl0, TabControl1, StackPanel_ChyohyoPatern, Grid_ChyohyoPaternHenko)

            '------+------+------+------+------+------+------+------+------+------+------+------
            GcSS_00.CommitCellEdit(True)                        ' 2021/09/17 追加
            '------+------+------+------+------+------+------+------+------+------+------+------
            '--- 2014/02/25 表紙クリック時 抜き--- 
            If TabControl1.SelectedIndex > 0 And TabControl1.SelectedIndex < 11 Then
                ' When the selected tab index is 1 to 10, the matching TabItem_ tab is written
                ' back into the settings dictionaries through Hyoshi_Update before any output is
                ' built; a failure only shows a message and the run continues.
                If _H2_Insatu_ViewModel1.Hyoshi_Update(_dic設定値, _dic基本項目, _dic追加項目, TabControl1, TabControl1.FindName("TabItem_" & cStrMath.StrSuti("D2", TabControl1.SelectedIndex)), _lstTemplateProperty) = False Then
                    MessageBox.Show("表紙タブの更新に失敗しました")
                End If
            End If

            '===2013/12/16
            _intSakuseiF = 0 'テンプレート_N0をもとに、下の行から作成していく。
            If _intSakuseiF = 0 Then
            End If

            '▼▼▼ 2019/11/01 追加 ----- 
            Dim _viewModelTigyou As New H2_Insatu_ViewModel

            '初期化
            Dim strDo As String = ""

            Me.ProgressBar1.Minimum = 1
            Me.ProgressBar1.Maximum = 100

            Me.ProgressBar1.Value = 1


            Dim strIf As String = ""

            mid += "2"          '----- ☆ ----- 2022/01/06 追加 -----

            'PDF変換
            If String.IsNullOrWhiteSpace(strSyuturyokuMode) = False AndAlso "Printer　Excel　PDF".Contains(strSyuturyokuMode) = True Then


                ' dtimeTime is taken again here, so the time passed to 最終エクセル出力 marks the start of
                ' the output run rather than the method call.
                dtimeTime = Now()

                ' One Excel instance per run is shared by every Disp_Preview_sub call and the
                ' final output; the Finally block releases it.
                excelApp = New Excel.Application


                '----- ☆ ----- 2014/07/22 ----- START
                ' 前回のワークファイルを削除
                If String.IsNullOrWhiteSpace(_strTemplateExcelFileWorkPath) = False AndAlso _strTemplateExcelFileWorkPath.Length > 4 AndAlso _strTemplateExcelFileWorkPath.Substring(_strTemplateExcelFileWorkPath.Length - 4, 4) = "Work" Then

                    '----- ☆ ----- 2018/12/10 -----
                    For Each filename As String In Directory.GetFiles(_strTemplateExcelFileWorkPath)
                        ' Files are deleted only when the work path ends in "Work", which keeps
                        ' this cleanup inside the work folder.
                        If System.IO.File.Exists(filename) Then
                            Try
                                Dim fa As FileAttributes = File.GetAttributes(filename)
                                ' Only files whose attributes are exactly ReadOnly plus Archive
                                ' get the read-only bit cleared; any other read-only combination
                                ' reaches File.Delete unchanged and lands in the Catch.
                                If fa = (FileAttributes.ReadOnly Or FileAttributes.Archive) Then
                                    File.SetAttributes(filename, fa And (Not FileAttributes.ReadOnly))
                                End If
                                File.Delete(filename)
                            Catch ex As Exception
                                ' Answering Yes stops the run, and the Finally block still
                                ' restores the window; No leaves this file in place and moves on
                                ' to the next one.
                                If MessageBox.Show("前回作成したワークファイルの削除ができません。出力に失敗する可能性があります。" & vbNewLine & _
                                       "開いているエクセルがあれば閉じてください。" & vbNewLine & _
                                       "開いているエクセルがないときは、お手数をおかけして申し訳けありませんが、積算システムを再起動し、再度出力をお試しください。" & vbNewLine & _
                                       "それでも、現象が改善しないときは、コンピュータの再起動をお試しください。" & vbNewLine & vbNewLine & _
                                       "　＝＝＝出力を中止しますか？（いいえの場合は続行します。）＝＝＝" & vbNewLine & vbNewLine & _
                                       ex.Message, "ワークファイルの削除", MessageBoxButton.YesNo) = Windows.MessageBoxResult.Yes Then
                                    Return
                                End If
                            End Try
                        End If
                    Next
                End If

            End If

            ' In 点在 mode this becomes the highest design number found in the settings and is the
            ' upper bound of the pass loop; otherwise it stays 0 and the loop runs once.
            Dim intSyutsuryokuSiteiF As Integer = 0
            Dim strMaxKoujiF As String = ""
            Dim intZensibu As Integer = 0               '----- 2020/01/16 Add
            Dim intTensaibu As Integer = 0              '----- 2020/01/16 Add
            Dim strTensaiIndex As String = ""           '----- 2020/01/16 Add

            ' Looks up the pattern ID in _dic定数, uses it as a key into _dic帳票 and reads that
            ' entry's "定義情報" parameter string; a missing step at any point yields "".
            Dim txt帳票NAME As String = cDic.ValueGet(cDic.ValueGet(_dic帳票, cDic.ValueGet(_dic定数, "パターンID", ""), ""), "定義情報", "")

            '------+------+------+------+------+------+------+------+------
            If strSyuturyokuMode = "Preview" AndAlso String.IsNullOrWhiteSpace(txt帳票NAME) = False AndAlso cStrData.PrmGet(txt帳票NAME, "工事の点在") = "する" Then
                ' Returns before Excel is opened; the Finally block still runs.
                MessageBox.Show("この帳票パターンには「工事の点在」モード（点在する工事の明細を個別に出力）が指定されています。" & vbNewLine & _
                                "このモードでは、プレビューはできません。印刷、Excell、PDFのいずれかを選択してください。", "確認")
                Return

            End If

            If String.IsNullOrWhiteSpace(txt帳票NAME) = False AndAlso cStrData.PrmGet(txt帳票NAME, "工事の点在") = "する" Then
                ' 基準枠 picks which 積算枠 value is used; any value other than "1" or "2" leaves
                ' strMaxKoujiF empty.
                If cDic.ValueGet(_dic定数, "基準枠", "") = "1" Then
                    strMaxKoujiF = cDic.ValueGet(_dic定数, "積算枠1", "")
                ElseIf cDic.ValueGet(_dic定数, "基準枠", "") = "2" Then
                    strMaxKoujiF = cDic.ValueGet(_dic定数, "積算枠2", "")
                End If
                If IsNumeric(strMaxKoujiF) Then

                    '----- ☆ ----- 2020/03/03 -----
                    strMaxKoujiF = (CInt(strMaxKoujiF) + 1).ToString

                End If

                ' Scans settings keys that start with "定数_積算" plus strMaxKoujiF, contain 工種名 and
                ' have a non-blank value. With strMaxKoujiF "4", a key such as "定数_積算4設計書2工種名" is
                ' stripped to "2", and the largest such number is kept.
                For Each dci As KeyValuePair(Of String, Object) In _dic定数
                    If dci.Key.StartsWith("定数_積算" & strMaxKoujiF) AndAlso dci.Key.Contains("工種名") AndAlso String.IsNullOrWhiteSpace(dci.Value) = False Then
                        Dim strKouseiF As String = cStrData.skReplace(dci.Key, "定数_積算" & strMaxKoujiF, "")
                        strKouseiF = cStrData.skReplace(strKouseiF, "工種名", "")
                        strKouseiF = cStrData.skReplace(strKouseiF, "設計書", "")
                        '-----*----- 2020/1/22 修正 START -----
                        If IsNumeric(strKouseiF) AndAlso
                            intSyutsuryokuSiteiF < CInt(strKouseiF) Then
                            intSyutsuryokuSiteiF = CInt(strKouseiF)
                        End If
                        '-----*----- 2020/1/22 修正 E N D -----
                    End If
                Next

                '-------+-------+-------+-------+-------+-------+-------+------+------+------+------+------+------+-------+-------+-------+
                '-----*----- ☆ -----
                cDic.ValueSet(_dic定数, "設計書番号Max", intSyutsuryokuSiteiF)
                ' MakeHyoList fills dicSetu with parameter strings keyed by an index into
                ' _lstU000_U040_Kijyun, which is why the key is converted to Int32 for the lookups
                ' below.
                Dim clsケイセイ As New SeKeisyo
                Dim dicSetu As New Dictionary(Of Decimal, String)
                clsケイセイ.MakeHyoList(False, dicSetu, _lstU000_U040_Kijyun, _dic定数)

                For Each dcSet In dicSetu
                    ' For a top-level row (階層の深さ "0") with a positive 設計番号, the name and total are
                    ' stored once per design number: the ContainsKey test keeps the first row
                    ' found.
                    If IsNumeric(cStrData.PrmGet(dcSet.Value, "設計番号")) AndAlso
                        CInt(cStrData.PrmGet(dcSet.Value, "設計番号")) > 0 AndAlso
                        cStrData.PrmGet(dcSet.Value, "階層の深さ").Trim = "0" AndAlso
                        Not _dic定数.ContainsKey("点在設計_工事名_" & cStrData.PrmGet(dcSet.Value, "設計番号").Trim) Then

                        _dic定数("点在設計_工事名_" & cStrData.PrmGet(dcSet.Value, "設計番号").Trim) = _lstU000_U040_Kijyun.Item(Convert.ToInt32(dcSet.Key)).U040_A011_名称
                        _dic定数("点在設計_工事合計_" & cStrData.PrmGet(dcSet.Value, "設計番号").Trim) = _lstU000_U040_Kijyun.Item(Convert.ToInt32(dcSet.Key)).U040_C014_表題合計_経費明細_最低制限価格_調整金額.ToString
                    End If
                    ' Rows whose string contains "本工事費計" overwrite this entry on each match, so
                    ' the last matching row for a design number wins.
                    If IsNumeric(cStrData.PrmGet(dcSet.Value, "設計番号")) AndAlso
                        CInt(cStrData.PrmGet(dcSet.Value, "設計番号")) > 0 AndAlso
                        dcSet.Value.Contains("本工事費計") Then

                        _dic定数("点在設計_本工事費計_" & cStrData.PrmGet(dcSet.Value, "設計番号").Trim) = _lstU000_U040_Kijyun.Item(Convert.ToInt32(dcSet.Key)).U040_C012_金額.ToString
                    End If
                Next

                ' Counts templates flagged 全体 and 点在 and joins the 点在 template IDs with "[,]"; the
                ' count drives sheet numbering and the ID list selects the page keys cached after
                ' each design pass.
                For Each _TemplateProperty As TemplateProperty In _lstTemplateProperty
                    If cStrData.PrmGet(_TemplateProperty.定義情報, "工事の点在") = "全体" Then      '----- 2020/01/16 Add
                        intZensibu += 1
                    ElseIf cStrData.PrmGet(_TemplateProperty.定義情報, "工事の点在") = "点在" Then      '----- 2020/01/16 Add
                        intTensaibu += 1
                        If String.IsNullOrWhiteSpace(strTensaiIndex) = False Then strTensaiIndex += "[,]"
                        strTensaiIndex += _TemplateProperty.テンプレートID
                    End If
                Next

                cDic.ValueSet(_dic定数, "全体テンプレート数", intZensibu)
                cDic.ValueSet(_dic定数, "点在テンプレート数", intTensaibu)
                cDic.ValueSet(_dic定数, "点在テンプレートID", strTensaiIndex)
                ' gdic定数 now refers to the same dictionary, so later changes to _dic定数 in this run
                ' are seen through it as well.
                gdic定数 = _dic定数

            End If

            ' Index of the last pass whose page data was cached; together with the i > 0 test it
            ' keeps each design pass from being cached twice.
            Dim intTensaiIndexOld As Integer = -1
            Dim _FileLogWriter As New SkClasses.Common.SkFile.SkFile

            ' Pass 0 handles the whole job; in 点在 mode passes 1 to intSyutsuryokuSiteiF each
            ' handle one design number.
            For i As Integer = 0 To intSyutsuryokuSiteiF

                '----- ☆ -----
                If String.IsNullOrWhiteSpace(txt帳票NAME) = False AndAlso cStrData.PrmGet(txt帳票NAME, "工事の点在") = "する" Then
                    ' Disp_Preview_sub and the skip test below read the current pass from
                    ' "点在設計番号".
                    cDic.ValueSet(_dic定数, "点在設計番号", i.ToString)

                End If

                ' The page-start counter restarts for each pass and is advanced per template
                ' below.
                Dim int処理開始テンプレート数 As Integer = 0

                '帳票種類 0:Normal(前への出力も含む) 
                For intCntF = 0 To _strTemplateID.Count - 1
                    If _strTemplateID(intCntF) = "0" Then
                        Continue For
                    End If

                    '----- ☆ -----
                    If IsNumeric(cDic.ValueGet(_dic定数, "点在設計番号", "")) Then
                        ' AndAlso binds tighter than OrElse, so this reads (pass 0 and a 点在
                        ' template) or (a design pass and a 全体 template). Pass 0 skips 点在
                        ' templates, design passes skip 全体 templates, and templates with neither
                        ' flag run in every pass.
                        If CInt(_dic定数("点在設計番号")) = 0 AndAlso
                        cStrData.PrmGet(_lstTemplateProperty(intCntF).定義情報, "工事の点在") = "点在" _
                        OrElse
                        CInt(_dic定数("点在設計番号")) > 0 AndAlso
                        cStrData.PrmGet(_lstTemplateProperty(intCntF).定義情報, "工事の点在") = "全体" Then
                            Continue For
                        Else '----- ☆ -----     
                            Dim intTensaiSheetNo As Integer = 0
                            If CInt(_dic定数("点在設計番号")) = 0 Then
                                intTensaiSheetNo = intCntF
                            Else
                                ' Each design pass gets its own block of sheet numbers: with 2 点在
                                ' templates, template index 5 in pass 3 becomes 5 + 2 × (3 − 1) =
                                ' 9.
                                intTensaiSheetNo = intCntF + (intTensaibu * (CInt(_dic定数("点在設計番号")) - 1))
                            End If
                            cDic.ValueSet(_dic定数, "点在シート番号", intTensaiSheetNo)
                        End If
                    End If
                    '-------+-------+-------+-------+-------+-------+-------+------+------+------+------+------+------+-------+-------+-------+

                    mid += "3"          '----- ☆ ----- 2022/01/06 追加 -----

                    strDo = cStrMath.StrSuti("D2", intCntF + 1)

                    'グリッドクリア
                    If LCase(_lstTemplateProperty(intCntF).出力) = LCase("False") Then
                        DirectCast(TabControl1.FindName("GcSS_" & strDo), GcSpreadGrid).Reset()
                        DirectCast(TabControl1.FindName("DockPanel_" & strDo), DockPanel).Children.Clear()
                        DirectCast(TabControl1.FindName("TabItem_" & strDo), TabItem).Visibility = Visibility.Collapsed
                        TryCast(TabControl1.FindName("TabItem_" & strDo), Windows.Controls.TabItem).Tag = ""

                    Else


                        '開始ページ===============
                        If IsNumeric(cStrData.PrmGet(_lstTemplateProperty(intCntF).定義情報, "開始ページ")) Then
                            ' A numeric 開始ページ sets the counter to that page minus one; otherwise
                            ' only templates whose 帳票種類 is 0 advance it by one, and other kinds
                            ' keep the previous value.
                            int処理開始テンプレート数 = CInt(cStrData.PrmGet(_lstTemplateProperty(intCntF).定義情報, "開始ページ")) - 1
                        ElseIf CDbl(_lstTemplateProperty(intCntF).帳票種類) = 0 Then
                            int処理開始テンプレート数 += 1
                        End If

                        strDo = cStrMath.StrSuti("D2", intCntF + 5)

                        Dim Err_Situ As String = ""
                        Disp_Preview_sub(intCntF, strSyuturyokuMode, _strTemplateID(intCntF), _lstTemplateProperty(intCntF), _intSekeisyoNo, _intSekisanNo, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, Err_Situ, strIf, excelApp, int処理開始テンプレート数)
                        ' Each template's Err_Situ text is appended to strIf with "[,]"
                        ' separators; a non-blank strIf later decides whether the final output
                        ' runs.
                        If strIf <> "" Then strIf += "[,]"
                        strIf = strIf & Err_Situ

                        ' gintEsc = 2 stops the whole run at once; the Finally block still resets
                        ' gintEsc to 0 and unlocks the window.
                        If gintEsc = 2 Then
                            Exit Sub
                        End If
                    End If

                Next


                '----- ☆ -----
                If String.IsNullOrWhiteSpace(txt帳票NAME) = False AndAlso cStrData.PrmGet(txt帳票NAME, "工事の点在") = "する" Then

                    ' The loop enumerates a copy, while dicPageKomokuAll_get is given
                    ' _dicPageKomokuAll itself; the copy is written back after the loop.
                    Dim dicPageKomokuAll As New Dictionary(Of String, Object)
                    cDic.dicCopy(dicPageKomokuAll, _dicPageKomokuAll)

                    For Each dcPage In dicPageKomokuAll
                        If i > intTensaiIndexOld AndAlso i > 0 Then
                            Dim t_tensai As String() = Split(strTensaiIndex, "[,]")
                            For Each tensaiID As String In t_tensai
                                ' Only keys belonging to a 点在 template are cached, under
                                ' "pass_key" such as "2_" plus the key, and a key already cached
                                ' for this pass is not fetched again.
                                If dcPage.Key.Contains(tensaiID) AndAlso Not _dicPageKomokuAll_点在高速化用.ContainsKey(i.ToString & "_" & dcPage.Key) Then
                                    ' The value type follows the key: 複数単価表ページ番号 maps to integers,
                                    ' 調整行高さ to doubles, and 調整ページ番号 and all other keys to strings.
                                    If dcPage.Key.Contains("複数単価表ページ番号") Then
                                        Dim dicT_Rec_N As New Dictionary(Of Integer, Integer)
                                        dicT_Rec_N = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, dcPage.Key, dicT_Rec_N)
                                        _dicPageKomokuAll_点在高速化用.Add(i.ToString & "_" & dcPage.Key, dicT_Rec_N)
                                    ElseIf dcPage.Key.Contains("調整ページ番号") Then
                                        Dim dicT_Text As New Dictionary(Of Integer, String)
                                        dicT_Text = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, dcPage.Key, dicT_Text)
                                        _dicPageKomokuAll_点在高速化用.Add(i.ToString & "_" & dcPage.Key, dicT_Text)
                                    ElseIf dcPage.Key.Contains("調整行高さ") Then
                                        Dim dicT_Double As New Dictionary(Of Integer, Double)
                                        dicT_Double = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, dcPage.Key, dicT_Double)
                                        _dicPageKomokuAll_点在高速化用.Add(i.ToString & "_" & dcPage.Key, dicT_Double)
                                    Else
                                        Dim dicT_Text As New Dictionary(Of Integer, String)
                                        dicT_Text = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, dcPage.Key, dicT_Text)
                                        _dicPageKomokuAll_点在高速化用.Add(i.ToString & "_" & dcPage.Key, dicT_Text)
                                    End If

                                    ' When gblnDicKoumoku退避F is set, each cached entry is appended
                                    ' as "key,value[ページ区切]" to a "pass_key.txt" file in the work
                                    ' folder.
                                    If gblnDicKoumoku退避F Then     ' 2020/02/10 '----- 2020/1/15 変更 -----
                                        For Each _item In _dicPageKomokuAll_点在高速化用.Item(i.ToString & "_" & dcPage.Key)
                                            Call _FileLogWriter.Textfile_Append(Path.Combine(_strTemplateExcelFileWorkPath, i.ToString & "_" & dcPage.Key & ".txt"), _item.Key & "," & _item.Value & "[ページ区切]")
                                        Next

                                        Dim _cnt1 As Integer = _dicPageKomokuAll_点在高速化用.Item(i.ToString & "_" & dcPage.Key).count
                                        '----- ☆ ----- エラーを回避するための定型処理 ----- 　開始 -----
                                        _dicPageKomokuAll_点在高速化用.Item(i.ToString & "_" & dcPage.Key) = New Dictionary(Of Integer, Object)
                                        For ii As Integer = 1 To _cnt1
                                            _dicPageKomokuAll_点在高速化用.Item(i.ToString & "_" & dcPage.Key).add(ii, "")
                                        Next
                                        '----- ☆ ----- エラーを回避するための定型処理 ----- 　終了 -----
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' 2020/02/10 追加
                    cDic.dicCopy(_dicPageKomokuAll, dicPageKomokuAll)   '----- 2020/02/10 '----- 2020/01/22 変更 -----
                    ' Records this pass so its page data is not cached again.
                    intTensaiIndexOld = i
                Else '------+------+------+------+------+------+------+------
                    ' Outside 点在 mode the pass marker stays blank, so the skip test on 点在設計番号 is
                    ' not applied in the next pass.
                    cDic.ValueSet(_dic定数, "点在設計番号", "")
                End If

            Next

            '印刷 pdf作成===============
            If String.IsNullOrWhiteSpace(strSyuturyokuMode) = False AndAlso "Printer　Excel　PDF".Contains(strSyuturyokuMode) = True Then

                mid += "4"          '----- ☆ ----- 2022/01/06 追加 -----

                ' If strIf stayed blank, no template produced a result and only a message is
                ' shown.
                If String.IsNullOrWhiteSpace(strIf) = False Then

                    '------------------------------------------------------------------
                    SeikaFileNameString = get_SeikaFileNameString(-1)
                    ' SeikaFileNameString is computed first with -1; then the collected results,
                    ' the start time and the shared Excel instance go to 最終エクセル出力.
                    Call 最終エクセル出力(strSyuturyokuMode, strIf, dtimeTime, excelApp, _Process, _Mershal, "", _lstTemplateProperty)
                    '------------------------------------------------------------------
                Else
                    MessageBox.Show("出力データはありませんでした。" & vbNewLine & "有効な出力対象明細が選択されていない、対応した様式の帳票が指定されていないなどの可能性があります。")
                End If

            End If
#Region "変換"
        Catch ex As Exception

            ' The mid trail is logged with the message to show how far the run got.
            myEventlog.WriteEntry(ex.Message & vbNewLine & mid, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message & vbNewLine & mid, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
            Exit Sub
        Finally
            ' Releases the Excel instance created for this run.
            _Mershal.ReleaseComObject(excelApp)     ' 2021/04/20 追加
            ' Progress and right-click handlers are detached here, so they are removed on every
            ' exit path, including early returns.
            RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
            RemoveHandler _H2_Insatu_ViewModel1.Update_ProgressChanged, AddressOf Update_ProgressChanged '----- 2020/12/4 追加 -----
            RemoveHandler _H2_Insatu_ViewModel1.ProgressBaer_changed, AddressOf Progress_Change '----- 2020/12/20 追加 -----
            RemoveHandler GcSSCodeTukekaePatern.MouseRightButtonDown, AddressOf GcSSCodeTukekaePatern_PreviewMouseRightButtonDown
            Dim cDicEnd As New SkClasses.Common.Dictionary
            cDicEnd.ValueSet(_dic定数, "点在設計番号", "")

            ' Only design numbers 1 to 30 have their per-design name, total and 本工事費計 keys
            ' removed.
            For i As Integer = 1 To 30
                If _dic定数.ContainsKey("点在設計_工事名_" & i.ToString) Then _dic定数.Remove("点在設計_工事名_" & i.ToString)
                If _dic定数.ContainsKey("点在設計_工事合計_" & i.ToString) Then _dic定数.Remove("点在設計_工事合計_" & i.ToString)
                If _dic定数.ContainsKey("点在設計_本工事費計_" & i.ToString) Then _dic定数.Remove("点在設計_本工事費計_" & i.ToString)
            Next
            _H2_Insatu_ViewModel1.GamenIsEnable(True, Grid_View, Ribbon, TabControl0, TabControl1, StackPanel_ChyohyoPatern, Grid_ChyohyoPaternHenko)
            ' Clears the escape request so the next run starts without it.
            gintEsc = 0
        End Try

        '-----------+-------+-------+-------+-------+-------+-------+-------+-------+-------+-------+-------+-------+-------+

#End Region

    End Sub

    ''' <summary>
    ''' Rebuilds the GcSS_00 selection grid while keeping the user's 出力 check marks. It saves them
    ''' by row, resets the grid, re-applies the output column setup and the stacked list, then
    ''' writes the marks back only when the row count is unchanged. It does nothing when the first
    ''' column has no header, and returns False after logging if anything throws.
    ''' </summary>
    Private Function GCss_00クリア() As Boolean

        Try
            Dim _viewModel As New H2_Insatu_ViewModel
            If String.IsNullOrWhiteSpace(GcSS_00.Columns(0).Header) = False Then

                ' The array has Rows.Count + 1 slots, because VB array bounds are upper bounds;
                ' only the first Rows.Count are used.
                Dim _sentaku As Boolean() = New Boolean(GcSS_00.Rows.Count) {}

                Dim _introwsMax As Integer = GcSS_00.Rows.Count   ' 2021/02/01 追加
                For i = 0 To GcSS_00.Rows.Count - 1
                    _sentaku(i) = CType(GcSS_00.Cells(i, "出力").Value, Boolean)
                Next

                GcSS_00.Reset()

                ' 2024/05/21 追加 「出力区分は保持」 ------------ 開始↓ ------------
                _viewModel.SentakuSyuturyoku(GcSS_00, Global_Variable.Program_Mode)     '---- 2021/10/15 追加  「出力項目の設定」 ----
                ' 2024/05/21 追加 「出力区分は保持」 ------------ 終了↑ -------------

                _viewModel.ZenhyoList_Tumiage_Select(_lstZenhyoList, GcSS_00) '積み上げリストの表示 '2014/11/17

                ' The one-shot flag makes this call return right after the rebuild, leaving the
                ' fresh 出力 values in place.
                If _blnWeldenixPreview = True Then    ' 2021/12/21 追加
                    _blnWeldenixPreview = False       ' 2021/12/21 追加
                    Return True                        ' 2021/12/21 追加
                End If                                 ' 2021/12/21 追加


                '------+-------+-------+-------+-------+-------+-------+
                ' 2021/02/04 追加
                If _introwsMax = GcSS_00.Rows.Count = True Then   ' 2021/02/01 追加

                    For i = 0 To GcSS_00.Rows.Count - 1
                        GcSS_00.Cells(i, "出力").Value = _sentaku(i)
                    Next

                End If
                '------+-------+-------+-------+-------+-------+-------+

            End If
            ' Also returned when the grid had no header and nothing was changed.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

End Class
