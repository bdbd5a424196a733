' Lays out paginated output on the FpSpread1 sheets using row ranges from a TemplateProperty and
' row heights from the template sheet FpSpread2.Sheets(0). The helpers compute where each page
' starts, how tall it is, which row ranges get which height mode, and how much filler height fills
' the remainder of a page. CheckAndSetRowPageBreak sets each page break and counts it per sheet in
' _PageBreakCountDic, recording in _OverPageBreakPositionListDic the row at every 1025th break.
' SplitExcel改ページ制限超過Sheet reads that record, so it must run only after all breaks for a sheet have
' been set.
Option Explicit On

Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports SkClasses.Common.SkLog
Imports H2.Innsatu.common
Imports H2Classes.Model
Imports H2Classes.ViewModel

Partial Public Class h2_innsatu_ExecelOutPut
    Inherits System.Windows.Forms.Form

    '2021/06/09
    'PageBreak数のディクショナリ(キー：ページ、バリュー：PageBreak数)
    'シートに設定されているPageBreak数が1025以上のシート情報を設定するディクショナリ
    '(キー：ページ、バリュー：PageBreakListのリスト)
    '2021/06/09 End

    ''' <summary>
    ''' SheetにPageBreakを設定する
    ''' </summary>
    ''' <param name="targetSheet">対象のSheet</param>
    ''' <param name="pageBreakRow">設定する行</param>
    Public Sub CheckAndSetRowPageBreak(ByVal targetSheet As FarPoint.Win.Spread.SheetView, ByVal pageBreakRow As Integer)

        ' The first break seen for a sheet stores a count of 1, so the count always equals the
        ' number of calls made for that sheet.
        Dim pageBreakCount As Integer = 1

        'PageBreak数取得
        If _PageBreakCountDic.ContainsKey(targetSheet) Then
            pageBreakCount = CType(_PageBreakCountDic(targetSheet), Integer)
            pageBreakCount += 1
            _PageBreakCountDic(targetSheet) = pageBreakCount
            ' Only the break whose running count is an exact multiple of 1025 (1025, 2050, …) has
            ' its row recorded, giving one split position per 1025 breaks.
            If pageBreakCount Mod 1025 = 0 Then
                'PageBreak数が以降の場合
                If _OverPageBreakPositionListDic.ContainsKey(targetSheet) Then
                    'PageBreak数が1025の場合=Listが存在する場合
                    CType(_OverPageBreakPositionListDic(targetSheet), List(Of Integer)).Add(pageBreakRow)
                Else
                    'PageBreak数が1026以降の場合＝Listが存在しない場合はListを生成し登録
                    Dim posList As New List(Of Integer) From {pageBreakRow}
                    _OverPageBreakPositionListDic.Add(targetSheet, posList)
                End If
            End If
        Else
            _PageBreakCountDic.Add(targetSheet, pageBreakCount)
        End If

        ' The break is still counted and recorded even when the row lies beyond the sheet's
        ' current RowCount; only the SetRowPageBreak call is skipped.
        If pageBreakRow < targetSheet.RowCount Then
            targetSheet.SetRowPageBreak(pageBreakRow, True)
        End If


    End Sub

    ''' <summary>
    ''' 改ページ数制約を超える可能性があるSheetを分割する
    ''' </summary>
    Private Sub SplitExcel改ページ制限超過Sheet()

        ' Each key is the sheet object itself, so the matching sheet is found by reference
        ' comparison against FpSpread1.Sheets, not by name.
        For Each targetKey In _OverPageBreakPositionListDic.Keys

            Dim rowPositionList = _OverPageBreakPositionListDic(targetKey)

            For sheetCnt = 0 To FpSpread1.Sheets.Count - 1
                Dim targetSheet As FarPoint.Win.Spread.SheetView = FpSpread1.Sheets(sheetCnt)

                If targetKey Is targetSheet Then
                    ' Positions are handled from last to first so that trimming the original only
                    ' removes rows after positions still to be processed. For positions [a, b]
                    ' with a < b, the copy for b gets rows b..end and the original is cut to rows
                    ' 0..b-1. Then the copy for a is inserted at the same index, in front of the
                    ' first copy, gets rows a..b-1, and the original is cut to 0..a-1. The final
                    ' order is original, _1, _2.
                    For i As Integer = rowPositionList.Count - 1 To 0 Step -1
                        Dim addSheetIndex As Integer = sheetCnt + 1
                        CType(targetKey.AsWorksheet, GrapeCity.Spreadsheet.IWorksheet).Copy(addSheetIndex)
                        Dim addSheet As FarPoint.Win.Spread.SheetView = FpSpread1.Sheets(addSheetIndex)

                        '増設Sheet名付与
                        addSheet.SheetName = targetKey.SheetName & "_" & (i + 1).ToString()
                        '対象Sheet削除
                        Dim rowPosition As Integer = rowPositionList(i)
                        ' Dropping the first rowPosition rows leaves the copy holding only the
                        ' rows from the split row onward.
                        addSheet.RemoveRows(0, rowPosition)
                        Dim removeRowsCount As Integer = targetKey.Rows.Count - rowPosition
                        targetKey.RemoveRows(rowPosition, removeRowsCount)
                    Next
                    ' The inner loop stops once the sheet is found, because the copies just
                    ' inserted have shifted the indexes of the later sheets.
                    Exit For
                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Takes non-zero VerticalAlignment values from the cells of the last sheet (columns 0 to
    ''' intFill列数_2-1, rows intFill行数_1-1 to intFill行数_2-1) and repeats them on pages 2 to intPage数,
    ''' shifting down intFill行数_2 rows per page.
    ''' </summary>
    Private Sub Cell属性のCopy(ByVal intFill列数_2 As Integer, ByVal intFill行数_1 As Integer, ByVal intFill行数_2 As Integer, ByVal intPage数 As Integer)

        Dim dic As New Dictionary(Of String, Integer)
        '先にValueが設定されているセルの値をdicに設定する
        For column = 0 To intFill列数_2 - 1
            For row = intFill行数_1 - 1 To intFill行数_2 - 1

                ' The values are collected first, before anything is written, so alignments copied
                ' onto later rows are never read back as sources.
                If FpSpread1.Sheets(FpSpread1.Sheets.Count - 1).Cells(row, column).VerticalAlignment <> 0 Then
                    dic.Add("VerticalAlignment_" & row & "_" & column, FpSpread1.Sheets(FpSpread1.Sheets.Count - 1).Cells(row, column).VerticalAlignment)

                End If

            Next
        Next

        'dicに設定されていれば、それを各シートの当該個所に設定する
        If dic.Count > 0 Then
            For Each item In dic
                If item.Key.StartsWith("VerticalAlignment") Then
                    For pageCount = 1 To intPage数 - 1
                        ' The key splits on "_" into prefix, row and column. For example, a value
                        ' at row 4 with intFill行数_2 = 40 and intPage数 = 3 is written to rows 44
                        ' and 84 of the same column.
                        FpSpread1.Sheets(FpSpread1.Sheets.Count - 1).Cells(CInt(Split(item.Key, "_")(1)) + pageCount * intFill行数_2, CInt(Split(item.Key, "_")(2))).VerticalAlignment = item.Value
                    Next
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' Returns the page height as the summed heights of the template rows that the output range
    ''' covers. Report type 1 uses 出力範囲2 when there is more than one page, and every other case uses
    ''' 出力範囲1.
    ''' </summary>
    Private Function ページ長(recTemplateProperty As TemplateProperty, intページ数 As Integer) As Integer

        Dim intRowStart As Integer = -1
        Dim intRowEnd As Integer = -1
        Dim intSum As Integer = 0

        If recTemplateProperty.帳票種類 = 1 AndAlso intページ数 > 1 Then
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), 0, intRowStart)
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowEnd)
        Else
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(0), 0, intRowStart)
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), 0, intRowEnd)
        End If

        ' Both end rows are included, so a range from row 0 to row 39 adds 40 row heights.
        For i = intRowStart To intRowEnd
            intSum += FpSpread2.Sheets(0).Rows(i).Height
        Next
        Return intSum

    End Function

    ''' <summary>
    ''' Compares the filled rows intRowPageS..intRowPageE of gcss with the target page height. When
    ''' space is left over, it appends "row_height" strings, under sequential integer keys, to
    ''' dicRowHeight超過 for the row after the added row. It returns False only when an exception was
    ''' logged.
    ''' </summary>
    Private Function ページ長調整(ByVal intRowPageS As Integer, ByVal intRowPageE As Integer, ByVal intPageHeight As Integer, ByVal intRowOffset As Integer, ByRef gcss As FarPoint.Win.Spread.SheetView, ByRef dicRowHeight超過 As Dictionary(Of Integer, String), ByVal int行追加位置 As Integer, ByVal bln改ページ As Boolean) As Boolean
        Try
            Dim dblSum As Integer = 0
            For i = intRowPageS To intRowPageE
                dblSum += gcss.Rows(i).Height
            Next

            Dim intCnt As Integer = 0
            Dim sum As Integer = intPageHeight - dblSum
            ' If the rows already exceed the page height, no filler is planned and only the
            ' optional page break is set.
            If sum < 0 Then
                If bln改ページ = True Then
                    CheckAndSetRowPageBreak(gcss, intRowOffset)
                End If
                Return True
            Else
                'intRowOffsetで追加したRowの高さ
                sum -= gcss.Rows(intRowOffset + int行追加位置).Height

                ' The free space, which includes the added row's own height, is split into
                ' 300-unit pieces. For example, a page height of 2000, filled rows of 1200 and an
                ' added row of 100 give 700, so two entries of 300 are added here.
                For i = 0 To sum \ 300 - 1
                    intCnt += 1

                    dicRowHeight超過.Add(dicRowHeight超過.Count, (intRowOffset + int行追加位置 + 1) & "_" & 300)

                Next

                intCnt += 1
                ' The last entry holds the remainder plus the added row's height (700 Mod 300 +
                ' 100 = 200 in that example), so all entries together equal the original gap plus
                ' that row. intCnt counts every entry, including this one.
                dicRowHeight超過.Add(dicRowHeight超過.Count, (intRowOffset + int行追加位置 + 1) & "_" & (sum Mod 300 + gcss.Rows(intRowOffset + int行追加位置).Height))
                If bln改ページ = True Then
                    CheckAndSetRowPageBreak(gcss, intRowOffset)
                End If
            End If

            ' This second sum extends the range by intCnt rows and is used only for the trace
            ' output.
            Dim dblSum2 As Integer = 0
            For i = intRowPageS To intRowPageE + intCnt
                dblSum2 += gcss.Rows(i).Height
            Next
            Trace.WriteLine("ページの高さ=" & dblSum2 & "  Form=" & intRowPageS & "  To=" & intRowPageE + intCnt)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deep-copies a sheet by writing it to object XML and loading it back as a new SheetView;
    ''' Nothing in gives Nothing out.
    ''' </summary>
    Public Function CopySheet(ByVal sheet As FarPoint.Win.Spread.SheetView) As FarPoint.Win.Spread.SheetView

        Dim ret As FarPoint.Win.Spread.SheetView = Nothing
        If IsNothing(sheet) = False Then
            ret = FarPoint.Win.Serializer.LoadObjectXml(GetType(FarPoint.Win.Spread.SheetView), FarPoint.Win.Serializer.GetObjectXml(sheet, "CopySheet"), "CopySheet")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Computes through ByRef arguments where the page's rows start. intRowOffset1 receives the
    ''' start row of the range used. For report types other than type 1, and for page 1 of type 1,
    ''' intRowMax receives the rows per page; otherwise intRowMax is left unchanged. The function
    ''' returns False only after logging an exception.
    ''' </summary>
    Private Function RowOffset計算(ByVal recTemplateProperty As TemplateProperty, ByVal intPageNo As Integer, ByVal intPage数 As Integer, ByRef intRowOffset As Integer, ByRef intRowOffset1 As Integer, ByRef intRowMax As Integer) As Boolean
        Try

            Dim ssd As New SkClasses.Common.SkStringMath.SkStringData
            ' For pages after the first of report type 1, page 2 starts right before the 出力範囲2
            ' start row, and each later page adds one 出力範囲2 block.
            If recTemplateProperty.帳票種類 = 1 AndAlso intPageNo > 1 Then
                If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False AndAlso intPageNo = intPage数 Then
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), 0, intRowOffset1)
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowOffset)
                    ' For example, if 出力範囲2 gives start 10 and end 29, page 3 yields 9 + 20 * 1 =
                    ' 29.
                    intRowOffset = intRowOffset1 - 1 + ((intRowOffset - intRowOffset1 + 1) * (intPageNo - 2))
                Else
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), 0, intRowOffset1)
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowOffset)
                    intRowOffset = intRowOffset1 - 1 + ((intRowOffset - intRowOffset1 + 1) * (intPageNo - 2))
                End If

            Else

                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(0), 0, intRowOffset1)
                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), 0, intRowOffset)
                ' For a 施工パッケージ layout that is not report type 1, the page extends down to the end
                ' row of 出力範囲2, so both ranges count as one page block.
                If recTemplateProperty.出力範囲2 <> "" AndAlso ssd.PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ") AndAlso recTemplateProperty.帳票種類 <> 1 Then
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowOffset)
                End If
                intRowMax = intRowOffset - intRowOffset1 + 1
                ' For example, a start of 1, an end of 40 and page 3 give intRowMax = 40 and an
                ' offset of 80.
                intRowOffset = (intRowOffset - intRowOffset1 + 1) * (intPageNo - 1)

            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies the height modes 元に戻す and 表示しない of dispPage_GyoHeight to the template ranges that
    ''' fit this page, using the 行高 value from その他. intSheetNo and intRowOffset1 are passed ByVal,
    ''' so the values assigned to them stay local to this call.
    ''' </summary>
    Private Function 行の高さ調整(ByVal recTemplateProperty As TemplateProperty, ByVal intPageNo As Integer, ByVal intPage数s As Integer, ByVal intSheetNo As Integer, ByRef gcSS As FarPoint.Win.Spread.SheetView, ByVal intRowOffset As Integer, ByVal intRowOffset1 As Integer, ByVal str表題属性 As String, ByVal bln偶数ページ As Boolean) As Boolean

        Try

            Dim ssd As New SkClasses.Common.SkStringMath.SkStringData
            Dim str行高 As String = ssd.PrmGet(recTemplateProperty.その他, "行高")
            ' On an even page, only 元に戻す is applied, to 出力範囲2 if that range is set and otherwise
            ' to 出力範囲1.
            If bln偶数ページ = True Then
                If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲2) = False Then
                    _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲2, str行高, intRowOffset, bln偶数ページ)
                Else
                    _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲1, str行高, intRowOffset, bln偶数ページ)
                End If

            Else
                If recTemplateProperty.帳票種類 = 1 Then
                    ' For report type 1, nothing is changed when 行高 is empty.
                    If str行高 <> "" Then
                        If intPageNo = 1 Then
                            intSheetNo = 1
                            _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲1, str行高, intRowOffset, bln偶数ページ)
                            _H2_Insatu1.dispPage_GyoHeight("表示しない", gcSS, recTemplateProperty.出力範囲2, str行高, intRowOffset, bln偶数ページ)
                            If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                                _H2_Insatu1.dispPage_GyoHeight("表示しない", gcSS, recTemplateProperty.出力範囲3, str行高, intRowOffset, bln偶数ページ)
                            End If
                        Else
                            ' The last page uses 出力範囲3 when it is set, and other pages after the
                            ' first use 出力範囲2. The offset is reduced by the end row of the range
                            ' before it.
                            If intPageNo = intPage数s AndAlso String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowOffset1)
                                intSheetNo = 3
                                _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲3, str行高, intRowOffset - intRowOffset1, bln偶数ページ)
                            Else
                                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), 0, intRowOffset1)
                                intSheetNo = 2
                                _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲2, str行高, intRowOffset - intRowOffset1, bln偶数ページ)
                            End If

                        End If
                    End If

                Else

                    intSheetNo = 1
                    If recTemplateProperty.出力範囲2 <> "" Then
                        If ssd.PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ") Then
                            Dim strパッケージID = ssd.PrmGet(str表題属性, "A001_明細ID")
                            ' A package ID of more than three characters after trimming that
                            ' starts with "B3" selects 出力範囲2 and applies 表示しない to 出力範囲1; any other
                            ' ID does the reverse.
                            If Trim(strパッケージID).Length > 3 AndAlso Trim(strパッケージID).Substring(0, 2) = "B3" Then
                                _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲2, str行高, intRowOffset, bln偶数ページ)
                                _H2_Insatu1.dispPage_GyoHeight("表示しない", gcSS, recTemplateProperty.出力範囲1, str行高, intRowOffset, bln偶数ページ)
                            Else
                                _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲1, str行高, intRowOffset, bln偶数ページ)
                                _H2_Insatu1.dispPage_GyoHeight("表示しない", gcSS, recTemplateProperty.出力範囲2, str行高, intRowOffset, bln偶数ページ)
                            End If

                        Else
                            ' 出力範囲2 is set but its output condition lacks 施工パッケージ, so no height
                            ' mode is applied and the user is shown the setting message. The
                            ' function still returns True.
                            System.Windows.MessageBox.Show("帳票定義で[出力範囲2]の指定がされていますが、[出力範囲2の出力条件]の設定が正しくありません。[出力範囲2]を使用しないときはこの項目を空白にしてください。")
                        End If
                    Else
                        _H2_Insatu1.dispPage_GyoHeight("元に戻す", gcSS, recTemplateProperty.出力範囲1, str行高, intRowOffset, bln偶数ページ)
                    End If

                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try

    End Function

End Class
