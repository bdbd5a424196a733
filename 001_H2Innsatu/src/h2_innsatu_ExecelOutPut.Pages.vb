Imports FarPoint.Win.Spread

''' <summary>
''' The page build of the writer form, which Kaishi and 帳票の作成 call (dispPage_All), the sheet order of the
''' output book (シートの並替) and the form's own printer output (Printer出力_GCss). The host (H2_Insatu, fast output) hands
''' over the work books it wrote: one template book per report (_strFilePathAll_表紙以外, each named
''' "パターンID_テンプレートID….xls" by TemplateRead_fromField_toFile) and the finished cover books
''' (_strFilePathAll_表紙, each named "パターン名_テンプレートID成果….xls" by Disp_Preview_Hyoshi), both lists joined by
''' "[,]", with the page items of every report in _dicPageKomokuAll.
''' </summary>
Partial Public Class h2_innsatu_ExecelOutPut

    ''' <summary>Output sheet -> index of its report in _lstTemplateProperty, for シートの並替.</summary>
    Private ReadOnly _dicSheetTemplateNo As New Dictionary(Of SheetView, Integer)

    ''' <summary>
    ''' Builds every sheet of the output book in FpSpread1: the cover books as they are, and for each report its
    ''' template (FpSpread2) once per page, filled page by page by dispPage, with a page break after every page and
    ''' the print range of the sheet. For the special form 発注者エクセルに上書き the client's workbook is asked for and
    ''' written into instead of the template; a cancelled choice leaves gintEsc = 2, which ends Kaishi. In split-site
    ''' output a 点在 report gets a sheet per site n, "<テンプレート名>【工事n】" as Innsatu_View_Excel names it, from that
    ''' site's items (点在PageKomoku); its cover books, one per site in H2_Insatu's order, are named so too.
    ''' </summary>
    Private Sub dispPage_All()
        Try
            Dim clsCalc As New SkClasses.Common.SkStringMath.SkStringData
            Dim clsDic As New SkClasses.Common.Dictionary

            FpSpread1.Sheets.Clear()
            _dicSheetTemplateNo.Clear()
            _PageBreakCountDic.Clear()
            _OverPageBreakPositionListDic.Clear()

            Dim bln偶数ページ挿入_する_２頁ごとの改頁 As Boolean = (CStr(clsDic.ValueGet(_dic定数, "偶数ページ挿入", "")) = "する_２頁ごとの改頁")

            '表紙（完成したブックのシートをそのまま取り込む）
            For Each strFile As String In Split(If(_strFilePathAll_表紙, ""), "[,]")
                If String.IsNullOrWhiteSpace(strFile) OrElse Not System.IO.File.Exists(strFile) Then Continue For
                Dim spCover As New FpSpread
                spCover.OpenExcel(strFile)
                Dim intNo As Integer = _H2_Insatu_ViewModel1.TemplateNoOfFile(strFile, True, _パターンID, _dic帳票, _lstTemplateProperty)
                For Each sv As SheetView In spCover.Sheets.Cast(Of SheetView).ToList
                    spCover.Sheets.Remove(sv)
                    AddOutputSheet(sv, If(intNo >= 0, _lstTemplateProperty(intNo).テンプレート名 & If(点在工事数(_lstTemplateProperty(intNo)) > 0, "【工事" & (_dicSheetTemplateNo.Values.Where(Function(v) v = intNo).Count + 1) & "】", ""), sv.SheetName), intNo)
                Next
                spCover.Dispose()
            Next

            '帳票（テンプレートをページ数分展開して項目を書き込む）
            For Each strFile As String In Split(If(_strFilePathAll_表紙以外, ""), "[,]")
                If String.IsNullOrWhiteSpace(strFile) OrElse Not System.IO.File.Exists(strFile) Then Continue For
                Dim intNo As Integer = _H2_Insatu_ViewModel1.TemplateNoOfFile(strFile, False, _パターンID, _dic帳票, _lstTemplateProperty)
                If intNo < 0 Then Continue For
                Dim recTemplateProperty As TemplateProperty = _lstTemplateProperty(intNo)

                Dim int工事数 As Integer = 点在工事数(recTemplateProperty)
                ' d lists a 点在 report's book once per site: it is built, for every site, at the first of them.
                If int工事数 > 0 AndAlso _dicSheetTemplateNo.ContainsValue(intNo) Then Continue For
                For intSite As Integer = If(int工事数 > 0, 1, 0) To int工事数
                    Dim dicPageKomoku As Dictionary(Of Integer, String) = If(intSite > 0, 点在PageKomoku(intSite, recTemplateProperty.テンプレートID), _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll, recTemplateProperty.テンプレートID, New Dictionary(Of Integer, String)))
                    If dicPageKomoku.Count = 0 Then Continue For

                    FpSpread2.OpenExcel(strFile)
                    If FpSpread2.Sheets.Count = 0 Then Continue For

                    Dim str読込Path As String = ""
                    Dim mySheetView As SheetView
                    If clsCalc.PrmGet(recTemplateProperty.定義情報, "特殊な様式").Trim = "発注者エクセルに上書き" Then
                        '発注者から与えられたエクセルに書き込む
                        If Not File指定読込("発注者エクセルに上書き", _str発注者エクセルに上書きPath, str読込Path, "発注者の内訳書エクセルを指定してください") Then Exit Sub
                        _str発注者エクセルに上書きPath = str読込Path
                        _str特殊な様式 = "発注者エクセルに上書き"
                        Dim spClient As New FpSpread
                        spClient.OpenExcel(str読込Path)
                        If spClient.Sheets.Count = 0 Then Continue For
                        mySheetView = spClient.Sheets(0)
                        spClient.Sheets.Remove(mySheetView)
                        spClient.Dispose()
                    Else
                        mySheetView = CopySheet(FpSpread2.Sheets(0))
                    End If
                    AddOutputSheet(mySheetView, recTemplateProperty.テンプレート名 & If(intSite > 0, "【工事" & intSite & "】", ""), intNo)
                    Dim intTabindex As Integer = FpSpread1.Sheets.IndexOf(mySheetView)

                    Dim intPage数 As Integer = dicPageKomoku.Count
                    Dim lstPageStart As New List(Of Integer)
                    Dim intLastRow As Integer = 0
                    For Each intPageNo As Integer In dicPageKomoku.Keys
                        Dim intSrcStart As Integer
                        Dim intSrcEnd As Integer
                        Dim intDstStart As Integer
                        If Not PageBlock(recTemplateProperty, intPageNo, intPage数, intSrcStart, intSrcEnd, intDstStart) Then Continue For
                        If str読込Path = "" AndAlso intDstStart <> intSrcStart Then
                            CopyRows(FpSpread2.Sheets(0), mySheetView, intSrcStart, intSrcEnd, intDstStart)
                        End If
                        lstPageStart.Add(intDstStart)
                        intLastRow = Math.Max(intLastRow, intDstStart + intSrcEnd - intSrcStart)
                    Next

                    Dim dic合計対象セル As New Dictionary(Of String, String)
                    Dim Data(Math.Max(mySheetView.RowCount, intLastRow + 1), Math.Max(mySheetView.ColumnCount, 1)) As String
                    For Each intPageNo As Integer In dicPageKomoku.Keys
                        If Not dispPage(intPageNo, intPage数, intTabindex, dicPageKomoku(intPageNo), recTemplateProperty, "", New Dictionary(Of Integer, Double), intPage数,
                                        recTemplateProperty.テンプレート名, dicPageKomoku, dic合計対象セル, Data, bln偶数ページ挿入_する_２頁ごとの改頁, 0, str読込Path) Then
                            If H2_Insatu.gintEsc = 2 Then Exit Sub
                        End If
                    Next

                    '改ページ（各ページの先頭行）
                    lstPageStart.Sort()
                    For i As Integer = 1 To lstPageStart.Count - 1
                        CheckAndSetRowPageBreak(mySheetView, lstPageStart(i))
                    Next

                    '印刷範囲
                    Dim intColEnd As Integer = mySheetView.ColumnCount
                    Dim strCol As String = ""
                    If Not String.IsNullOrWhiteSpace(recTemplateProperty.Excel出力列) AndAlso recTemplateProperty.Excel出力列.Contains(":") Then
                        strCol = Split(recTemplateProperty.Excel出力列, ":")(1)
                    Else
                        Dim strRow As String = ""
                        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1 & ":", ":")(1), strCol, strRow)
                    End If
                    If ColumnNumber(strCol) > 0 Then intColEnd = ColumnNumber(strCol)
                    _Innsatu_ViewModel.Excel_Printer_余白_高速化(_dic定数, mySheetView, bln偶数ページ挿入_する_２頁ごとの改頁, 1, intColEnd, 1, Math.Max(intLastRow + 1, mySheetView.RowCount))
                Next
            Next

            SplitExcel改ページ制限超過Sheet()

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Sites a 点在 report (工事の点在=点在) is built for in split-site output: H2_Insatu's passes 1 to 点在設計番号, the last
    ''' of which it leaves in _dic定数; 0 for any other report or output.
    ''' </summary>
    Private Function 点在工事数(recTemplateProperty As TemplateProperty) As Integer
        Dim str点在設計番号 As String = New SkClasses.Common.Dictionary().ValueGet(_dic定数, "点在設計番号", "")
        If New SkClasses.Common.SkStringMath.SkStringData().PrmGet(recTemplateProperty.定義情報, "工事の点在") <> "点在" OrElse Not IsNumeric(str点在設計番号) Then Return 0
        Return CInt(str点在設計番号)
    End Function

    ''' <summary>
    ''' Page items of a 点在 report for site intSite, which d keeps in _dicPageKomokuAll_点在高速化用 under
    ''' "<site>_<テンプレートID>". When d moved them to its work folder (gblnDicKoumoku退避F; the entry then holds only
    ''' blank items) they are read back from "<site>_<テンプレートID>.txt" there, records "page,items[ページ区切]".
    ''' </summary>
    Private Function 点在PageKomoku(intSite As Integer, strTemplateID As String) As Dictionary(Of Integer, String)
        Dim strKey As String = intSite & "_" & strTemplateID
        Dim dicPageKomoku As Dictionary(Of Integer, String) = _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll_点在高速化用, strKey, New Dictionary(Of Integer, String))
        If _H2_Insatu_ViewModel1.dicPageKomokuAll_get(_dicPageKomokuAll_点在高速化用, strKey, New Dictionary(Of Integer, Object)).Count = 0 Then Return dicPageKomoku
        Dim strText As String = ""
        Call New SkClasses.Common.SkFile.SkFile().Textfile_Input(System.IO.Path.Combine(_strTemplateExcelFileWorkPath, strKey & ".txt"), strText)
        For Each strRecord As String In Split(strText, "[ページ区切]" & vbCrLf)
            If strRecord.Contains(",") Then dicPageKomoku(CInt(Split(strRecord, ",")(0))) = strRecord.Substring(strRecord.IndexOf(",") + 1)
        Next
        Return dicPageKomoku
    End Function

    ''' <summary>
    ''' Rows of one page: the template rows it is copied from (0-based, first and last) and the row it starts at in
    ''' the output sheet, by the same offsets dispPage writes the items at (RowOffset計算): 出力範囲1 for every page, and
    ''' 出力範囲2 for the pages after the first of a 工種別内訳 form (帳票種類 1), its last page taking 出力範囲3 when that
    ''' is set, as the preview and 行の高さ調整 do.
    ''' </summary>
    Private Function PageBlock(recTemplateProperty As TemplateProperty, intPageNo As Integer, intPage数 As Integer,
                               ByRef intSrcStart As Integer, ByRef intSrcEnd As Integer, ByRef intDstStart As Integer) As Boolean
        Dim intRowOffset As Integer = 0
        Dim intRowOffset1 As Integer = 0
        Dim intRowMax As Integer = 0
        If Not RowOffset計算(recTemplateProperty, intPageNo, intPage数, intRowOffset, intRowOffset1, intRowMax) Then Return False
        Dim str範囲 As String = recTemplateProperty.出力範囲1
        If recTemplateProperty.帳票種類 = 1 AndAlso intPageNo > 1 Then str範囲 = recTemplateProperty.出力範囲2
        If recTemplateProperty.帳票種類 = 1 AndAlso intPageNo > 1 AndAlso intPageNo = intPage数 AndAlso Not String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) Then str範囲 = recTemplateProperty.出力範囲3
        If String.IsNullOrWhiteSpace(str範囲) OrElse Not str範囲.Contains(":") Then Return False
        Dim intRowS As Integer = 0
        Dim intRowE As Integer = 0
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str範囲, ":")(0), 0, intRowS)
        _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(str範囲, ":")(1), 0, intRowE)
        ' For the 施工パッケージ condition a page runs to the end of 出力範囲2 (as RowOffset計算 counts it).
        If recTemplateProperty.帳票種類 <> 1 AndAlso recTemplateProperty.出力範囲2 <> "" AndAlso recTemplateProperty.出力範囲2.Contains(":") AndAlso
            New SkClasses.Common.SkStringMath.SkStringData().PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ") Then
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(1), 0, intRowE)
        End If
        If intRowS < 1 OrElse intRowE < intRowS Then Return False
        intSrcStart = intRowS - 1
        intSrcEnd = intRowE - 1
        If recTemplateProperty.帳票種類 = 1 AndAlso intPageNo > 1 Then
            intDstStart = intRowOffset
        Else
            intDstStart = intRowOffset + intRowS - 1
        End If
        Return True
    End Function

    ''' <summary>Copies template rows intSrcStart..intSrcEnd (cells with their look, heights) to the sheet from row intDstStart.</summary>
    Private Sub CopyRows(svFrom As SheetView, svTo As SheetView, intSrcStart As Integer, intSrcEnd As Integer, intDstStart As Integer)
        For r As Integer = intSrcStart To intSrcEnd
            Dim rTo As Integer = intDstStart + r - intSrcStart
            svTo.Rows(rTo).Height = svFrom.Rows(r).Height
            svTo.Rows(rTo).Visible = svFrom.Rows(r).Visible
            For c As Integer = 0 To svFrom.ColumnCount - 1
                Dim cFrom As Cell = svFrom.Cells(r, c)
                Dim cTo As Cell = svTo.Cells(rTo, c)
                cTo.CellType = cFrom.CellType
                cTo.HorizontalAlignment = cFrom.HorizontalAlignment
                cTo.VerticalAlignment = cFrom.VerticalAlignment
                cTo.BackColor = cFrom.BackColor
                cTo.ForeColor = cFrom.ForeColor
                cTo.Font = cFrom.Font
                cTo.Border = cFrom.Border
                cTo.Locked = cFrom.Locked
                cTo.RowSpan = cFrom.RowSpan
                cTo.ColumnSpan = cFrom.ColumnSpan
                If Not String.IsNullOrEmpty(cFrom.Formula) Then
                    cTo.Formula = cFrom.Formula
                Else
                    cTo.Value = cFrom.Value
                End If
            Next
        Next
        If svTo.RowCount < intDstStart + intSrcEnd - intSrcStart + 1 Then svTo.RowCount = intDstStart + intSrcEnd - intSrcStart + 1
    End Sub

    ''' <summary>Adds a sheet to the output book under strName (made a valid, unused sheet name) for report intNo.</summary>
    Private Sub AddOutputSheet(sv As SheetView, strName As String, intNo As Integer)
        Dim strBase As String = ExceptInvalidExcelSheetStr(If(strName, "")).Trim
        If strBase = "" Then strBase = "Sheet" & (FpSpread1.Sheets.Count + 1)
        Dim strSheetName As String = strBase
        Dim n As Integer = 1
        While FpSpread1.Sheets.Cast(Of SheetView).Any(Function(s) String.Equals(s.SheetName, strSheetName, StringComparison.OrdinalIgnoreCase))
            n += 1
            Dim strSuffix As String = "(" & n & ")"
            strSheetName = Strings.Left(strBase, MAX_EXCEL_SHEET_NAME_LENGTH - strSuffix.Length) & strSuffix
        End While
        sv.SheetName = strSheetName
        FpSpread1.Sheets.Add(sv)
        If intNo >= 0 Then _dicSheetTemplateNo(sv) = intNo
    End Sub

    ''' <summary>Column number (A = 1) of Excel column letters; 0 when there are none.</summary>
    Private Shared Function ColumnNumber(strCol As String) As Integer
        Dim n As Integer = 0
        For Each ch As Char In If(strCol, "").Replace("$", "").Trim.ToUpperInvariant
            If ch < "A"c OrElse ch > "Z"c Then Return 0
            n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
        Next
        Return n
    End Function

    ''' <summary>
    ''' Puts the sheets of the output book in the order of the reports in lstTemplateProperty (the order of the
    ''' pattern); sheets split off or renamed after they were made keep their place behind the sheet they came from.
    ''' </summary>
    Private Sub シートの並替(lstTemplateProperty As List(Of TemplateProperty))
        If lstTemplateProperty Is Nothing OrElse FpSpread1.Sheets.Count < 2 Then Exit Sub
        Dim lstKey As New List(Of Integer)
        Dim intKey As Integer = -1
        For Each sv As SheetView In FpSpread1.Sheets
            If _dicSheetTemplateNo.ContainsKey(sv) Then intKey = _dicSheetTemplateNo(sv)
            lstKey.Add(intKey)
        Next
        Dim lstOrder As List(Of Integer) = Enumerable.Range(0, lstKey.Count).OrderBy(Function(i) lstKey(i)).ToList
        Dim lstSheet As List(Of SheetView) = lstOrder.Select(Function(i) FpSpread1.Sheets(i)).ToList
        FpSpread1.Sheets.Clear()
        For Each sv As SheetView In lstSheet
            FpSpread1.Sheets.Add(sv)
        Next
    End Sub

    ''' <summary>
    ''' Printer output by the spread itself ("独自のPrinter出力機能"): every sheet of FpSpread1 goes to the printer with
    ''' the print settings dispPage_All gave it, after the print dialog. strFilename names the job (the output file
    ''' name of this run); strMode is the output mode Kaishi runs in.
    ''' </summary>
    Private Function Printer出力_GCss(ByVal strFilename As String, ByVal strMode As String) As Boolean
        Try
            For i As Integer = 0 To FpSpread1.Sheets.Count - 1
                Dim printInfo As PrintInfo = FpSpread1.Sheets(i).PrintInfo
                If printInfo Is Nothing Then printInfo = New PrintInfo
                printInfo.PrintToPdf = False
                printInfo.ShowPrintDialog = (i = 0)
                printInfo.AbortMessage = System.IO.Path.GetFileNameWithoutExtension(strFilename) & " を印刷しています。キャンセルしますか?"
                FpSpread1.Sheets(i).PrintInfo = printInfo
            Next
            FpSpread1.PrintSheet(-1)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(strMode & ":" & ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(strMode & ":" & ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
