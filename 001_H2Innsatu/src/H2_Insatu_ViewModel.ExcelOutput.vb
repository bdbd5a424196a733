' Lays out printed output on an Excel worksheet through late-bound interop. One method inserts
' horizontal page breaks at fixed row intervals, or top borders in one mode. Another writes each
' template item into a two-dimensional value array while merging sheet cells, and a private helper
' clears and merges a cell block. Both public methods catch every exception, write its message to
' the event log and the file log, and return False. The merge helper rethrows, so its errors reach
' that logging. COM objects taken from the sheet are released through Mershal right after use and
' again in Finally blocks.
Imports System.Windows
Imports H2.Kihon.kihonDataClassModule
Imports Microsoft.Win32
Imports SkClasses.Common
Imports SkClasses.Common.FileIO
Imports SkClasses.Common.Runtime
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_Insatu_ViewModel
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable


    ''' <summary>
    ''' Adds page breaks for each page item, or top borders, starting at row intGyos1+1 and stepping
    ''' intGyos2 rows per item. intPageCount is ByRef and carries the running page count back to the
    ''' caller. When the even-page flag is set, that count decides which breaks are inserted.
    ''' </summary>
    Public Function Excel出力範囲指定(ByRef FromSheet As Object,
                              recTemplateProperty As TemplateProperty,
                              dicPageKomoku As Dictionary(Of Integer, String),
                              ByRef dicNewPage対応 As Dictionary(Of Integer, Integer),
                              ByRef intPageCount As Integer,
                              intGyos1 As Integer, intGyos2 As Integer,
                              intMeisaiColS As Integer, intMeisaiColE As Integer,
                              XlLineStyleBase As Integer, bln偶数ページ挿入_する_２頁ごとの改頁 As Boolean) As Boolean


        Dim mlS As New Mershal
        Dim ks As New SkStringData
        Dim dic As New Dictionary

        Dim hPagebreaks As Microsoft.Office.Interop.Excel.HPageBreaks
        Dim Range1 As Microsoft.Office.Interop.Excel.Range
        Dim Rows As Object
        Dim strRangeString As String

        Dim Border0 As Object
        Dim Border As Object
        Dim Range2 As Object
        Dim Rows0 As Object
        Dim Range0 As Object
        Dim hPagebreaks0 As Object

        Try
            ' With 1000 or more page items, no breaks are set, yet the call still reports success.
            If dicPageKomoku.Count >= 1000 Then Return True
            hPagebreaks = FromSheet.HPageBreaks

            Rows = FromSheet.Rows

            '----------------------
            '改ページの設定
            '----------------------

            '1ページ複数単価表の場合
            If recTemplateProperty.Is1ページ複数単価表 = True Then

                '新ページの処理
                For i As Integer = 0 To dicPageKomoku.Count - 1
                    '次の項目のページ
                    If dicNewPage対応.ContainsKey(i + 1) Then
                        ' Only applies when the next two items both have entries in dicNewPage対応.
                        ' An item with an entry only for i+1 is handled by the Else branch as the
                        ' last one.
                        If dicNewPage対応.ContainsKey(i + 2) Then
                            '該当新ページ項目かつ最終行でない
                            If dicNewPage対応(i + 1) <> Nothing Then
                                '次の項目が新ページ行であれば改ページ指定
                                If dicNewPage対応(i + 1) < dicNewPage対応(i + 2) Then
                                    ' In two-page mode, a break is inserted only while the count
                                    ' is odd. For example, count 1 inserts a break and becomes 2,
                                    ' and count 2 inserts none and becomes 3, so a break falls
                                    ' every second page.
                                    If Not bln偶数ページ挿入_する_２頁ごとの改頁 _
                            OrElse (bln偶数ページ挿入_する_２頁ごとの改頁 = True AndAlso intPageCount Mod 2 = 1) Then
                                        ' Row index example: intGyos1=40, intGyos2=40, i=2 gives a
                                        ' break above row 121.
                                        Range1 = Rows(intGyos1 + 1 + (intGyos2 * i))
                                        hPagebreaks.Add(Range1)

                                        mlS.ReleaseComObject(Range1)
                                    End If

                                    '頁数をカウント
                                    intPageCount = intPageCount + 1

                                ElseIf recTemplateProperty.IsPDF読込の表に合わせる Then
                                    '===
                                    '枠を設定
                                    strRangeString = GetExcelRangeStringFromIndex(intGyos1 + 1 + (intGyos2 * i), intMeisaiColS, intGyos1 + 1 + (intGyos2 * i), intMeisaiColE)
                                    ' An empty range string is treated as an invalid cell range.
                                    ' The Catch turns it into a logged False result.
                                    If String.IsNullOrEmpty(strRangeString) = True Then
                                        Throw New Exception("セル範囲指定に不正があります。")
                                    End If
                                    Range2 = FromSheet.Range(strRangeString)
                                    Border0 = Range2.Borders
                                    Border = Border0(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
                                    ' Instead of a break, the same row's detail columns get a top
                                    ' edge line in the caller's line style, which separates items
                                    ' within one page.
                                    Border.LineStyle = XlLineStyleBase

                                    mlS.ReleaseComObject(Border)
                                    mlS.ReleaseComObject(Border0)
                                    mlS.ReleaseComObject(Range2)

                                    mlS.ReleaseComObject(Rows0)
                                    mlS.ReleaseComObject(Range0)
                                    mlS.ReleaseComObject(hPagebreaks0)

                                End If

                            End If

                        Else
                            ' This item has an entry but the following one has none, so it always
                            ' gets a break regardless of the even-page flag, and the page is
                            ' counted.
                            Range1 = Rows(intGyos1 + 1 + (intGyos2 * i))
                            hPagebreaks.Add(Range1)

                            mlS.ReleaseComObject(Range1)

                            '頁数をカウント
                            intPageCount = intPageCount + 1

                        End If

                    End If

                Next

            Else
                'ページ名＝項目名の場合、項目数分改ページを設定

                For i As Integer = 0 To dicPageKomoku.Count - 2

                    ' For n items, n-1 breaks are set. The first one lands at row intGyos1+1,
                    ' which is the same row the general formula gives for i=0.
                    If i = 0 Then
                        ' In two-page mode, the first break is omitted while the page is still
                        ' counted. That makes the count odd at i=1, so the break pattern starts
                        ' from the second item.
                        If bln偶数ページ挿入_する_２頁ごとの改頁 = False Then

                            Range1 = Rows(intGyos1 + 1)
                            hPagebreaks.Add(Range1)

                            mlS.ReleaseComObject(Range1)

                        End If

                        '頁数をカウント
                        intPageCount = intPageCount + 1

                    Else
                        ' With intGyos1=40, intGyos2=40, three items, the flag set and a starting
                        ' count of 0: i=0 adds nothing, and i=1 sees count 1 and breaks above row
                        ' 81.
                        If Not bln偶数ページ挿入_する_２頁ごとの改頁 _
                            OrElse (bln偶数ページ挿入_する_２頁ごとの改頁 = True AndAlso intPageCount Mod 2 = 1) Then
                            Range1 = Rows(intGyos1 + 1 + (intGyos2 * i))
                            hPagebreaks.Add(Range1)

                            mlS.ReleaseComObject(Range1)
                        End If

                        '頁数をカウント
                        intPageCount = intPageCount + 1
                    End If

                Next

            End If

            '-----------------------

            mlS.ReleaseComObject(Rows)

            ' Released here on success; the Finally block releases these objects again on every
            ' path.
            mlS.ReleaseComObject(hPagebreaks)

            Return True

        Catch ex As Exception
            ' Failures are logged as warnings, never rethrown, so callers only see False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False

        Finally
            mlS.ReleaseComObject(Border)
            mlS.ReleaseComObject(Border0)
            mlS.ReleaseComObject(Range2)
            mlS.ReleaseComObject(Rows0)
            mlS.ReleaseComObject(Range0)
            mlS.ReleaseComObject(hPagebreaks0)
            mlS.ReleaseComObject(Range1)
            mlS.ReleaseComObject(Rows)
            mlS.ReleaseComObject(hPagebreaks)

        End Try
    End Function

    ''' <summary>
    ''' Clears every value in the block through a range string, then merges the full block from the
    ''' start cell to the end cell. Exceptions are passed up to the caller.
    ''' </summary>
    Private Sub ExcelCellMerge(ByRef FromSheet As Object,
                               IndexRowS As Integer,
                               IndexColS As Integer,
                               IndexRowE As Integer,
                               IndexColE As Integer
                               )
        Dim mlS As New Mershal
        Dim xlRange As Object

        Try

            Dim strRangeString As String

            '----------------------
            'セル結合
            '----------------------

            Dim nSpaceRow As Integer = 0
            Dim nSpaceCol As Integer = 0
            ' The start row or column moves by one only when the start index is greater than the
            ' end index. Otherwise the cleared range is identical to the merged range.
            If IndexRowS - IndexRowE > 0 Then nSpaceRow = 1
            If IndexColS - IndexColE > 0 Then nSpaceCol = 1

            strRangeString = GetExcelRangeStringFromIndex(IndexRowS + nSpaceRow, IndexColS + nSpaceCol, IndexRowE, IndexColE)
            If String.IsNullOrEmpty(strRangeString) = True Then
                Throw New Exception("セル範囲指定に不正があります。")
            End If
            ' Values are blanked before merging, so Merge is not applied over several non-empty
            ' cells. Anything needed in the merged cell must be written afterwards.
            FromSheet.Range(strRangeString) = ""

            strRangeString = GetExcelRangeStringFromIndex(IndexRowS, IndexColS, IndexRowE, IndexColE)
            If String.IsNullOrEmpty(strRangeString) = True Then
                Throw New Exception("セル範囲指定に不正があります。")
            End If
            xlRange = FromSheet.Range(strRangeString)
            ' Merge acts on the sheet directly, unlike values, which callers place into the data
            ' array.
            xlRange.Merge()
        Catch ex As Exception
            ' Rethrows unchanged, so the calling method's Catch logs the message and returns
            ' False.
            Throw
        Finally
            mlS.ReleaseComObject(xlRange)
        End Try

    End Sub


    ''' <summary>
    ''' Excelシートへの出力
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="FromSheet"></param>
    ''' <remarks></remarks>
    Public Function Excelセル書込(ByRef data As Object,
                              ByRef FromSheet As Object,
                              recTemplateProperty As TemplateProperty,
                              intRowPage As Integer,
                              intGyos1 As Integer, intGyos2 As Integer,
                              intCol1 As Integer, intCol2 As Integer,
                              ByRef intGyoRang As Integer,
                              intColRang As Integer,
                              intRowTopRang As Integer,
                              intMeisaiColS As Integer,
                              intMeisaiColE As Integer,
                              intMeisaiRowS As Integer,
                              intMeisaiRowE As Integer,
                              ByRef range As Object,
                              strKomoku As String,
                              strKomokuArray As String(),
                              ByRef str表題属性 As String,
                              dic定数 As Dictionary(Of String, Object)
                              ) As Boolean
        ' Processes each item string in strKomokuArray. It reads Row, RowTop, Col, merge and value
        ' settings with PrmGet and the "[;]" separator, merges sheet cells at sheet rows offset by
        ' intRowTopRang, and registers values in the data array at zero-based positions relative
        ' to the page. str表題属性 is ByRef and returns the title attribute to the caller.
        Dim mlS As New Mershal

        Dim Cell As Object

        Try
            Dim ks As New SkStringData

            Dim 配置position As Integer

            Dim btnMerge As Boolean = True
            '値出力のみの場合
            If strKomoku.Contains("[表題属性]") Then
                ' Text before the marker becomes the title attribute and text after it replaces
                ' strKomoku. Only the first marker split is used.
                str表題属性 = Split(strKomoku, "[表題属性]")(0)
                strKomoku = Split(strKomoku, "[表題属性]")(1)
            End If

            '項目毎に書き込み処理
            For Each item As String In strKomokuArray
                ' Template positions are 1-based. RowTop plus intRowTopRang-1 gives the sheet row,
                ' for example RowTop 3 on a page starting at row 41 gives row 43.
                Dim intRow As Integer = ks.PrmGet(item, "Row", "[;]")
                Dim intRowTop As Integer = ks.PrmGet(item, "RowTop", "[;]")
                Dim intCol As Integer = ks.PrmGet(item, "Col", "[;]")

                Dim isMergeLevelCellMerge As Boolean = False
                Dim strMergeRow As String = ks.PrmGet(item, "MergeRow", "[;]")
                Dim strMergeRowTop As String = ks.PrmGet(item, "MergeRowTop", "[;]")
                Dim strMergeCol As String = ks.PrmGet(item, "MergeCol", "[;]")
                Dim MergeRowTop As Integer
                Dim MergeCol As Integer
                '起点終点指示がある場合
                If strMergeRowTop.Length > 0 And strMergeCol.Length > 0 AndAlso Integer.TryParse(strMergeRowTop, MergeRowTop) AndAlso Integer.TryParse(strMergeCol, MergeCol) Then
                    ' An explicit merge target needs both MergeRowTop and MergeCol as integers.
                    ' The target row is offset by intRowTopRang just like the start row.
                    ExcelCellMerge(FromSheet, _
                                   intRowTop - 1 + intRowTopRang, _
                                   intCol, _
                                   MergeRowTop - 1 + intRowTopRang, _
                                   MergeCol)
                    isMergeLevelCellMerge = True
                End If

                '書式レベルのマージ対応
                If isMergeLevelCellMerge = False AndAlso
                        ks.PrmGet(recTemplateProperty.定義情報, "レベル指定セルのマージ") <> "しない" Then
                    ' Level-based merging runs only when no explicit merge was done and the
                    ' template definition does not say "しない".
                    Excelセル結合(FromSheet, btnMerge, intCol, item, 配置position, intRowTop, intRowTopRang, intColRang)
                End If

                '明細範囲結合対応
                If recTemplateProperty.帳票種類 = 2 Then
                    ' For report type 2, items marked as selection conditions are merged into the
                    ' detail area given by the intMeisai bounds.
                    Dim is選択条件 As String = ks.PrmGet(item, "Is選択条件", "[;]")
                    Dim isMerge行頭 As String = ks.PrmGet(item, "Is明細範囲結合", "[;]")

                    If is選択条件 = "True" Then
                        ' A detail range without ":" is rejected, and the thrown message ends up
                        ' in the logs.
                        If recTemplateProperty.明細範囲1.Contains(":") AndAlso recTemplateProperty.明細範囲1 <> "" Then
                            Dim strBreakLineFrom As String = ks.PrmGet(item, "RowBreakLineFrom", "[;]")
                            Dim strBreakLineTo As String = ks.PrmGet(item, "RowBreakLineTo", "[;]")

                            If isMerge行頭 = "True" Then

                                ' A row-head item merges the whole detail block and aligns its
                                ' top-left cell to the top left, so multi-line text starts at the
                                ' corner.
                                ExcelCellMerge(FromSheet, _
                                               intMeisaiRowS + (intRowTopRang - 1), _
                                               intMeisaiColS, _
                                               intMeisaiRowE + (intRowTopRang - 1), _
                                               intMeisaiColE)
                                Cell = FromSheet.Cells(intMeisaiRowS + (intRowTopRang - 1), intMeisaiColS)
                                With Cell
                                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                End With
                                mlS.ReleaseComObject(Cell)

                            Else
                                ' Otherwise the merge runs from the item's cell to the detail
                                ' block's bottom-right corner. This happens only when the item
                                ' lies within the block's last column and last row.
                                If intCol <= intMeisaiColE AndAlso
                                    intRowTop + (intRowTopRang - 1) <= intMeisaiRowE + (intRowTopRang - 1) Then
                                    ExcelCellMerge(FromSheet, _
                                                   intRowTop + (intRowTopRang - 1), _
                                                   intCol, _
                                                   intMeisaiRowE + (intRowTopRang - 1), _
                                                   intMeisaiColE)
                                    Cell = FromSheet.Cells(intRowTop + (intRowTopRang - 1), intCol)
                                    With Cell
                                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlTop
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                                    End With
                                    mlS.ReleaseComObject(Cell)

                                End If
                            End If
                        Else
                            Throw New ApplicationException("明細範囲1が空白か不正な値です。テンプレートの明細範囲を指定してください。")
                        End If

                    End If
                End If

                ' This default value is replaced below for selection-condition items of report
                ' type 2.
                Dim strWrite As String = ks.PrmGet(item, "値", "[;]")


                If recTemplateProperty.帳票種類 = 2 Then
                    Dim is選択条件 As String = ks.PrmGet(item, "Is選択条件", "[;]")
                    Dim isMerge行頭 As String = ks.PrmGet(item, "Is明細範囲結合", "[;]")

                    If is選択条件 = "True" Then
                        '明細が空行であっても書式を破綻しないよう処理。　Excelの書式control
                        strWrite = ks.PrmGet(item, "条件計算式等", "[;]")
                        ' CR LF and lone CR are both turned into LF, the line break Excel uses
                        ' inside a cell.
                        strWrite = strWrite.Replace(vbCrLf, vbLf)
                        strWrite = strWrite.Replace(vbCr, vbLf)

                        ' The row-head text goes straight to the detail block's top-left array
                        ' slot. This happens before the bounds checks below.
                        If isMerge行頭 = "True" Then data(intMeisaiRowS - 1, intMeisaiColS - 1) = strWrite

                    End If

                End If

                ' Items whose zero-based row or column falls outside 0..intGyoRang or
                ' 0..intColRang are skipped without error. Merges already done for them stay in
                ' place.
                If (intRowTop - 1) > intGyoRang Or (intRowTop - 1) < 0 Then Continue For
                If (intCol - 1) > intColRang Or (intCol - 1) < 0 Then Continue For

                Excel配列に値を登録(data, item, strWrite, intRowTop, intCol, dic定数)
            Next

            ' Runs once after all items are placed, over the same item array.
            Execlページ番号処理(data, strKomokuArray)

            '----------------------
            Return True

        Catch ex As Exception
            ' Errors from merging, parsing or registering values are logged as warnings and
            ' reported as False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return False
        End Try

    End Function


End Class
