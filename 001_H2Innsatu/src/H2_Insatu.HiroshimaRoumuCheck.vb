' Keeps three spreadsheet grids on the print window consistent. Wage cells in GcSS_Hiroshima01 are
' unlocked, highlighted, locked or emptied depending on whether the matching labour item has a
' positive amount in GcSS_Hiroshima00. Settings committed in GcSS_HiroshimaTeigi are stored into
' _HirosimaUtiwakeData, and output check boxes in GcSS_Hiroshima00 spread along the detail
' hierarchy. _HirosimaUtiwakeData is the shared state: it maps labour names to detail keys and
' detail keys to rows carrying grid positions and parent IDs, alongside the flags
' _intHiroshimaEditF and _blnButton_HiroshimaUtiwakeReview_IsEnabled. A settings change sets the
' review flag, and the review button rebuilds the preview only while that flag is set, then resets
' it.
Imports System.Windows
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses
Imports H2.Common
Imports SkClasses.UserControls
Imports H2.Innsatu.Common
Imports H2.Common.Models
Imports H2.Common.ViewModels
Imports H2.Common.ViewModels.WindowsModels
Imports H2.Common.SK

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

#Region "Disp_Preview_内訳_各項目以外_広島_Setを分割"

    ''' <summary>
    ''' Re-evaluates one wage cell after an edit: intSSColIndex is the GcSS_Hiroshima00 amount
    ''' column, intSSRowIndex the labour row and intSSCol1 the edited GcSS_Hiroshima01 column. The
    ''' background is cleared when any design detail listed for the labour item has a positive
    ''' amount in that column. Otherwise the cell is coloured #FFFFFF80 when blank or zero and
    ''' LightGreen when it holds a nonzero number. Unlike CheckHiroshimaUtiwakeRoumu, this method
    ''' never locks the cell or shows a message.
    ''' </summary>
    Private Sub CheckHiroshimaUtiwakeRoumuRow(intSSColIndex As Integer, intSSRowIndex As Integer, intSSCol1 As Integer)
        Dim strRoumuItemName As String = GcSS_Hiroshima01.Cells(intSSRowIndex, 1).Text

        Dim blnFunou As Boolean = False
        If String.IsNullOrWhiteSpace(strRoumuItemName) = False Then
            ' Drops everything up to and including the first ")", so "(3)交通誘導員A" becomes "交通誘導員A";
            ' with no ")" IndexOf returns -1 and the whole text is kept.
            strRoumuItemName = strRoumuItemName.Substring(strRoumuItemName.IndexOf(")") + 1)

            ' Renames the three grid labels to the names used as keys of dic労務費一覧; every other
            ' name passes through unchanged.
            Select Case strRoumuItemName
                Case "機械設備製作工標準賃金"
                    strRoumuItemName = "機械設備製作工"

                Case "交通誘導員A"
                    strRoumuItemName = "交通誘導警備員A"

                Case "交通誘導員B"
                    strRoumuItemName = "交通誘導警備員B"

                Case Else

            End Select
            Dim l設計書Indexs As List(Of Integer)
            ' An item with no entry gets an empty list, so the loop finds nothing and blnFunou
            ' stays False.
            If _HirosimaUtiwakeData.dic労務費一覧.ContainsKey(strRoumuItemName) Then
                l設計書Indexs = _HirosimaUtiwakeData.dic労務費一覧(strRoumuItemName)
            Else
                l設計書Indexs = New List(Of Integer)
            End If

            For Each l設計書Index In l設計書Indexs
                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(l設計書Index) Then
                    Dim row設計書明細 = _HirosimaUtiwakeData.設計書明細Data(l設計書Index)
                    ' RowIndex must point at a data row of GcSS_Hiroshima00; 0 and out-of-range
                    ' values are skipped instead of read.
                    If row設計書明細 IsNot Nothing _
                    AndAlso row設計書明細.RowIndex > 0 _
                    AndAlso row設計書明細.RowIndex < GcSS_Hiroshima00.RowCount Then
                        Dim decKingaku As Decimal
                        ' Blank or non-numeric text counts as 0, and one positive amount is
                        ' enough, so the loop exits at the first one.
                        If Decimal.TryParse(GcSS_Hiroshima00.Cells(row設計書明細.RowIndex, intSSColIndex).Text, decKingaku) = False Then
                            decKingaku = 0
                        End If
                        If decKingaku > 0 Then
                            blnFunou = True
                            Exit For
                        End If
                    End If
                End If
            Next


            Dim decRoumuKinngaku As Decimal
            If Decimal.TryParse(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1).Text, decRoumuKinngaku) = False Then
                decRoumuKinngaku = 0
            End If
            ' Zero and unparseable entries are emptied here, so the blank test further down also
            ' covers them.
            If decRoumuKinngaku = 0 Then
                GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1).Value = Nothing
            End If

            If blnFunou Then

                CType(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1), Cell).Background = Nothing

            Else
                ' For the 土木災害簡略版 form type the background is left as it was when no amount is
                ' found.
                If _HirosimaUtiwakeData.帳票種類 <> 広島県内訳書種類.土木災害簡略版 Then
                    If String.IsNullOrWhiteSpace(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1).Text) Then
                        CType(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1), Cell).Background = New System.Windows.Media.SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
                    Else

                        If decRoumuKinngaku = 0 Then
                            GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1).Value = Nothing
                            CType(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1), Cell).Background = New System.Windows.Media.SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
                        Else
                            ' Only a nonzero number in a cell without a matching amount gets
                            ' LightGreen.
                            CType(GcSS_Hiroshima01.Cells(intSSRowIndex, intSSCol1), Cell).Background = New System.Windows.Media.SolidColorBrush(ColorConverter.ConvertFromString("LightGreen"))
                        End If
                    End If
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Applies the wage-cell rules for one GcSS_Hiroshima00 column to every labour row of
    ''' GcSS_Hiroshima01. Only columns 14 to 24 are handled: column c maps to the wage pair starting
    ''' at (c - 14) * 2 + 4, so 16 gives columns 8 and 9. If a row's item has a positive amount,
    ''' both cells are unhighlighted and unlocked; otherwise they are highlighted and locked, any
    ''' content is erased, and one message follows the loop.
    ''' </summary>
    Private Sub CheckHiroshimaUtiwakeRoumu(intSSColIndex As Integer)
        Dim capacity As Integer = 4
        Dim strRoumuItemName As String
        Dim intCol労務費の県庁への出力列 As Integer
        Dim blnChangeFlg As Boolean = False
        ' dic労務費一覧 is required even for 土木災害簡略版, which does not read it below.
        If _HirosimaUtiwakeData IsNot Nothing AndAlso _HirosimaUtiwakeData.dic労務費一覧 IsNot Nothing Then

            Select Case intSSColIndex
                ' Case 14 matches before the range and gives 4, the same value the range formula
                ' yields for 14.
                Case 14
                    intCol労務費の県庁への出力列 = capacity
                Case 14 To 24
                    intCol労務費の県庁への出力列 = (intSSColIndex - 14) * 2 + capacity
                Case Else
                    Exit Sub
            End Select

            Try
                ' Only rows from 7 down are treated as labour rows.
                For intRowIndex As Integer = 7 To GcSS_Hiroshima01.RowCount - 1

                    strRoumuItemName = GcSS_Hiroshima01.Cells(intRowIndex, 1).Text
                    Dim blnFunou As Boolean = False
                    If String.IsNullOrWhiteSpace(strRoumuItemName) = False Then
                        strRoumuItemName = strRoumuItemName.Substring(strRoumuItemName.IndexOf(")") + 1)

                        Select Case strRoumuItemName
                            Case "機械設備製作工標準賃金"
                                strRoumuItemName = "機械設備製作工"

                            Case "交通誘導員A"
                                strRoumuItemName = "交通誘導警備員A"

                            Case "交通誘導員B"
                                strRoumuItemName = "交通誘導警備員B"

                            Case Else

                        End Select

                        Dim l設計書Indexs As List(Of Integer)
                        ' For 土木災害簡略版 the detail lookup is replaced by one test: the item must be
                        ' in 労務単価Max and row 12 of the amount column must be positive. Row 12 is
                        ' the same for every labour row, so all listed items in that column get
                        ' the same result.
                        If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                            Dim dec最大賃金 As Decimal
                            If _HirosimaUtiwakeData.労務単価Max IsNot Nothing AndAlso _HirosimaUtiwakeData.労務単価Max.ContainsKey(strRoumuItemName) Then
                                If Decimal.TryParse(GcSS_Hiroshima00.Cells(12, intSSColIndex).Text, dec最大賃金) = False Then
                                    dec最大賃金 = 0
                                End If
                                If dec最大賃金 > 0 Then
                                    blnFunou = True
                                End If
                            End If
                        Else
                            If _HirosimaUtiwakeData.dic労務費一覧.ContainsKey(strRoumuItemName) Then
                                l設計書Indexs = _HirosimaUtiwakeData.dic労務費一覧(strRoumuItemName)
                            Else
                                l設計書Indexs = New List(Of Integer)
                            End If

                            For Each l設計書Index In l設計書Indexs
                                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(l設計書Index) Then
                                    Dim row設計書明細 = _HirosimaUtiwakeData.設計書明細Data(l設計書Index)
                                    If row設計書明細 IsNot Nothing _
                                    AndAlso row設計書明細.RowIndex > 0 _
                                    AndAlso row設計書明細.RowIndex < GcSS_Hiroshima00.RowCount Then

                                        Dim decKingaku As Decimal
                                        If Decimal.TryParse(GcSS_Hiroshima00.Cells(row設計書明細.RowIndex, intSSColIndex).Text, decKingaku) = False Then
                                            decKingaku = 0
                                        End If
                                        If decKingaku > 0 Then
                                            blnFunou = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' Index 0 and 1 address the two adjacent wage cells that belong to one
                        ' amount column.
                        For 時間工数Index = 0 To 1
                            If blnFunou Then
                                CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Background = Nothing

                                ' A cell locked by an earlier pass, when the column had no amount,
                                ' is unlocked so it can be edited again.
                                If CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Locked Then
                                    CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Locked = False
                                End If

                                ' The minimum wage is pre-filled only in the first cell of the
                                ' first pair, only with AutoSet最低賃金 on, and only into an empty
                                ' cell, so typed values are kept; a 0 from GetInitial最低賃金 leaves
                                ' the cell blank.
                                If 時間工数Index = 0 AndAlso intCol労務費の県庁への出力列 = _intCol労務入力開始列 AndAlso _HirosimaUtiwakeData.AutoSet最低賃金 Then
                                    If String.IsNullOrWhiteSpace(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index).Text) Then
                                        Dim decKinnRituRate As Decimal
                                        decKinnRituRate = _HirosimaUtiwakeData.GetInitial最低賃金(strRoumuItemName)
                                        If decKinnRituRate <> 0 Then
                                            GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index).Value = decKinnRituRate
                                        End If
                                    End If
                                End If
                            Else
                                If String.IsNullOrWhiteSpace(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index).Text) Then
                                    CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Background = New System.Windows.Media.SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
                                    CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Locked = True
                                Else

                                    ' An entered value in a cell that does not apply is erased and
                                    ' blnChangeFlg is set, so the user is told once after all rows
                                    ' instead of once per cell.
                                    CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Background = New System.Windows.Media.SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
                                    CType(GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index), Cell).Locked = True

                                    GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 時間工数Index).Value = Nothing

                                    blnChangeFlg = True
                                End If
                            End If
                        Next
                    End If
                Next
                If blnChangeFlg Then
                    MessageBox.Show("労務賃金が入力されていましたが、対象ではないので、クリアしました。")
                End If
            Catch ex As Exception
                ' Any exception is shown to the user, and the rows after it are not processed.
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the column check for 13 through 25; 13 and 25 fall outside 14 to 24 and return at once,
    ''' so eleven columns do work.
    ''' </summary>
    Private Sub CheckHiroshimaUtiwakeRoumuAll()
        For intColIndex As Integer = 13 To 25
            CheckHiroshimaUtiwakeRoumu(intColIndex)
        Next
    End Sub

#End Region

#Region "登録_労務費データ"

    ''' <summary>
    ''' When the GcSS_Hiroshima00 cell at the given row and column holds a positive amount, empties
    ''' wage cells in GcSS_Hiroshima01 for each labour row named in that row's check string. Columns
    ''' map one-to-one here: 12 to 22 become 4 to 14 (col - 12 + 4), so 15 gives 7, and that column
    ''' and the next are both emptied. Other columns return at once.
    ''' </summary>
    Private Sub CheckHiroshimaUtiwakeRoumu(intSSRowIndex As Integer, intSSColIndex As Integer)
        Dim capacity As Integer = 4
        Dim strRoumuItemName As String
        Dim intCol労務費の県庁への出力列 As Integer
        If _HirosimaUtiwakeData IsNot Nothing Then
            Select Case intSSColIndex
                Case 12
                    intCol労務費の県庁への出力列 = capacity
                Case 12 To 22
                    intCol労務費の県庁への出力列 = intSSColIndex - 12 + capacity
                Case Else
                    Exit Sub
            End Select
            Dim decKingaku As Decimal
            If Decimal.TryParse(GcSS_Hiroshima00.Cells(intSSRowIndex, intSSColIndex).Text, decKingaku) = False Then
                decKingaku = 0
            End If
            If decKingaku > 0 Then
                ' An empty check string skips the pass over the labour rows.
                Dim strCheckString As String = _HirosimaUtiwakeData.Get労務費Checkデータ(intSSRowIndex)
                If strCheckString <> "" Then
                    For intRowIndex As Integer = 7 To GcSS_Hiroshima01.RowCount - 1
                        strRoumuItemName = GcSS_Hiroshima01.Cells(intRowIndex, 1).Text
                        ' Same ")" trimming and renaming as the other two checks; the three copies
                        ' have to agree, or a name would match in one check and not another.
                        strRoumuItemName = strRoumuItemName.Substring(strRoumuItemName.IndexOf(")") + 1)

                        Select Case strRoumuItemName
                            Case "機械設備製作工標準賃金"
                                strRoumuItemName = "機械設備製作工"

                            Case "交通誘導員A"
                                strRoumuItemName = "交通誘導警備員A"

                            Case "交通誘導員B"
                                strRoumuItemName = "交通誘導警備員B"

                            Case Else

                        End Select
                        ' Wrapping the name in [_労_] markers, e.g. "[_労_]機械設備製作工[_労_]", matches
                        ' whole names only, so a name that is part of a longer one is not hit.
                        If strCheckString.Contains("[_労_]" & strRoumuItemName & "[_労_]") Then

                            GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列).Value = Nothing

                            GcSS_Hiroshima01.Cells(intRowIndex, intCol労務費の県庁への出力列 + 1).Value = Nothing
                        End If
                    Next
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Stores a committed edit of the 設定 column under the name in the same row's 項目名 column.
    ''' Changes that could discard entered amounts ask first. Answering No restores the previous
    ''' text and returns before Set設定値, so nothing is stored or flagged.
    ''' </summary>
    Private Sub GcSS_HiroshimaTeigi_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSS_HiroshimaTeigi.CellEditEnded
        If e.EditAction = SpreadEditAction.Commit Then
            If e.CellPosition.ColumnName = "設定" Then
                Dim strValue As String = GcSS_HiroshimaTeigi.Cells(e.CellPosition.Row, e.CellPosition.Column).Text
                Dim strItemName As String = GcSS_HiroshimaTeigi.Cells(e.CellPosition.Row, "項目名").Text

                ' Created on demand so Set設定値 at the end always has a target.
                If _HirosimaUtiwakeData Is Nothing Then
                    _HirosimaUtiwakeData = New H2_HiroshimaUtiwake
                End If
                Select Case strItemName

                    Case "下請負人の列数"
                        Dim intHimoukeColCount As Integer
                        If Integer.TryParse(strValue, intHimoukeColCount) Then
                            If intHimoukeColCount < 10 Then
                                ' Asks for confirmation when input exists at column 12 + n + 3,
                                ' which is column 18 for n = 3. Counts of 10 or more and
                                ' non-numeric text skip the prompt but are still stored below.
                                If CheckHiroshmaUtiwakeInputValue(GcSS_Hiroshima00, 12 + intHimoukeColCount + 3) = True Then
                                    If MessageBox.Show("下請負人の列数を変更すると、下請負人の入力が消えます。変更してもよろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                                        ' The cell text is reset from the stored column count, so
                                        ' the grid again matches _HirosimaUtiwakeData.
                                        GcSS_HiroshimaTeigi.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = _HirosimaUtiwakeData.下請負表示列数
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                    Case "直工積上レベル", "経費積上レベル"
                        ' Both level settings are guarded by input in column 14 of
                        ' GcSS_Hiroshima00, whatever the column count.
                        If CheckHiroshmaUtiwakeInputValue(GcSS_Hiroshima00, 14) = True Then

                            If MessageBox.Show(strItemName & "を変更すると、下請負人の入力金額が消える可能性があります。変更してもよろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                                GcSS_HiroshimaTeigi.Cells(e.CellPosition.Row, e.CellPosition.Column).Text = _HirosimaUtiwakeData.Get設定値(strItemName)
                                Exit Sub
                            End If
                        End If

                    Case "入札者の出力設定"
                        If _HirosimaUtiwakeData IsNot Nothing Then
                            ' The stored 出力会社名代表者名 value is reset to empty whenever this setting
                            ' changes.
                            _HirosimaUtiwakeData.出力会社名代表者名 = ""
                        End If
                End Select

                ' Runs for every item name, including names not listed above and column counts
                ' that skipped the prompt.
                _HirosimaUtiwakeData.Set設定値(strItemName, strValue)
                _intHiroshimaEditF = 1
                _blnButton_HiroshimaUtiwakeReview_IsEnabled = True
            End If
        End If
    End Sub

#Region "スケールスライダー"

    Private Sub ScaleSlider_Hiroshima_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

    End Sub

    ''' <summary>
    ''' Steps down by 0.1 and rounds to one decimal with CInt(v * 10) / 10, removing floating drift:
    ''' 0.3 - 0.1 gives 0.19999999999999998, times 10 is 1.9999999999999998, CInt gives 2, so 0.2.
    ''' CInt rounds exact halves to even.
    ''' </summary>
    Private Sub Button_ScaleSlider_Minus_Hiroshima_Hyoshi_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider_Hiroshima_Hyoshi.Value -= 0.1
        ScaleSlider_Hiroshima_Hyoshi.Value = CInt(ScaleSlider_Hiroshima_Hyoshi.Value * 10) / 10


    End Sub

    Private Sub Button_ScaleSlider_Plus_Hiroshima_Hyoshi_Click(sender As Object, e As RoutedEventArgs)
        ' Same rounding on the way up: 0.2 + 0.1 gives 0.30000000000000004, which rounds back to
        ' 0.3.
        ScaleSlider_Hiroshima_Hyoshi.Value += 0.1
        ScaleSlider_Hiroshima_Hyoshi.Value = CInt(ScaleSlider_Hiroshima_Hyoshi.Value * 10) / 10


    End Sub

    ''' <summary>
    ''' Same stepping and rounding as the _Hyoshi buttons, applied to ScaleSlider_Hiroshima.
    ''' </summary>
    Private Sub Button_ScaleSlider_Minus_Hiroshima_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider_Hiroshima.Value -= 0.1
        ScaleSlider_Hiroshima.Value = CInt(ScaleSlider_Hiroshima.Value * 10) / 10


    End Sub

    Private Sub Button_ScaleSlider_Plus_Hiroshima_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider_Hiroshima.Value += 0.1
        ScaleSlider_Hiroshima.Value = CInt(ScaleSlider_Hiroshima.Value * 10) / 10


    End Sub

    ''' <summary>
    ''' Same stepping and rounding as the other scale buttons, applied to
    ''' ScaleSlider_Hiroshima_Seiyaku.
    ''' </summary>
    Private Sub Button_ScaleSlider_Minus_Hiroshima_Seiyaku_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider_Hiroshima_Seiyaku.Value -= 0.1
        ScaleSlider_Hiroshima_Seiyaku.Value = CInt(ScaleSlider_Hiroshima_Seiyaku.Value * 10) / 10


    End Sub

    Private Sub Button_ScaleSlider_Plus_Hiroshima_Seiyaku_Click(sender As Object, e As RoutedEventArgs)
        ScaleSlider_Hiroshima_Seiyaku.Value += 0.1
        ScaleSlider_Hiroshima_Seiyaku.Value = CInt(ScaleSlider_Hiroshima_Seiyaku.Value * 10) / 10


    End Sub

#End Region

    ''' <summary>
    ''' Handles every edit end in GcSS_Hiroshima01 without checking EditAction; only the 22 columns
    ''' from _intCol労務入力開始列 (11 pairs) and rows from 7 are checked.
    ''' </summary>
    Private Sub GcSS_Hiroshima01_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs) Handles GcSS_Hiroshima01.CellEditEnded
        If e.CellPosition.Column >= _intCol労務入力開始列 Then
            If e.CellPosition.Column <= _intCol労務入力開始列 + 21 Then
                If e.CellPosition.Row >= 7 Then
                    Dim intSSCol0 As Integer
                    ' Halves the offset to find the amount column: offset 5 gives Int(2.5) = 2, so
                    ' column 16, matching the pairing used by CheckHiroshimaUtiwakeRoumu.
                    intSSCol0 = Int((e.CellPosition.Column - _intCol労務入力開始列) / 2) + 14
                    ' Rows without a labour name are ignored and do not mark the sheet as edited.
                    If String.IsNullOrWhiteSpace(GcSS_Hiroshima01.Cells(e.CellPosition.Row, 1).Text) = False Then

                        CheckHiroshimaUtiwakeRoumuRow(intSSCol0, e.CellPosition.Row, e.CellPosition.Column)

                        _intHiroshimaEditF = 1

                    End If

                End If
            End If
        End If
    End Sub

    Private Sub Button_HiroshimaUtiwakeReView_Click(sender As Object, e As RoutedEventArgs)
        ' Any settings edit still open in GcSS_HiroshimaTeigi is committed first, so its handler
        ' can set the flag before the flag is read.
        GcSS_HiroshimaTeigi.CommitCellEdit(True)
        If _blnButton_HiroshimaUtiwakeReview_IsEnabled Then

            Dim intHimoukeColCount As Integer = _HirosimaUtiwakeData.下請負表示列数
            ' Input at column 15 + count, e.g. 18 for a count of 3, lies past the columns kept at
            ' that count. This is the same column the settings handler tests as 12 + n + 3.
            If CheckHiroshmaUtiwakeInputValue(GcSS_Hiroshima00, 15 + intHimoukeColCount) = True Then

                If MessageBox.Show("現在の設定の下請負人の列数= " & intHimoukeColCount & " では、入力の消える下請負人が存在します。" & vbCrLf &
                    "このまま再作成してもよろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                    MessageBox.Show("処理を中止します。", "確認")
                    Exit Sub
                End If

                ' After the user agrees, the breakdown cells are cleared through the view model.
                ' The Fukuyama variant is used for the 山口 and 福山 form types, with count + 1, 10
                ' and the detail start row offset passed on.
                Dim objInsatu_VMH As New H2_Insatu_ViewModelHyoji
                objInsatu_VMH._dic定数 = _dic定数
                objInsatu_VMH._dic追加項目 = _dic追加項目

                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.山口, 広島県内訳書種類.山口_土木災害対応版, 広島県内訳書種類.福山
                        objInsatu_VMH.Disp_Preview_Hiroshima_内訳書データClear_Fukuyama(GcSS_Hiroshima00, intHimoukeColCount + 1, 10, _HirosimaUtiwakeData.Get内訳明細開始RowOffset)

                    Case Else
                        objInsatu_VMH.Disp_Preview_Hiroshima_内訳書データClear(GcSS_Hiroshima00, intHimoukeColCount + 1, 10, _HirosimaUtiwakeData.Get内訳明細開始RowOffset)

                End Select

            End If
            ' The flag is reset before the rebuild, so further clicks do nothing until another
            ' setting changes.
            _blnButton_HiroshimaUtiwakeReview_IsEnabled = False
            Me.Cursor = Input.Cursors.Wait

            Disp_Preview_Hiroshima()
            HiroshimaUtiwakeVisibleChange(True)

            Me.Cursor = Input.Cursors.Arrow
        End If
    End Sub

#Region "内訳書の出力項目Check"

    ''' <summary>
    ''' Spreads a change of the output check box in column 0 of GcSS_Hiroshima00 at grid row intRow.
    ''' Unchecking copies intRow's value down to the following rows whose 列Index is greater than
    ''' intRow's, stopping at the first row that is not deeper. Checking follows the 親ID chain
    ''' upward and sets each parent's False cell to True. Example: rows 10 to 13 with 列Index 2, 3,
    ''' 4, 2 — unchecking row 10 updates rows 11 and 12 and stops at 13.
    ''' </summary>
    Private Sub HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(intRow As Integer, checkState As Boolean)

        Dim intSSRowIndex As Integer = intRow + 1

        Try
            If _HirosimaUtiwakeData Is Nothing Then Exit Sub
            ' 設計書明細SS行Data maps a grid row to its detail key; a row without a detail leaves
            ' row設計書明細 Nothing, which ends either walk at once.
            Dim l設計書明細Index As Integer = _HirosimaUtiwakeData.設計書明細SS行Data(intRow)

            Dim row設計書明細 As Row_Sekisan_meisai

            If _HirosimaUtiwakeData.設計書明細Data IsNot Nothing AndAlso _HirosimaUtiwakeData.設計書明細Data.ContainsKey(l設計書明細Index) Then
                row設計書明細 = _HirosimaUtiwakeData.設計書明細Data(l設計書明細Index)
            Else
                row設計書明細 = Nothing
            End If

            Dim row親設計書明細 As Row_Sekisan_meisai

            Dim l親設計書明細Index As Integer

            If checkState = False Then
                ' Each following row is compared with intRow's own 列Index, not its neighbour's;
                ' the walk also stops at the grid's last row.
                Do
                    If _HirosimaUtiwakeData IsNot Nothing Then
                        If _HirosimaUtiwakeData.設計書明細Data IsNot Nothing Then
                            If row設計書明細 IsNot Nothing Then
                                l親設計書明細Index = _HirosimaUtiwakeData.設計書明細SS行Data(intSSRowIndex)

                                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(l親設計書明細Index) Then
                                    row親設計書明細 = _HirosimaUtiwakeData.設計書明細Data(l親設計書明細Index)
                                Else
                                    row親設計書明細 = Nothing
                                End If

                                If row親設計書明細 IsNot Nothing Then
                                    If row設計書明細.列Index < row親設計書明細.列Index Then

                                        ' Copies intRow's current cell value to the deeper row,
                                        ' then moves to the next row.
                                        GcSS_Hiroshima00.Cells(intSSRowIndex, 0).Value = GcSS_Hiroshima00.Cells(intRow, 0).Value
                                        intSSRowIndex = intSSRowIndex + 1
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop Until intSSRowIndex >= GcSS_Hiroshima00.RowCount
            Else
                Do
                    If _HirosimaUtiwakeData IsNot Nothing Then
                        If _HirosimaUtiwakeData.設計書明細Data IsNot Nothing Then
                            If row設計書明細 IsNot Nothing Then
                                ' 親ID links a detail to its parent's key; a key missing from
                                ' 設計書明細Data ends the walk.
                                l親設計書明細Index = row設計書明細.親ID

                                If _HirosimaUtiwakeData.設計書明細Data.ContainsKey(l親設計書明細Index) Then
                                    row親設計書明細 = _HirosimaUtiwakeData.設計書明細Data(l親設計書明細Index)
                                Else
                                    row親設計書明細 = Nothing
                                    Exit Do

                                End If

                                If row親設計書明細 IsNot Nothing Then
                                    intSSRowIndex = row親設計書明細.RowIndex

                                    ' Only False cells are written; the walk continues upward
                                    ' through parents already True and ends at a detail whose 親ID
                                    ' is 0 or less.
                                    If GcSS_Hiroshima00.Cells(intSSRowIndex, 0).Value = False Then
                                        GcSS_Hiroshima00.Cells(intSSRowIndex, 0).Value = True

                                    End If

                                    row設計書明細 = row親設計書明細
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop Until row設計書明細.親ID <= 0
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Each time an editor opens in GcSS_Hiroshima00, a check box editor is wired to the output
    ''' handlers.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_EditElementShowing(sender As Object, e As EditElementShowingEventArgs) Handles GcSS_Hiroshima00.EditElementShowing
        Dim _intChangeRowIndex As Integer = GcSS_Hiroshima00.ActiveRowIndex
        Dim _intChangeColIndex As Integer = GcSS_Hiroshima00.ActiveColumnIndex

        If TypeOf e.EditElement Is GrapeCity.Windows.SpreadGrid.Editors.CheckBoxEditElement Then
            Dim target As GrapeCity.Windows.SpreadGrid.Editors.CheckBoxEditElement
            target = TryCast(e.EditElement, GrapeCity.Windows.SpreadGrid.Editors.CheckBoxEditElement)
            If target IsNot Nothing Then
                Dim owner As Object = target
                Do Until owner Is Nothing OrElse TypeOf owner Is GrapeCity.Windows.SpreadGrid.Presenters.CellPresenter
                    owner = System.Windows.Media.VisualTreeHelper.GetParent(owner)
                Loop
                ' Removing before adding keeps exactly one subscription per handler when the same
                ' editor element is shown again; RemoveHandler does nothing for a handler not
                ' attached.
                RemoveHandler target.Checked, AddressOf GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Checked
                RemoveHandler target.Unchecked, AddressOf GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Unchecked
                AddHandler target.Checked, AddressOf GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Checked
                AddHandler target.Unchecked, AddressOf GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Unchecked
            End If
        End If
    End Sub

    ''' <summary>
    ''' The sender is the editor, not the cell, so the row comes from the grid's active row;
    ''' checking marks every ancestor row for output.
    ''' </summary>
    Private Sub GcSS_Hiroshima00_MeisaiOutPut_CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Dim _intChangeRowIndex As Integer = GcSS_Hiroshima00.ActiveRowIndex
        Dim _intChangeColIndex As Integer = GcSS_Hiroshima00.ActiveColumnIndex

        HiroshimaUtiwakeMeisaiSyuturyokuCheckUpdate(_intChangeRowIndex, True)
    End Sub

End Class
