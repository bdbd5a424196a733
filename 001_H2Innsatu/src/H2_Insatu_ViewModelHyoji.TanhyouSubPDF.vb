Option Explicit On

Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.WPF
Imports System.Windows

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged


#Region "テンプレート数値　値の設定表"

    ''' <summary>
    ''' テンプレート数値　値の設定表
    ''' </summary>
    Public Function G2_GetAtaiData_Tanhyou_sub_PDF(ByVal intRuisekiPageNo As Integer,
                                                   ByVal intSheetNo As Integer,
                                                   ByVal GcSpTemplate As GcSpreadGrid,
                                               ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                                               ByVal recTemplateProperty As TemplateProperty,
                                               ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                                               ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                               ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040),
                                               ByVal recGI_U0_00U040_Kijyun_Heder As Row_U000_U040,
                                               ByVal recGI_U0_00U040_Taisyo_Heder As Row_U000_U040,
                                               ByVal TblU000_U040 As DataTable,
                                               ByVal dicKaiso As Dictionary(Of Decimal, String),
                                               ByVal dicL002_L003 As Dictionary(Of Integer, Integer),
                                               ByRef intRecCntPageGyo As Integer,
                                               ByRef intPageOffset As Integer,
                                               ByRef intKojiPageOffset As Integer,
                                               ByRef lstHyomatuProperty As List(Of HyomatuProperty),
                                               ByVal intClear As Integer,
                                               ByRef DicPageKomoku As Dictionary(Of Integer, String),
                                               ByVal dicA004 As Dictionary(Of String, String),
                                               Optional ByRef blnPDFCyohyoError As Boolean = False) As Boolean

        ' Lays out detail and table-end rows page by page and fills the grid. It appends one
        ' DicPageKomoku entry per PDF page. Any exception is logged as a warning and returns
        ' False.
        Try
            ' sk reads "key=value" settings with PrmGet from 定義情報, from the records' 予備2 fields
            ' and from stored DicPageKomoku entries, where the separator "[;]" is passed
            ' explicitly.
            Dim sk As New SkStringMath.SkStringData

            ' The report kind is converted once here and passed to
            ' G2_GetAtaiData_Komoku_SyuturyokuHantei for every row laid out below.
            Dim intChoFben As Integer = CType(recTemplateProperty.帳票種類, Integer)

            ' intPdfSheetTotalNo counts the PDF pages started during this call. It is 0 for the
            ' first page, and every break branch below adds one.
            Dim intPdfSheetTotalNo As Integer = 0
            ' intNowRowNO numbers the printed rows within the open page. It restarts at 1 on every
            ' break and feeds the ページ通し行番号 constant.
            Dim intNowRowNO As Integer = 0
            ' The ByRef count is reset so that a call which lays out no rows leaves 0. The final
            ' offset step then adds only the completed pages.
            intRecCntPageGyo = 0

            ' TemplateSize fills these four ByRef: スタート and エンド are the sheet's first and last
            ' row, and the other two are columns.
            Dim エンド As Integer = 0
            Dim intEndCol As Integer = 0
            Dim スタート As Integer = 0
            Dim intStartCol As Integer = 0

            ' objTemplateSize supplies the sheet size, splits the detail range into column and row
            ' numbers, and writes each value into the grid through G2_SS_DispAtai.
            Dim objTemplateSize As New H2_Insatu_ViewModel
            'シートの開始、終了行を取得
            If Not objTemplateSize.TemplateSize(intSheetNo, recTemplateProperty,
                    スタート, intStartCol, エンド, intEndCol) Then
                ' Throwing here reaches the outer Catch, so a sheet whose size cannot be read logs
                ' a warning and returns False before anything is written.
                Throw New Exception("エクセルシートのサイズ取得に失敗しました")
            End If

            ' intIndex is the last page number that has received its title block. The value -1
            ' makes the first printed row, on page 0, trigger the title.
            Dim intIndex As Integer = -1 '印刷テーブル正味開始インデックス
            Dim strChokoLevel As String = ""
            Dim strKeihiLevel As String = ""
            Dim strZokkouTmp As String = ""
            ' Only 帳票種類 1 reads the 積上レベル settings; other kinds pass empty levels.
            If recTemplateProperty.帳票種類 = 1 Then
                strChokoLevel = sk.PrmGet(recTemplateProperty.定義情報, "直工積上レベル")
                strKeihiLevel = sk.PrmGet(recTemplateProperty.定義情報, "経費積上レベル")
            End If

            Dim strynb As String
            Dim intMeisaiId As Integer
            Dim intCostIndex As Integer = 0
            Dim strPdfDataTmp As String = ""

            'pdf明細の情報
            Dim strPdfMeisai As String = sk.PrmGet(recGI_U0_00U040_Kijyun_Heder.U040_M900_M_予備2, "pdf明細")
            ' The flag is only ever set to True in this function. A True passed in by the caller
            ' therefore also forces height-based breaking for every row.
            If String.IsNullOrWhiteSpace(strPdfMeisai) Then
                blnPDFCyohyoError = True
            End If

            Dim dicMeisai As Dictionary(Of Integer, PDFMeisaiInfo)
            Dim dicPageKugiri As Dictionary(Of String, Integer)
            If blnPDFCyohyoError = True Then
                dicMeisai = New Dictionary(Of Integer, PDFMeisaiInfo)
                dicPageKugiri = New Dictionary(Of String, Integer)
            Else
                ' dicMeisai maps detail IDs to their PDF info. dicPageKugiri maps each PDFID to
                ' its PDF page number and is later walked in its own order to find a row's
                ' position on its page.
                dicMeisai = GetPDFMeisaiInfoDic(strPdfMeisai)
                dicPageKugiri = GetPageKugiriData(dicMeisai)
                ' An empty page-break map is treated the same as missing PDF detail data.
                If dicPageKugiri.Count = 0 Then
                    blnPDFCyohyoError = True
                End If
            End If

            ' The first pass only fills lstHyomatuProperty, using detail rows (keys up to 100000).
            ' The layout pass reads lstHyomatuProperty(0), so the list must not be empty by then.
            ' Otherwise the index throws and the function returns False.
            For Each kvKaisoKihon As KeyValuePair(Of Decimal, String) In dicKaiso
                ' Keys above 100000 are table-end rows; they add nothing to lstHyomatuProperty.
                If kvKaisoKihon.Key > 100000 Then Continue For
                Dim dicMeisaisyutuKairi As New SkClasses.Common.Dictionary
                Dim intMeisaiIndex As Integer
                Dim objE139_U040_A_Taisyo As Row_U000_U040
                Dim objE139_U040_B_Taisyo As Row_U000_U040
                ' The call uses the same arguments as the layout pass below, so both passes judge
                ' each key with the same settings and records.
                intMeisaiId = MeisaisyuturyokuHantei(kvKaisoKihon.Value, CInt(kvKaisoKihon.Key), intMeisaiIndex, recTemplateProperty, strChokoLevel, strKeihiLevel, strynb, strZokkouTmp, kvKaisoKihon.Value, lstU000_U040_Kijyun, objE139_U040_A_Taisyo, lstU000_U040_Taisyo, objE139_U040_B_Taisyo, dicL002_L003)
                If Not intMeisaiId = -1 Then
                    SetHyomatuProperty(kvKaisoKihon.Value, lstU000_U040_Kijyun, lstU000_U040_Taisyo, objE139_U040_A_Taisyo, objE139_U040_B_Taisyo, recGI_U0_00U040_Kijyun_Heder, recGI_U0_00U040_Taisyo_Heder, lstTemplateKomokuProperty, lstHyomatuProperty)
                End If
            Next

            ' blnMeisaiInHeight marks a row that must start a new page because its recorded PDF
            ' page is higher than the last one seen. intNextPagePD holds that last page number.
            Dim blnMeisaiInHeight As Boolean = False
            Dim intNextPagePD As Integer = 1
            Dim dblOneTotalHeight As Double = 0
            Dim dblTop As Double = 0
            Dim dblMaxHeight As Double = 0
            ' The height added for each detail line beyond the standard line count.
            Dim dblNextHeight As Double = recTemplateProperty.明細行高さ初期値

            ' The range is read per sheet, for example 明細範囲1 for sheet 1. It must hold two cell
            ' addresses joined by ":".
            Dim strMeisaiHani As String = sk.PrmGet(recTemplateProperty.定義情報, "明細範囲" & intSheetNo)

            Dim intPdfSheetNo As Integer = 0
            Dim intLineCnt As Integer = 0
            Dim sbMeisaiInfo As New System.Text.StringBuilder
            Dim strPdfMeisaiTmp As String = ""
            ' intPdfSheetRowCnt is the 1-based position of the current row on the open page. It
            ' goes into the "行_" and "明細数=" entries of the page summary.
            Dim intPdfSheetRowCnt As Integer = 0

            Dim intMeisaiLineCntParam As Integer
            Dim intMeisaiRecordStartNo As Integer
            Dim intMeisaiRecordEndNo As Integer
            Dim intMeisaiRecordCnt As Integer
            Dim intMeisaiStdLineCnt As Integer '標準行数
            ' intMeiasiInPageRow is the current row's line count, taken from its PDF info.
            ' Table-end rows are set to the standard count instead.
            Dim intMeiasiInPageRow As Integer

            ' Defaults: one line per record, start record 1, end record equal to start. So an
            ' unset range yields one record per page. Example: records 1 to 20 give a count of 20.
            If Not Integer.TryParse(CStr(sk.PrmGet(recTemplateProperty.定義情報, "明細当行数" & intSheetNo)), intMeisaiLineCntParam) Then
                intMeisaiLineCntParam = 1
            End If
            If Not Integer.TryParse(CStr(sk.PrmGet(recTemplateProperty.定義情報, "開始レコード" & intSheetNo)), intMeisaiRecordStartNo) Then
                intMeisaiRecordStartNo = 1
            End If
            If Not Integer.TryParse(CStr(sk.PrmGet(recTemplateProperty.定義情報, "終了レコード" & intSheetNo)), intMeisaiRecordEndNo) Then
                intMeisaiRecordEndNo = intMeisaiRecordStartNo
            End If
            ' An end record below the start gives a count of zero or less. The page height is then
            ' at most 0, and any row of positive height breaks the page in the height-based
            ' branches.
            intMeisaiRecordCnt = intMeisaiRecordEndNo - intMeisaiRecordStartNo + 1

            Dim intMeisaiStartCol As Integer
            Dim intMeisaiStartRow As Integer
            Dim intMeisaiEndCol As Integer
            Dim intMeisaiEndRow As Integer
            ' Any failure while parsing the range, including a missing ":", comes out as one
            ' ArgumentException. The outer Catch then logs it and returns False.
            Try
                If strMeisaiHani.Contains(":") Then
                    ' Each half of the range goes to ExcelColRowBunkatu, which fills a column and
                    ' a row number. Only the start row and the start column are used later in this
                    ' function.
                    objTemplateSize.ExcelColRowBunkatu(Split(strMeisaiHani, ":")(0), intMeisaiStartCol, intMeisaiStartRow)
                    objTemplateSize.ExcelColRowBunkatu(Split(strMeisaiHani, ":")(1), intMeisaiEndCol, intMeisaiEndRow)
                Else
                    Throw New ArgumentException("明細範囲の書式が不正です。")
                End If
            Catch ex As Exception
                Throw New ArgumentException("明細範囲の設定が不正です。")
            End Try

            dblMaxHeight = 0
            '標準行数の高さの合計を求める。
            intMeisaiStdLineCnt = CInt(recTemplateProperty.明細行標準行数)
            ' The -1 turns the range's row number into a Rows index. Hidden rows and rows of zero
            ' height add nothing to the standard record height.
            For ix As Integer = 0 To intMeisaiStdLineCnt - 1
                If GcSpTemplate.Rows(intMeisaiStartRow + ix - 1).IsVisible = True AndAlso
                    GcSpTemplate.Rows(intMeisaiStartRow + ix - 1).Height > 0 Then
                    dblMaxHeight += GcSpTemplate.Rows(intMeisaiStartRow + ix - 1).Height
                End If
            Next

            '1ページの合計の高さ
            dblOneTotalHeight = dblMaxHeight * intMeisaiRecordCnt

            ' sbMeisaiInfo builds the "key=value[;]" summary of the open page. It is moved into
            ' strPdfMeisaiTmp at each break and written out with the page's data at the next title
            ' step.
            sbMeisaiInfo.Clear()
            ' DicPageKomoku keys start at 1. Key intPageOffset is therefore the last page entry
            ' stored before this call, and its pdfsheetNo is carried on.
            If DicPageKomoku.ContainsKey(intPageOffset) = True Then
                ' A missing or non-numeric pdfsheetNo leaves intPdfSheetNo at 0. Height-based
                ' breaks then count on from 0.
                If Not Integer.TryParse(CStr(sk.PrmGet(DicPageKomoku(intPageOffset), "pdfsheetNo", "[;]")), intPdfSheetNo) Then
                    intPdfSheetNo = 0
                End If
            End If
            '未指定の場合は１ページ目とする
            If blnPDFCyohyoError = True Then
                ' Without PDF detail data, the sheet numbering follows the caller's page offset.
                ' Example: an intPageOffset of 3 starts at sheet 4.
                intPdfSheetNo = intPageOffset + 1
            End If

            Dim blnMeisaiDataEnd As Boolean = False
            Dim intPdfSheetMaxRowCnt As Integer = 0
            Dim strRowKey As String = ""
            intPdfSheetRowCnt = 0
            intIndex = -1
            Dim intMeisaiLineNo As Integer = 1
            Dim intMeisaiPageRow As Integer = 1

            ' sygo holds the number of pieces in 選択条件文字列. An empty string leaves the previous
            ' value.
            Dim sygo As Integer '改ページ記号
            Dim intRack As Integer

            ' Second pass: for each printed row, decide whether to break the page, advance the
            ' page top, set the page constants, write a title on a new page, write the fields and
            ' extend the page summary.
            For Each kvKaisoKihon As KeyValuePair(Of Decimal, String) In dicKaiso
                '*********************************************************************************
                'キー番号が100000以下の工順が工番枝番
                Dim dicKanmaWk As New SkClasses.Common.Dictionary
                Dim intMeisaiIndex As Integer
                Dim objE139_U040_A_Taisyo As Row_U000_U040
                Dim objE139_U040_B_Taisyo As Row_U000_U040
                intMeisaiId = MeisaisyuturyokuHantei(kvKaisoKihon.Value, CInt(kvKaisoKihon.Key), intMeisaiIndex, recTemplateProperty, strChokoLevel, strKeihiLevel, strynb, strZokkouTmp, kvKaisoKihon.Value, lstU000_U040_Kijyun, objE139_U040_A_Taisyo, lstU000_U040_Taisyo, objE139_U040_B_Taisyo, dicL002_L003)
                If Not intMeisaiId = -1 Then
                    '該当レコードの状態を確認する（明細が跨ぐかどうか？）
                    Dim blnMauginds As Boolean = blnPDFCyohyoError
                    blnMeisaiInHeight = False

                    ' The row's own 予備2 field supplies the PDFID, the line count (Meisai行数) and
                    ' the sheetNo that the break logic below uses.
                    Dim recMeisaiInfo As PDFMeisaiInfo = GetPDFMeisaiInfo(objE139_U040_A_Taisyo.U040_M900_M_予備2)

                    ' Detail rows whose PDF info is complete follow the recorded page breaks; all
                    ' others fall back to height-based breaking. A higher page number than the
                    ' current one forces a break. intNextPagePD starts at 1, so rows on page 1
                    ' never force one.
                    If kvKaisoKihon.Key <= 100000 Then
                        '明細のデータが関連のPDFが全部取得できないとき
                        If recMeisaiInfo.MeisaiID = -1 Then
                            blnMauginds = True
                        ElseIf dicMeisai.ContainsKey(recMeisaiInfo.MeisaiID) Then
                            If dicPageKugiri.ContainsKey(recMeisaiInfo.PDFID) Then
                                If intNextPagePD < dicPageKugiri(recMeisaiInfo.PDFID) Then
                                    blnMeisaiInHeight = True
                                End If
                                intNextPagePD = dicPageKugiri(recMeisaiInfo.PDFID)
                            Else
                                blnMauginds = True
                            End If
                        Else
                            blnMauginds = True
                        End If
                    End If

                    ' Rows that this check rejects are skipped whole: they do not advance
                    ' intNowRowNO, dblTop or the page summary.
                    If Syosaijyoho_SyuturyokuHantei(recTemplateProperty, CInt(kvKaisoKihon.Key), kvKaisoKihon.Value, objE139_U040_A_Taisyo, dicA004, lstU000_U040_Kijyun, 100, dicL002_L003, lstU000_U040_Taisyo, recGI_U0_00U040_Kijyun_Heder, dicKaiso) Then
                        intNowRowNO += 1
                        intMeiasiInPageRow = recMeisaiInfo.Meisai行数
                        ' intPDFMeisaiPno starts at 0 for each row; the break branches set it to
                        ' 1. It becomes the 表内行番号 constant and positions the values in
                        ' G2_SS_DispAtai.
                        Dim intPDFMeisaiPno As Integer = 0

                        '計算対象行の値を一行分取得
                        '引数はページ通し行番号、印刷用ページ番号
                        intRecCntPageGyo = G2_GetAtaiData_Komoku_SyuturyokuHantei(intChoFben,
                                                    intSheetNo, 0, intPDFMeisaiPno, intNowRowNO,
                                                        recTemplateProperty, intMeisaiLineNo, intMeisaiPageRow,
                                                            intPageOffset, intKojiPageOffset, strPdfDataTmp, False, DicPageKomoku)

                        ' -2 ends the whole layout loop. -1 skips this row after intNowRowNO has
                        ' already been counted.
                        Select Case intRecCntPageGyo
                            Case -2
                                MessageBox.Show("今は使用していない")
                                Exit For
                            Case -1
                                Continue For
                        End Select

                        ' dblHeight is only computed and used in the height-based branch.
                        Dim dblHeight As Double
                        '諸経費なし
                        If kvKaisoKihon.Key > 100000 Then
                            '高さが超えているとき
                            If dblOneTotalHeight < dblTop + dblMaxHeight Then
                                ' Table-end rows are measured at the standard height alone. The
                                ' closing summary is added after the row lines already collected.
                                ' Example: 2 standard lines, 18 rows and sheet 3 give
                                ' "標準行数=2[;]明細数=18[;]pdfsheetNo=3[;]".
                                sbMeisaiInfo.Append("標準行数=")
                                sbMeisaiInfo.Append(intMeisaiStdLineCnt)
                                sbMeisaiInfo.Append("[;]")
                                sbMeisaiInfo.Append("明細数=")
                                sbMeisaiInfo.Append(intPdfSheetRowCnt)
                                sbMeisaiInfo.Append("[;]")
                                sbMeisaiInfo.Append("pdfsheetNo=")
                                sbMeisaiInfo.Append(intPdfSheetNo)
                                sbMeisaiInfo.Append("[;]")
                                strPdfMeisaiTmp = sbMeisaiInfo.ToString
                                sbMeisaiInfo.Clear()
                                ' The breaking row becomes row 1 of the new page, and dblTop
                                ' restarts at 0 so that its own height is added below.
                                intPdfSheetTotalNo += 1
                                intPdfSheetRowCnt = 1
                                intPdfSheetNo += 1
                                dblTop = 0
                                intPDFMeisaiPno = 1
                                intNowRowNO = 1

                            Else
                                ' The row fits, so it joins the open page as its next row.
                                intPdfSheetRowCnt += 1
                            End If
                            ' Forcing the standard count makes the row's summary line report the
                            ' standard lines. Together with the key check further down, dblTop
                            ' then advances by dblMaxHeight only.
                            intMeiasiInPageRow = intMeisaiStdLineCnt
                        ElseIf blnMauginds = True Then
                            '高さを求める
                            If intMeiasiInPageRow > intMeisaiStdLineCnt Then
                                ' Lines beyond the standard count add dblNextHeight each. Example:
                                ' dblMaxHeight 30, standard 2 lines, detail 5 lines, dblNextHeight
                                ' 12 gives 30 + 3 * 12 = 66.
                                dblHeight = dblMaxHeight + ((intMeiasiInPageRow - intMeisaiStdLineCnt) * dblNextHeight)
                            Else
                                ' A detail with no more lines than the standard count takes the
                                ' standard height.
                                dblHeight = dblMaxHeight
                            End If

                            ' The comparison is strict, so a row that ends exactly at the page
                            ' bottom stays on the page.
                            If dblOneTotalHeight < dblTop + dblHeight Then
                                sbMeisaiInfo.Append("標準行数=")
                                sbMeisaiInfo.Append(intMeisaiStdLineCnt)
                                sbMeisaiInfo.Append("[;]")
                                sbMeisaiInfo.Append("明細数=")
                                sbMeisaiInfo.Append(intPdfSheetRowCnt)
                                sbMeisaiInfo.Append("[;]")
                                sbMeisaiInfo.Append("pdfsheetNo=")
                                sbMeisaiInfo.Append(intPdfSheetNo)
                                sbMeisaiInfo.Append("[;]")
                                strPdfMeisaiTmp = sbMeisaiInfo.ToString
                                sbMeisaiInfo.Clear()
                                intPdfSheetTotalNo += 1
                                intPdfSheetRowCnt = 1
                                intPdfSheetNo += 1
                                dblTop = 0
                                intPDFMeisaiPno = 1
                                intNowRowNO = 1

                            Else
                                intPdfSheetRowCnt += 1
                            End If
                        ElseIf blnMeisaiInHeight = True Then
                            '改ページした時
                            sbMeisaiInfo.Append("標準行数=")
                            sbMeisaiInfo.Append(intMeisaiStdLineCnt)
                            sbMeisaiInfo.Append("[;]")
                            sbMeisaiInfo.Append("明細数=")
                            sbMeisaiInfo.Append(intPdfSheetRowCnt)
                            sbMeisaiInfo.Append("[;]")
                            sbMeisaiInfo.Append("pdfsheetNo=")
                            sbMeisaiInfo.Append(intPdfSheetNo)
                            sbMeisaiInfo.Append("[;]")
                            strPdfMeisaiTmp = sbMeisaiInfo.ToString
                            sbMeisaiInfo.Clear()
                            intPdfSheetTotalNo += 1
                            intPdfSheetRowCnt = 1
                            dblTop = 0
                            Dim lngTmp As Integer = 0
                            Dim lngWork As Integer = 0
                            ' Finds this PDFID's position within its PDF page. Entries must come
                            ' in ascending page order starting at 1, and a page may repeat. Any
                            ' jump of more than one (for example 1 then 3, or a first page of 2)
                            ' returns False without reaching the Catch log. Example: values A=1,
                            ' B=1, C=2, D=2; for D, lngWork ends at 2.
                            For Each kvPdfMeisai As KeyValuePair(Of String, Integer) In dicPageKugiri
                                If kvPdfMeisai.Value > lngTmp Then
                                    lngWork = 1
                                    If kvPdfMeisai.Value > lngTmp + 1 Then
                                        Return False
                                    End If
                                    lngTmp = kvPdfMeisai.Value
                                Else
                                    lngWork += 1
                                End If

                                ' The walk stops at the row's own PDFID. If that key is not found,
                                ' lngWork ends as the position of the last entry.
                                If kvPdfMeisai.Key = recMeisaiInfo.PDFID Then
                                    Exit For
                                End If
                            Next

                            ' The count returned for this row is replaced by its position on its
                            ' PDF page. The final offset step relies on this value being nonzero.
                            intRecCntPageGyo = lngWork
                            ' A forced break takes its sheet number from the row's PDF info
                            ' instead of incrementing it.
                            intPdfSheetNo = recMeisaiInfo.sheetNo
                            intPDFMeisaiPno = 1
                            intNowRowNO = 1

                        Else
                            ' No break: the row is added to the open page, and the sheet number
                            ' follows the row's PDF info, which can change it without a break.
                            intPdfSheetRowCnt += 1
                            intPdfSheetNo = recMeisaiInfo.sheetNo
                        End If

                        ' dblTop must advance after the break handling, so a row that starts a
                        ' page counts from 0.
                        dblTop += dblMaxHeight
                        If kvKaisoKihon.Key <= 100000 Then
                            '明細高さで１ページに複数
                            If intMeiasiInPageRow > intMeisaiStdLineCnt Then
                                ' Example: 2 standard lines, a detail of 5 lines and a line height
                                ' of 12 add 36 on top of dblMaxHeight, the same height the break
                                ' test used.
                                dblTop += ((intMeiasiInPageRow - intMeisaiStdLineCnt) * dblNextHeight)
                            End If
                        End If

                        Dim strWk As String
                        Dim intEnd As Integer
                        Dim lngRack_2 As Integer
                        '※選択条件に関する行の取得
                        strWk = lstHyomatuProperty(0).選択条件文字列
                        If Not strWk = "" Then
                            sygo = strWk.Split(vbCrLf).Length '※改定記号を数える。１はじまり 
                        End If

                        '※初期値（テンプレートから取得）
                        intEnd = CType(recTemplateProperty.終了レコード1, Integer)
                        ' Only used for 帳票種類 2 on key 100001. intRack is the number of rows left
                        ' on the page; for example, intEnd 20 and intPDFMeisaiPno 1 give 20.
                        ' Errors here are shown and logged, and layout continues.
                        Try
                            If Not lstHyomatuProperty(0).選択条件文字列 = "" Then
                                If recTemplateProperty.帳票種類 = 2 Then
                                    If kvKaisoKihon.Key = 100001 Then
                                        ' Console output only; it has no effect on the layout.
                                        Console.WriteLine("選択条件一覧 Tanhyo_sub：" & sygo & "行")
                                        If intEnd > intPDFMeisaiPno Then

                                            intRack = intEnd - (intPDFMeisaiPno - 1)

                                            Console.WriteLine(intRack)

                                        End If
                                        '上段と下段の色取り分だけデータ数２倍（改行を挟む）
                                        lngRack_2 = intRack * 2
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                            'イベントログ書き込み
                            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                        End Try

                        'シートごとに開始、終了行が異なる場合は※　スタート、エンドを取得してここへ
                        If Not objTemplateSize.TemplateSize(intSheetNo, recTemplateProperty,
                                スタート, intStartCol, エンド, intEndCol) Then
                            Throw New Exception("エクセルシートのサイズ取得に失敗しました")
                        End If

                        Dim intDispRowTop As Integer

                        ' Grid row where this PDF page's block starts; each block is エンド - スタート +
                        ' 1 rows tall. Example: スタート 1, エンド 50, intPdfSheetTotalNo 2,
                        ' intPageOffset 3 gives 251 on sheet 1. Other sheets count one block
                        ' fewer, giving 201.
                        If intSheetNo = 1 Then
                            intDispRowTop = スタート + (intPdfSheetTotalNo + intPageOffset) * (エンド - スタート + 1)
                        Else
                            intDispRowTop = スタート + (intPdfSheetTotalNo - 1 + intPageOffset) * (エンド - スタート + 1)
                        End If

                        '定数追加
                        If IsNumeric(sk.PrmGet(kvKaisoKihon.Value, "ページ番号")) = True AndAlso CInt(sk.PrmGet(kvKaisoKihon.Value, "ページ番号")) > 0 Then
                            dicKanmaWk.ValueSet(_dic定数, "ページ番号", CInt(sk.PrmGet(kvKaisoKihon.Value, "ページ番号")))
                        Else
                            dicKanmaWk.ValueSet(_dic定数, "ページ番号", intPdfSheetTotalNo + intPageOffset + intRuisekiPageNo + 1)
                        End If
                        ' 表内ページ番号 is 1-based within this table, so the first page gives 1.
                        dicKanmaWk.ValueSet(_dic定数, "表内ページ番号", intPdfSheetTotalNo + 1)
                        dicKanmaWk.ValueSet(_dic定数, "表内行番号", intPDFMeisaiPno)
                        dicKanmaWk.ValueSet(_dic定数, "ページ通し行番号", intNowRowNO)
                        dicKanmaWk.ValueSet(_dic定数, "ページトップ", intDispRowTop)

                        ' Each row adds its line count to the open page's summary. A page break
                        ' moves the summary into strPdfMeisaiTmp.
                        sbMeisaiInfo.Append("行_")
                        sbMeisaiInfo.Append(intPdfSheetRowCnt)
                        sbMeisaiInfo.Append("=")
                        sbMeisaiInfo.Append(intMeiasiInPageRow)
                        sbMeisaiInfo.Append("[;]")

                        'ページが変わったときは表題を設定する
                        If intIndex < intPdfSheetTotalNo Then
                            If strPdfDataTmp <> "" Then
                                strPdfDataTmp = strPdfDataTmp & "[;][pdfデータ][;]" & strPdfMeisaiTmp & "[pdfデータ]"
                                DicPageKomoku.Add(DicPageKomoku.Count + 1, strPdfDataTmp)
                                ' The entire DicPageKomoku is stored under the template's ID in
                                ' _dicPageKomokuAll, so that map sees later additions as well.
                                dicKanmaWk.ValueSet(H2_Insatu._dicPageKomokuAll, recTemplateProperty.テンプレートID, DicPageKomoku)
                            End If
                            ' Clearing before the title call makes the title's data the start of
                            ' the new page's strPdfDataTmp. A failed title only shows a message,
                            ' and layout goes on.
                            strPdfDataTmp = ""
                            If Not G2_GetAtaiData_Tanhyou_Hyodai(intSheetNo,
                                                             GcSp,
                                                             recTemplateProperty,
                                                             lstTemplateKomokuProperty,
                                                             lstHyomatuProperty,
                                                             recGI_U0_00U040_Kijyun_Heder,
                                                             recGI_U0_00U040_Taisyo_Heder,
                                                             lstU000_U040_Kijyun,
                                                             lstU000_U040_Taisyo,
                                                             TblU000_U040,
                                                             intDispRowTop,
                                                             kvKaisoKihon.Value,
                                                             intClear,
                                                             strPdfDataTmp) = True Then
                                MessageBox.Show("表紙のプレビューに失敗しました")
                            End If
                            ' Recording the page number here makes the title and the page store
                            ' happen once per page.
                            intIndex = intPdfSheetTotalNo
                        End If

                        intCostIndex += 1

                        ' intLineCnt records the deepest detail line that received a non-blank
                        ' value. It is written to the summary as "最大データ行_".
                        intLineCnt = 0
                        ' Each field must pass, in order: its sheet number, whether its frame's
                        ' record exists, whether its section has content, and whether its section
                        ' name matches this row's kind.
                        For Each k As TemplateKomokuProperty In lstTemplateKomokuProperty
                            If k.エクセルシート番号 <> intSheetNo Then Continue For
                            ' 基準枠 fields need the reference record; all other frames need the
                            ' comparison record.
                            If k.枠 = CInt(_dic定数("基準枠")) Then
                                If objE139_U040_A_Taisyo Is Nothing Then
                                    Continue For
                                End If
                            Else
                                If objE139_U040_B_Taisyo Is Nothing Then
                                    Continue For
                                End If
                            End If

                            'セクションに記述がなければ、
                            If G2_GetAtaiData_Section_SyuturyokuHantei(recTemplateProperty, k, objE139_U040_A_Taisyo, objE139_U040_B_Taisyo) = 0 Then Continue For

                            If kvKaisoKihon.Key > 100000 Then
                                ' The millions digit of the key selects the table-end section.
                                ' Example: key 2100001 gives 2, which takes only fields in section
                                ' 表末2. The match ignores width and letter case. Any other digit
                                ' only shows a message, so the field is not filtered out.
                                Dim intHyomatuNo As Integer = CInt((kvKaisoKihon.Key Mod 10000000) \ 1000000)
                                Select Case intHyomatuNo
                                    Case 1
                                        If LCase(StrConv(k.セクション, VbStrConv.Narrow)) <> LCase(StrConv("表末1", VbStrConv.Narrow)) Then Continue For
                                    Case 2
                                        If LCase(StrConv(k.セクション, VbStrConv.Narrow)) <> LCase(StrConv("表末2", VbStrConv.Narrow)) Then Continue For
                                    Case 3
                                        If LCase(StrConv(k.セクション, VbStrConv.Narrow)) <> LCase(StrConv("表末3", VbStrConv.Narrow)) Then Continue For
                                    Case 4
                                        If LCase(StrConv(k.セクション, VbStrConv.Narrow)) <> LCase(StrConv("表末4", VbStrConv.Narrow)) Then Continue For
                                    Case 5
                                        If LCase(StrConv(k.セクション, VbStrConv.Narrow)) <> LCase(StrConv("表末5", VbStrConv.Narrow)) Then Continue For
                                    Case Else
                                        MessageBox.Show("表末コードが不正です。⇒" & intHyomatuNo)
                                End Select
                            Else
                                ' Detail rows match "明細" exactly, without the width and
                                ' letter-case folding used for the table-end sections.
                                If Not k.セクション = "明細" Then Continue For
                            End If

                            ' Table-end rows replace both header records with the parent given by
                            ' 親レコードID. This depends on that ID being a valid index into
                            ' lstU000_U040_Kijyun and a key of dicL002_L003. A -1 in dicL002_L003
                            ' means there is no matching comparison record. The replaced headers
                            ' stay in effect for the later rows of this call.
                            If kvKaisoKihon.Key > 100000 Then
                                ' CInt throws if 親レコードID is missing or not numeric. The headers
                                ' are ByVal parameters, so only this call's copies of the
                                ' references change.
                                Dim intIoyaId As Integer = CInt(sk.PrmGet(kvKaisoKihon.Value, "親レコードID"))
                                If lstU000_U040_Kijyun.Count > 0 Then
                                    recGI_U0_00U040_Kijyun_Heder = lstU000_U040_Kijyun(intIoyaId)

                                Else
                                    recGI_U0_00U040_Kijyun_Heder = Nothing
                                End If

                                If lstU000_U040_Taisyo.Count > 0 AndAlso dicL002_L003(intIoyaId) > -1 Then
                                    recGI_U0_00U040_Taisyo_Heder = lstU000_U040_Taisyo(dicL002_L003(intIoyaId))
                                Else
                                    recGI_U0_00U040_Taisyo_Heder = Nothing
                                End If
                            End If

                            Dim strAtai As String = ""
                            ' With intClear = 1, an empty value is written to each field, so cells
                            ' are cleared instead of filled.
                            If intClear = 1 Then
                                strAtai = ""
                                ' On a failed write a message is shown and an exception is thrown.
                                ' The outer Catch then returns False, abandoning the remaining
                                ' fields and rows, while earlier cells and page entries stay in
                                ' place.
                                If objTemplateSize.G2_SS_DispAtai(k, intDispRowTop, スタート, intPDFMeisaiPno, GcSp, strAtai, intClear, strPdfDataTmp, _dic定数) = False Then
                                    MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & k.テンプレートID & "　項目ID：" & k.項目ID & "　項目名：" & k.項目名 & "　座標：" & k.座標)
                                    Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & k.テンプレートID & "　項目ID：" & k.項目ID & "　項目名：" & k.項目名 & "　座標：" & k.座標)
                                End If
                            Else
                                ' Values are read with the reference and comparison records of
                                ' this row, the table-end list and the row's own settings string.
                                ' A failed read ends the call through the outer Catch.
                                If G2_SS_GetAtai(recTemplateProperty,
                                      k,
                                      lstHyomatuProperty,
                                      objE139_U040_A_Taisyo,
                                      objE139_U040_B_Taisyo,
                                      lstU000_U040_Kijyun,
                                      lstU000_U040_Taisyo,
                                      TblU000_U040,
                                      strAtai,
                                      kvKaisoKihon.Value,
                                      0) = False Then
                                    Throw New Exception(k.テーブルID & " 値の取得に失敗しました。")
                                End If

                                ' Keywords are converted before any replacement rules run. The
                                ' replacement rules also receive the row's 明細種別.
                                If Not strAtai Is Nothing Then
                                    strAtai = sk.KeywordHenkanToKey(CObj(strAtai))
                                    If k.置換情報.Length > 0 Then
                                        strAtai = ChikanJyoho(k, strAtai, strAtai, sk.PrmGet(kvKaisoKihon.Value, "明細種別"))
                                    End If

                                    ' Only a value that is not Nothing is written. A Nothing value
                                    ' leaves the cell untouched and does not count toward
                                    ' intLineCnt.
                                    If objTemplateSize.G2_SS_DispAtai(k, intDispRowTop, スタート, intPDFMeisaiPno, GcSp, strAtai, intClear, strPdfDataTmp, _dic定数) = False Then
                                        MessageBox.Show("値の表示に失敗しました。 ⇒　テンプレートID：" & k.テンプレートID & "　項目ID：" & k.項目ID & "　項目名：" & k.項目名 & "　座標：" & k.座標)
                                        Throw New Exception("値の表示に失敗しました。 ⇒　テンプレートID：" & k.テンプレートID & "　項目ID：" & k.項目ID & "　項目名：" & k.項目名 & "　座標：" & k.座標)
                                    End If
                                End If
                            End If
                            If Not String.IsNullOrWhiteSpace(strAtai) Then
                                Dim intDataLine As Integer = k.明細開始座標Y - intMeisaiStartRow + 1
                                If intDataLine >= 0 AndAlso intLineCnt < intDataLine Then
                                    intLineCnt = intDataLine
                                End If
                            End If

                        Next
                        ' Each row's summary ends with its deepest filled line, for example
                        ' "最大データ行_3=2[;]".
                        sbMeisaiInfo.Append("最大データ行_")
                        sbMeisaiInfo.Append(intPdfSheetRowCnt)
                        sbMeisaiInfo.Append("=")
                        sbMeisaiInfo.Append(intLineCnt)
                        sbMeisaiInfo.Append("[;]")
                    End If
                End If
            Next
            ' intRecCntPageGyo holds the last row's result, or lngWork after a forced break. When
            ' it is nonzero the page still open is counted too. So the caller's offset moves past
            ' every page this table used.
            If intRecCntPageGyo = 0 Then
                intPageOffset += intPdfSheetTotalNo
            Else
                intPageOffset += (intPdfSheetTotalNo + 1)
            End If
            ' The local page count is cleared once the ByRef offset has taken it.
            intPdfSheetTotalNo = 0

            ' When no field data is pending, no final page entry is added.
            If strPdfDataTmp = "" Then

            Else
                If blnMeisaiDataEnd = True Then
                    ' strRowKey is split on commas into line numbers. Consecutive pairs of those
                    ' numbers become From and To for the extra pages below.
                    Dim sMeisaiPage() As String = Split(strRowKey, ",")
                    Dim cnt As Integer = sMeisaiPage.Count

                    ' Returning here skips the final page entry but still counts as success.
                    If cnt < 1 Then Return True

                    Dim w As String
                    w = "Is選択条件=True" & "[;]"
                    w &= "RowBreakLineFrom=" & 1 & "[;]"
                    If IsNumeric(sMeisaiPage(0)) = True Then w &= "RowBreakLineTo=" & sMeisaiPage(0) & "[;]"
                    DicPageKomoku.Add(DicPageKomoku.Count + 1, strPdfDataTmp & "[;]" & w)

                    ' Example: strRowKey "5,12,20" with a row count of 2 gives the pairs 5 to 12
                    ' and 12 to 20. strPdfDataTmp keeps growing across these steps, and each extra
                    ' page moves intPageOffset by one.
                    For ix As Integer = 1 To intPdfSheetMaxRowCnt
                        Dim intLineFrom As Integer = -1, intLineTo As Integer = -1
                        If IsNumeric(sMeisaiPage(ix - 1)) = True AndAlso IsNumeric(sMeisaiPage(ix)) = True Then
                            intLineFrom = CInt(sMeisaiPage(ix - 1))
                            intLineTo = CInt(sMeisaiPage(ix))
                        End If
                        strPdfDataTmp = strPdfDataTmp & "[;]Is明細範囲結合=True[;]Is選択条件=True[;]"
                        strPdfDataTmp = strPdfDataTmp & "RowBreakLineFrom=" & intLineFrom & "[;]"
                        strPdfDataTmp = strPdfDataTmp & "RowBreakLineTo=" & intLineTo & "[;]"
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, strPdfDataTmp)
                        intPageOffset += 1
                    Next
                ElseIf intPdfSheetMaxRowCnt = -1 Then
                    '選択条件最下位ページ
                    Console.WriteLine("明細最終ページ")
                    Dim sMeisaiPage() As String = Split(strRowKey, ",")
                    Dim nMeisaiPageRow As Integer = -1
                    ' If the first value is not numeric, no final page entry is added in this
                    ' branch.
                    If IsNumeric(sMeisaiPage(0)) = True Then
                        nMeisaiPageRow = CInt(sMeisaiPage(0))
                        strPdfDataTmp = strPdfDataTmp & "[;]Is選択条件=True[;]"
                        strPdfDataTmp = strPdfDataTmp & "RowBreakLineFrom=1[;]"
                        strPdfDataTmp = strPdfDataTmp & "RowBreakLineTo=" & nMeisaiPageRow & "[;]"
                        DicPageKomoku.Add(DicPageKomoku.Count + 1, strPdfDataTmp)
                    End If

                Else
                    ' The last open page is closed here with the same summary format as a break.
                    ' sbMeisaiInfo still holds the row lines collected since the last break, and
                    ' the page is stored with its pending field data.
                    sbMeisaiInfo.Append("標準行数=")
                    sbMeisaiInfo.Append(intMeisaiStdLineCnt)
                    sbMeisaiInfo.Append("[;]")
                    sbMeisaiInfo.Append("明細数=")
                    sbMeisaiInfo.Append(intPdfSheetRowCnt)
                    sbMeisaiInfo.Append("[;]")
                    sbMeisaiInfo.Append("pdfsheetNo=")
                    sbMeisaiInfo.Append(intPdfSheetNo)
                    sbMeisaiInfo.Append("[;]")
                    strPdfDataTmp = strPdfDataTmp & "[;][pdfデータ][;]" & sbMeisaiInfo.ToString & "[pdfデータ]"
                    DicPageKomoku.Add(DicPageKomoku.Count + 1, strPdfDataTmp)
                End If
            End If

            ' True is returned even when no row was laid out. In that case DicPageKomoku and the
            ' grid are unchanged.
            Return True     '処理結果：正常終了

        Catch ex As Exception
            '書き込み
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Nothing written before the exception is undone: cells already written and page
            ' entries already added to DicPageKomoku stay in place.
            Return False
        End Try
    End Function
#End Region

End Class
