' Redraws the form preview when the page scrollbar moves, for the template on the selected tab.
' The scroll handler gets that template's per-page text from the shared _dicPageKomokuAll store
' through the view model. It works out which entries belong to the scrollbar position and, for
' form type 2, sizes the GcSS grid to that many page blocks copied from its template grid. It then
' hands each entry to dispPage. The two helper functions turn the per-page text into page numbers,
' taking the number from the text where one can be read and otherwise using the entry key.
' _intPageNo_old and _intTabindex_old carry the last shown page and tab between calls.
Option Explicit On
Imports System.Windows.Threading
Imports System.Windows.Automation
Imports SkClasses

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    '20231101　【帳票】生コンスラムプレビューが5月目までしか表示されない

#Region "変数"

#End Region

    ''' <summary>
    ''' Maps each entry key to a page number. It reads the "値" parameter from the text before the
    ''' first "[項目]", using the "[;]" separator, and uses the key itself when that does not parse as
    ''' an integer. For example, key 3 whose text has no readable number maps 3→3. An empty input
    ''' gives an empty map, and Nothing throws in the For Each.
    ''' </summary>
    Private Function PageDataHenka(dicPageNoHenkanTextData As Dictionary(Of Integer, String)) As Dictionary(Of Integer, Integer)
        Dim dicPageNo As New Dictionary(Of Integer, Integer)
        Dim osd As New SkClasses.Common.SkStringMath.SkStringData
        Dim strText As String

        For Each kvp As KeyValuePair(Of Integer, String) In dicPageNoHenkanTextData
            Dim intPageNo As Integer
            Dim intKey As Integer = kvp.Key
            ' Split returns the whole string when "[項目]" is absent, so element 0 always exists.
            strText = Split(kvp.Value, "[項目]")(0)
            If Not Integer.TryParse(osd.PrmGet(strText, "値", "[;]"), intPageNo) Then
                intPageNo = intKey
            End If
            dicPageNo.Add(intKey, intPageNo)
        Next

        Return dicPageNo
    End Function

    ''' <summary>
    ''' Reads the page number of the last entry in the dictionary's enumeration order, with the same
    ''' parse-or-key fallback as PageDataHenka. Nothing or an empty dictionary gives 0.
    ''' </summary>
    Private Function GetHukusuTankahyoLastPageNo(dicPageNoHenkanTextData As Dictionary(Of Integer, String)) As Integer
        Dim intLastPageNo As Integer
        If dicPageNoHenkanTextData Is Nothing OrElse dicPageNoHenkanTextData.Count = 0 Then
            intLastPageNo = 0
        Else
            Dim osd As New SkClasses.Common.SkStringMath.SkStringData
            Dim intPageNo As Integer
            Dim strText As String = dicPageNoHenkanTextData.Last.Value
            strText = Split(dicPageNoHenkanTextData.Last.Value, "[項目]")(0)
            If Not Integer.TryParse(osd.PrmGet(strText, "値", "[;]"), intPageNo) Then
                intPageNo = dicPageNoHenkanTextData.Last.Key
            End If
            intLastPageNo = intPageNo
        End If
        Return intLastPageNo
    End Function

    ''' <summary>
    ''' intValue is the scrollbar position. Tab 0 holds no template, so tab n maps to
    ''' _lstTemplateProperty(n - 1). The checks below keep that index in range and stop the handler
    ''' when the template has no page text.
    ''' </summary>
    Private Sub ScrollBar_Cyohyo_HukusuTankahyo_Changed(intValue As Integer)
        If TabControl1 IsNot Nothing Then
            If TabControl1.SelectedIndex >= 1 Then
                If _lstTemplateProperty.Count >= TabControl1.SelectedIndex Then
                    Dim dicPageNoHenkanTextData = New Dictionary(Of Integer, String)
                    ' The result is keyed by form count, and each value is that form's page text.
                    ' The template ID is the lookup key.
                    dicPageNoHenkanTextData = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicPageNoHenkanTextData)
                    If dicPageNoHenkanTextData.Count <> 0 Then

                        '20200102 ページ更新速度――複数単価表時大幅アップ
                        If intValue <> _intPageNo_old OrElse TabControl1.SelectedIndex <> _intTabindex_old Then
                            ' The block runs only when the page or the tab differs from the one
                            ' shown last, so repeated events for the same position do no work.
                            Trace.WriteLine("帳票プレビュー画面更新開始; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                            Trace.WriteLine("帳票プレビュー画面_データ取得開始; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                            ''スクロールバーのValueから、表示するページ番号(Key)とページ番号(Value)を求める
                            Dim dicMyMemoText As New Dictionary(Of Integer, String)
                            ''対象のKeyとスクロールバーのValue(=ページ番号)を保持する
                            ''【複数単価表の帳票カウント，複数単価表ページ番号】
                            Dim dicPageNoKeyValue As New Dictionary(Of Integer, Integer)
                            Dim dicPageNo As New Dictionary(Of Integer, Integer)
                            Dim dicRowHeight As New Dictionary(Of Integer, Double)
                            Dim osd As New SkClasses.Common.SkStringMath.SkStringData

                            ' 帳票プレビュー画面の非表示項目のデータを取得する
                            dicRowHeight = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, "調整行高さ_" + _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicRowHeight)
                            dicMyMemoText = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, "調整ページ番号_" + _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicMyMemoText)
                            dicPageNo = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, "複数単価表ページ番号_" + _lstTemplateProperty(TabControl1.SelectedIndex - 1).テンプレートID, dicPageNo)

                            Dim lngPageTotalMax As Integer
                            If dicPageNo.Count > 0 Then
                                ''上記データが存在する場合、表示するKeyを検索する
                                If dicPageNo IsNot Nothing Then

                                    ''スクロールバーのValue値と複数単価表のページ番号(但し1ページ複数単価表の場合、ページ番号が1始まりのため-1する)が同じものを抽出する
                                    If dicPageNo.ContainsKey(1) = True AndAlso dicPageNo(1) > 1 Then
                                        ' Rebases page numbers so that key 1 lands on page 1. For
                                        ' example, {1:3, 2:3, 3:4} gives lngSa = 2 and becomes
                                        ' {1:1, 2:1, 3:2}. An index loop is used instead of For
                                        ' Each, because changing values while enumerating the
                                        ' dictionary would throw.
                                        Dim lngSa As Integer = dicPageNo(1) - 1
                                        For i As Integer = 0 To dicPageNo.Count - 1
                                            dicPageNo(dicPageNo.Keys(i)) = dicPageNo.Values(i) - lngSa
                                        Next
                                    End If

                                    ' Collects every form whose page equals the scrollbar value,
                                    ' so one scroll position can show several forms. With the map
                                    ' above, value 1 collects keys 1 and 2.
                                    For Each kvp As KeyValuePair(Of Integer, Integer) In dicPageNo
                                        Dim intKey As Integer = kvp.Key
                                        Dim intValueNo As Integer = kvp.Value

                                        If intValueNo = intValue Then
                                            dicPageNoKeyValue.Add(intKey, intValueNo)
                                        End If
                                    Next
                                End If

                                ''スクロールバーの最大（スクロール数をを知りたいため，複数単価表最大数を用いる）
                                If dicPageNo IsNot Nothing AndAlso dicPageNo.Count > 0 Then
                                    ' The highest page number becomes the scrollbar maximum in the
                                    ' one-page layout. It stays 0 when no page-number data exists.
                                    lngPageTotalMax = dicPageNo.Values.Max
                                End If
                            End If

                            Trace.WriteLine("帳票プレビュー画面_データ取得終了; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
                            Trace.WriteLine("帳票プレビュー画面SS初期化開始; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                            ' Only form type 2 resizes the grid. lngPageCount is the number of
                            ' forms shown at this scroll position, and each form needs one block
                            ' of row1ページ rows.
                            If _lstTemplateProperty(TabControl1.SelectedIndex - 1).帳票種類 = 2 Then
                                Dim lngPageCount As Integer = dicPageNoKeyValue.Count

                                ' The tab index is padded to two digits to find the controls, so
                                ' tab 3 looks up "GcSS_03" and "GcSS_Template_03".
                                Dim intTabNo As String = String.Format("{0:D2}", TabControl1.SelectedIndex)
                                Dim rGcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TabControl1.FindName("GcSS_" + intTabNo)
                                Dim rGcSS_Template As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TabControl1.FindName("GcSS_Template_" + intTabNo)

                                If rGcSS_Template IsNot Nothing Then
                                    If lngPageCount <> 0 AndAlso rGcSS_Template.Tag IsNot Nothing Then    '20240703 項目タグが全く無い場合、
                                        Dim rowAll As Integer, rowSa As Integer
                                        Dim row1ページ As Integer
                                        Dim intRowAdd As Integer

                                        '★TAG行数 = 繰り返す行（ページ飛びの最大行を取得するため，Excel行数ではない）
                                        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(_lstTemplateProperty(TabControl1.SelectedIndex - 1).出力範囲1, ":")(1), 0, row1ページ)
                                        ' The template grid must hold at least one full page,
                                        ' because blocks are copied from its rows 1 to row1ページ.
                                        If rGcSS_Template.RowCount < row1ページ Then
                                            rGcSS_Template.RowCount = row1ページ
                                        End If

                                        ' rowAll is the number of rows needed after the first
                                        ' block, and rowSa is the number present. For example,
                                        ' row1ページ = 40, three forms and an 80-row grid give rowAll
                                        ' = 80 and rowSa = 40, so the grid is short.
                                        rowAll = row1ページ * (lngPageCount - 1)
                                        rowSa = rGcSS.RowCount - row1ページ
                                        If rowSa < 0 Then
                                            rowSa = 0
                                        End If

                                        If rowAll > rowSa Then
                                            '足りない場合
                                            If row1ページ > 0 Then
                                                ' Int truncates, so this counts the whole blocks
                                                ' already present (80 / 40 = 2). The grid then grows
                                                ' to 120 rows, and only block 2 is copied from the
                                                ' template.
                                                intRowAdd = Int(rGcSS.RowCount / row1ページ)
                                                rGcSS.RowCount = row1ページ * lngPageCount
                                                For i2 = intRowAdd To lngPageCount - 1
                                                    _H2_Insatu_ViewModel1.G2_SS_CellCopy(1, 1, 1, row1ページ, rGcSS.ColumnCount, rGcSS_Template, rGcSS, i2, 0)
                                                Next
                                            End If
                                        ElseIf rowAll < rowSa Then
                                            '多い場合
                                            For i2 = row1ページ * lngPageCount To rGcSS.RowCount - 1
                                                rGcSS.Rows(i2).Height = 0
                                            Next i2
                                            intRowAdd = lngPageCount
                                        Else
                                            intRowAdd = lngPageCount
                                        End If

                                        ' Reapplies the template row heights to blocks 0 to
                                        ' intRowAdd - 1. In the short case, intRowAdd still holds
                                        ' the block count from before the copy, so this loop
                                        ' covers only those earlier blocks.
                                        For j As Integer = 0 To intRowAdd - 1
                                            For i As Integer = 0 To row1ページ - 1
                                                rGcSS.Rows(i + row1ページ * j).Height = rGcSS_Template.Rows(i).Height
                                            Next i
                                        Next j

                                        ' Clears the active cell so no cell shows as selected in
                                        ' the preview.
                                        rGcSS.ActiveCellPosition = GrapeCity.Windows.SpreadGrid.CellPosition.Empty
                                    End If
                                End If
                            End If
                            Trace.WriteLine("帳票プレビュー画面SS初期化終了; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                            Trace.WriteLine("帳票プレビュー画面SS表示更新開始; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))

                            ' In the one-page layout, every collected form is drawn in its own
                            ' block at this scroll position. intKeyIndex gives the block's 1-based
                            ' position.
                            If _lstTemplateProperty(TabControl1.SelectedIndex - 1).Is1ページ複数単価表 = True AndAlso dicMyMemoText IsNot Nothing Then
                                Dim intKeyIndex As Integer = 1

                                '1ページ複数単価表のとき
                                ScrollBar_Cyohyo.Maximum = lngPageTotalMax
                                For Each kvp As KeyValuePair(Of Integer, Integer) In dicPageNoKeyValue
                                    Dim intKey As Integer = kvp.Key
                                    If dicPageNoHenkanTextData.ContainsKey(intKey) Then
                                        Trace.WriteLine("帳票プレビュー画面SS表示更新開始：帳票カウント= " & CStr(intKey) & "; " & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
                                        ' The stored page is -1 while blocks are drawn and becomes
                                        ' intValue only after the loop. Until every block is
                                        ' drawn, the change check at the top does not treat this
                                        ' page as shown.
                                        _intPageNo_old = -1
                                        dispPage(intKey, TabControl1.SelectedIndex, dicPageNoHenkanTextData(intKey), _lstTemplateProperty(TabControl1.SelectedIndex - 1), dicMyMemoText(intKey), dicRowHeight, intKeyIndex, dicPageNoHenkanTextData.Count)
                                        intKeyIndex = intKeyIndex + 1
                                        Trace.WriteLine("帳票プレビュー画面SS表示更新終了：帳票カウント= " & CStr(intKey) & "; " & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
                                    End If
                                Next
                                _intPageNo_old = intValue

                                Dim rTrack As New System.Windows.Controls.Primitives.Track
                                rTrack = ScrollBar_Cyohyo.Track
                                If ScrollBar_Cyohyo IsNot Nothing Then
                                    ' The tooltip shows the current position over the maximum, for
                                    ' example "P2/5" at value 2 with a maximum of 5.
                                    ScrollBar_Cyohyo.Track.ToolTip = "P" + CType(Int(ScrollBar_Cyohyo.Value), String) + "/" + CType(lngPageTotalMax, String)
                                End If
                            Else
                                ' In the other layouts, the scrollbar value is itself an entry key
                                ' and the maximum is the entry count. Row heights are passed only
                                ' when unfilled detail rows are hidden.
                                If _lstTemplateProperty(TabControl1.SelectedIndex - 1).Is未入力明細非表示 = True Then
                                    '通常帳票で「未入力明細（単価が空欄の明細）を非表示にする」がチェックされているのとき
                                    If dicPageNoHenkanTextData.ContainsKey(intValue) = True Then
                                        ScrollBar_Cyohyo.Maximum = dicPageNoHenkanTextData.Count
                                        dispPage(intValue, TabControl1.SelectedIndex, dicPageNoHenkanTextData(intValue), _lstTemplateProperty(TabControl1.SelectedIndex - 1), "", dicRowHeight, 1, dicPageNoHenkanTextData.Count)
                                        Dim rTrack As New System.Windows.Controls.Primitives.Track
                                        rTrack = ScrollBar_Cyohyo.Track
                                        If ScrollBar_Cyohyo IsNot Nothing Then
                                            ScrollBar_Cyohyo.Track.ToolTip = "P" + CType(Int(ScrollBar_Cyohyo.Value), String) + "/" + CType(dicPageNoHenkanTextData.Count, String)
                                        End If
                                    End If
                                Else
                                    If dicPageNoHenkanTextData.ContainsKey(intValue) = True Then
                                        ScrollBar_Cyohyo.Maximum = dicPageNoHenkanTextData.Count
                                        ' Without the hide option, dispPage gets no row-height
                                        ' data, so the page keeps its own row heights.
                                        dispPage(intValue, TabControl1.SelectedIndex, dicPageNoHenkanTextData(intValue), _lstTemplateProperty(TabControl1.SelectedIndex - 1), "", Nothing, 1, dicPageNoHenkanTextData.Count)
                                        Dim rTrack As New System.Windows.Controls.Primitives.Track
                                        rTrack = ScrollBar_Cyohyo.Track
                                        If ScrollBar_Cyohyo IsNot Nothing Then
                                            ScrollBar_Cyohyo.Track.ToolTip = "P" + CType(Int(ScrollBar_Cyohyo.Value), String) + "/" + CType(dicPageNoHenkanTextData.Count, String)  'ページ数表示
                                        End If
                                    End If
                                End If
                            End If
                            Trace.WriteLine("帳票プレビュー画面SS表示更新終了; " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff"))
                        End If

                    End If

                End If

            End If

        End If

    End Sub


End Class
