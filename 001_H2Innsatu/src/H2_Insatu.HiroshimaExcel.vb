' Exports the Hiroshima breakdown grids to Excel files in the template work folder, reshapes those
' files through Excel interop, and hands them to the print preview. GcSS_Hiroshima00 becomes the
' 内訳書 file and GcSS_Hiroshima01 the 労務賃金調書 file. When the cover is shown, GcSS_Hiroshima_Hyoshi
' and, for a 誓約書 entry, GcSS_Hiroshima_Seiyaku are exported too. The grids are put into an export
' layout, saved, and restored in a Finally before Excel opens the saved files. Borders, flagged
' rows, fills, page blocks, print setup and sheet names are then rewritten, the workbooks are
' saved and closed, and the file list is queued to exportPreviewOmnibusWindow2.
Option Strict Off
Imports System.Drawing
Imports System.Windows.Threading
Imports System.IO
Imports System.Windows.Input
Imports  System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports H2.Innsatu.H2_HiroshimaUtiwake
Imports System.Linq
Imports System.Windows
Imports SkClasses.WPF.Gakusyu.共通処理
Imports H2Classes.Model
Imports SkClasses
Imports GrapeCity.Windows.SpreadGrid.CellType
Imports H2Classes.ViewModel
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common.Runtime
Imports System.Windows.Controls

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    ''' <summary>
    ''' strMode is passed unchanged to exportPreviewOmnibusWindow2, and strFileName is the prefix of
    ''' the suggested save name. Returns False if the user declines to output an incomplete cover or
    ''' if any step fails. Returns True once the preview call has been queued, which happens before
    ''' the preview itself runs.
    ''' </summary>
    Private Function Disp_Preview_Hiroshima_Excel(ByVal strMode As String, ByVal strFileName As String) As Boolean
        ' Declared outside the outer Try so that the outer Catch can still quit and release Excel
        ' when a failure happens after it was started.
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        Try
            ' Only its ExcelColNotoChr is used below, to build the column part of the A1 addresses
            ' from column numbers.
            Dim common As SkClasses.Common.SkExcel = New SkClasses.Common.SkExcel
            ' These four paths name the intermediate files that SaveExcel writes and interop
            ' reopens; their names fix the order and content of the page list built near the end.
            Dim strExcelFile1 As String = ""        '内訳書
            Dim strExcelFile_ShokaiSheet As String = ""    '表紙
            Dim strExcelFile2 As String = ""        '労務賃金調書
            Dim strExcelFile03 As String = ""       '工事費内訳書
            Dim strPageFilePath As String = ""
            Dim strSaveFileName As String = ""

            ' wb01 holds the 内訳書 workbook, wb02 the 労務賃金調書 workbook and wb04 the cover workbook;
            ' the inner Finally closes each one that is not Nothing.
            Dim wb01 As Object = Nothing
            Dim wb02 As Object = Nothing
            Dim wb04 As Object = Nothing 'EXCELファイル（工事費内訳書の表紙がある場合の表紙データ）
            Dim Wb00 As Object = Nothing
            Dim _Workbooks As Object = Nothing
            Dim _WorkSheet02 As Object = Nothing
            Dim sheets04 As Object = Nothing
            Dim sheet04 As Object = Nothing

            Dim rng As Object = Nothing

            ' Scratch A1 address, rebuilt before each Range call that follows.
            Dim strCellName As String = ""          'セル範囲

            '別複票印刷用Excel----------------
            Dim Excel_SanshouList As Dictionary(Of String, String) = Nothing '参照表の正式名称がスプレッドだと"-"含めて31文字を超えるため、開閉はExcelファイル名に委ねる
            ' Workbook and sheet references for the reference files, reopened one at a time and
            ' released inside the loop that processes them.
            Dim wbSanshou01 As Object = Nothing
            Dim ShtPages_Sanshou As Object
            Dim wsSanshou1 As Object = Nothing

            '-------------------------------------

            Dim WorkRowCount As Integer = 0
            ' Number of detail rows deleted by the FALSE-flag loop. Rows below a deleted row move
            ' up, so later end-row addresses subtract this count.
            Dim DeleteCount As Integer = 0
            ' Extra rows subtracted from the end row of the processing-point clear: 0 for 土木災害簡略版
            ' and the 福山市 variants, 1 + DeleteCount for the others.
            Dim PageCount_NaiyakuATai As Integer = 0
            ' Number of blank rows added so the last 福山市 page is filled up to Gyousu rows.
            Dim NaiyakuATai As Integer = 0
            ' Number of 福山市 pages, that is, the remaining detail rows divided by Gyousu and
            ' rounded up.
            Dim NaiyakuATai_Max As Integer = 0

            ' Detail rows per printed page in the 福山市 pagination arithmetic below.
            Dim Gyousu As Integer = 45

            ' True only when the data marks the cover as visible and the cover grid itself is
            ' visible. It decides whether the cover and reference files are exported, edited and
            ' listed.
            Dim WaterMarkVisibility As Boolean

            ' First detail row of sheet01, used as the lower bound of the bottom-up row loop.
            Dim point_startrowNo As Integer = 0
            Dim objrow As Object = Nothing
            Dim objRows As Object
            Dim objNaiyou As Object
            Dim objRange As Object = Nothing

            Dim TitleStr As String = ""

            ' The cover input is checked before Excel is started. Answering No returns False at
            ' once, so there is no Excel process or workbook to clean up on that path.
            If _HirosimaUtiwakeData.HyoshiVisibility = Visibility.Visible Then
                If CheckHiroshimaUtiwakeHyoshiInputValue(GcSS_Hiroshima_Hyoshi, _HirosimaUtiwakeData.表紙TemplateProperty, TitleStr) = False Then
                    Dim result_Hyoshi As MessageBoxResult = MessageBox.Show(TitleStr & vbCrLf & "このまま出力しますか？" & vbCrLf & "　はい ⇒ 出力します。" & vbCrLf & "　いいえ⇒印刷画面に戻ります。", "確認", MessageBoxButton.YesNo)
                    If result_Hyoshi = MessageBoxResult.No Then
                        Return False
                    End If
                End If
            End If

            ' Columns 15 through 24 of GcSS_Hiroshima00 are checked in turn, and ExcelColNum keeps
            ' the index of the last one that passes, or 0 if none pass. For example, if columns 15
            ' and 17 pass, ExcelColNum is 3. The processing-point clear later starts at column 16
            ' + ExcelColNum.
            Const ExcelMotoColNum As Integer = 14
            Dim ExcelColNum As Integer = 0

            For index As Integer = 1 To 10
                If CheckHiroshmaUtiwakeInputValue(GcSS_Hiroshima00, ExcelMotoColNum + index) = True Then
                    ExcelColNum = index
                End If
            Next

            ' Excel runs hidden with screen updating off while the exported files are edited.
            excelApp = New Microsoft.Office.Interop.Excel.Application
            excelApp.ScreenUpdating = False
            excelApp.Visible = False

            Dim excelSaveSettings = New GrapeCity.Windows.SpreadGrid.ExcelSaveSettings()

            ' The default save format is read together with the version to choose which set of
            ' template paths to use.
            Dim defaultSaveFormat As Object = excelApp.DefaultSaveFormat

            'Office2007以降の場合
            If excelApp.Version >= 12 AndAlso defaultSaveFormat <> Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8 AndAlso defaultSaveFormat <> Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel9795 AndAlso defaultSaveFormat <> Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel5 Then
                ' Taken when Version is 12 or higher and the default format is none of the three
                ' older formats tested. The 工事費内訳書 path and save name then use .xlsx, while the
                ' grids are still exported as XLS.
                strExcelFile1 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "内訳書.xls")
                strExcelFile2 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "労務賃金調書.xls")
                strExcelFile_ShokaiSheet = IO.Path.Combine(_strTemplateExcelFileWorkPath, "表紙.xls")
                ' Entries from index 1 upward are registered under their テンプレート名 with an .xls
                ' path, and index 0 is skipped. A duplicate name makes Add throw, which the outer
                ' Catch reports. With one entry or none, the dictionary stays Nothing, and every
                ' later reference-file step is skipped.
                If Not _lstTemplateProperty Is Nothing AndAlso _lstTemplateProperty.Count > 1 Then
                    If Excel_SanshouList Is Nothing Then Excel_SanshouList = New Dictionary(Of String, String)
                    Excel_SanshouList.Clear()
                    For index_Properts As Integer = 1 To _lstTemplateProperty.Count - 1
                        Excel_SanshouList.Add(_lstTemplateProperty(index_Properts).テンプレート名, IO.Path.Combine(_strTemplateExcelFileWorkPath, _lstTemplateProperty(index_Properts).テンプレート名 & ".xls"))
                    Next
                End If

                strExcelFile03 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "工事費内訳書.xlsx")
                strSaveFileName = strFileName & _HirosimaUtiwakeData.Get項目名表示値("工事費内訳書.xlsx")
                excelSaveSettings.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.XLS

            Else
                ' Taken for older versions or older default formats. Every pass of this loop
                ' writes the same 誓約書 key, so the dictionary ends with one entry however many
                ' template properties there are.
                strExcelFile1 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "内訳書.xls")
                strExcelFile2 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "労務賃金調書.xls")
                strExcelFile_ShokaiSheet = IO.Path.Combine(_strTemplateExcelFileWorkPath, "表紙.xls")
                If Not _lstTemplateProperty Is Nothing AndAlso _lstTemplateProperty.Count > 1 Then
                    If Excel_SanshouList Is Nothing Then Excel_SanshouList = New Dictionary(Of String, String)
                    Excel_SanshouList.Clear()
                    For index_Properts As Integer = 1 To _lstTemplateProperty.Count - 1
                        Excel_SanshouList("誓約書") = IO.Path.Combine(_strTemplateExcelFileWorkPath, "誓約書.xls")
                    Next
                End If

                strExcelFile03 = IO.Path.Combine(_strTemplateExcelFileWorkPath, "工事費内訳書.xls")
                strSaveFileName = strFileName & _HirosimaUtiwakeData.Get項目名表示値("工事費内訳書.xls")
                excelSaveSettings.FileFormat = GrapeCity.Windows.SpreadGrid.ExcelFileFormat.XLS
            End If

            ' The save name is set again from the version alone and replaces the value chosen
            ' above. A version-12 Excel with an older default format therefore still gets the
            ' .xlsx name.
            If excelApp.Version >= 12 Then
                '保存名
                strSaveFileName = strFileName & _HirosimaUtiwakeData.Get項目名表示値("工事費内訳書.xlsx")
            Else
                '保存名
                strSaveFileName = strFileName & _HirosimaUtiwakeData.Get項目名表示値("工事費内訳書.xls")
            End If

            ' Old intermediate files are deleted first so that SaveExcel and the later Open calls
            ' work on files produced by this run.
            If IO.File.Exists(strExcelFile1) = True Then IO.File.Delete(strExcelFile1)
            If IO.File.Exists(strExcelFile2) = True Then IO.File.Delete(strExcelFile2)
            If IO.File.Exists(strExcelFile_ShokaiSheet) = True Then IO.File.Delete(strExcelFile_ShokaiSheet)
            If IO.File.Exists(strExcelFile03) = True Then IO.File.Delete(strExcelFile03)
            If Excel_SanshouList IsNot Nothing AndAlso Excel_SanshouList.Count > 0 Then
                For Each KVP_temp In Excel_SanshouList
                    If String.IsNullOrWhiteSpace(KVP_temp.Value) = False Then
                        If IO.File.Exists(KVP_temp.Value) = True Then IO.File.Delete(KVP_temp.Value) '同名があれば上書きではなく先に削除。ただしスプレッドは上書保存のメッセージが出てしまう。
                    End If
                Next
            End If
            ' The grids are switched to A1 references, no frozen panes and visible headers only
            ' while they are exported. The Finally puts back the on-screen layout even if a
            ' SaveExcel call throws.
            Try
            ' The A1 style is set before SaveExcel and undone to R1C1 in the Finally below.
            GcSS_Hiroshima00.ReferenceStyle = GrapeCity.Windows.SpreadGrid.ReferenceStyle.A1
            GcSS_Hiroshima00.FrozenColumnCount = 0
            GcSS_Hiroshima00.FrozenRowCount = 0
            GcSS_Hiroshima00.RowHeader.IsVisible = True
            GcSS_Hiroshima00.ColumnHeader.IsVisible = True

            GcSS_Hiroshima01.FrozenColumnCount = 0
            GcSS_Hiroshima01.FrozenRowCount = 0
            GcSS_Hiroshima01.RowHeader.IsVisible = True
            GcSS_Hiroshima01.ColumnHeader.IsVisible = True


            ' The 内訳書 and 労務賃金調書 files are written on every run that gets this far; the cover and
            ' reference files are written only when WaterMarkVisibility is True.
            GcSS_Hiroshima00.SaveExcel(strExcelFile1, excelSaveSettings)

            GcSS_Hiroshima01.SaveExcel(strExcelFile2, excelSaveSettings)
            ' A hidden cover in the data wins. Otherwise the grid's own Visibility decides.
            If _HirosimaUtiwakeData.HyoshiVisibility <> Visibility.Visible Then
                WaterMarkVisibility = False
            Else
                If GcSS_Hiroshima_Hyoshi.Visibility = Visibility.Visible Then
                    WaterMarkVisibility = True
                Else
                    WaterMarkVisibility = False
                End If
            End If

            If WaterMarkVisibility = True Then
                ' Called here with False and again with True in the Finally, so the cover
                ' input-item state is changed only for the export and set back afterwards.
                HirosimaUtiwake_表紙入力項目WaterMarkSet(_HirosimaUtiwakeData.Is出力氏名, _HirosimaUtiwakeData.表紙TemplateProperty, False)
                GcSS_Hiroshima_Hyoshi.RowHeader.IsVisible = True
                GcSS_Hiroshima_Hyoshi.ColumnHeader.IsVisible = True
                ' Headers are made visible for the export, but the print settings hide gridlines
                ' and both headers so that they are not printed from the saved file.
                With GcSS_Hiroshima_Hyoshi.PrintSettings
                    .ShowGridline = False
                    .PrintColumnHeader = PrintHeader.Hide
                    .PrintRowHeader = PrintHeader.Hide
                End With
                GcSS_Hiroshima_Hyoshi.SaveExcel(strExcelFile_ShokaiSheet, excelSaveSettings)
                GcSS_Hiroshima_Hyoshi.RowHeader.IsVisible = False
                GcSS_Hiroshima_Hyoshi.ColumnHeader.IsVisible = False

                '別複票印刷用Excel----------------
                If Excel_SanshouList IsNot Nothing AndAlso Excel_SanshouList.Count > 0 Then
                    ' Only the 誓約書 key produces a file here, exported from GcSS_Hiroshima_Seiyaku
                    ' to the path stored for that key; any other key is passed over.
                    For Each kvpshouSan_temp In Excel_SanshouList
                        Select Case kvpshouSan_temp.Key
                            Case "誓約書"
                                'Seiyaku-誓約書
                                GcSS_Hiroshima_Seiyaku.RowHeader.IsVisible = True
                                GcSS_Hiroshima_Seiyaku.ColumnHeader.IsVisible = True
                                With GcSS_Hiroshima_Seiyaku.PrintSettings
                                    .ShowGridline = False
                                    .PrintColumnHeader = PrintHeader.Hide
                                    .PrintRowHeader = PrintHeader.Hide
                                End With
                                GcSS_Hiroshima_Seiyaku.SaveExcel(kvpshouSan_temp.Value, excelSaveSettings)
                                GcSS_Hiroshima_Seiyaku.RowHeader.IsVisible = False
                                GcSS_Hiroshima_Seiyaku.ColumnHeader.IsVisible = False
                            Case Else
                        End Select
                    Next
                End If

                '-----------------------------------------------------
            End If

            Finally
            ' Runs whether or not the exports succeeded, returning the cover items, reference
            ' style, header lock, frozen panes and header visibility to their on-screen state.
            HirosimaUtiwake_表紙入力項目WaterMarkSet(_HirosimaUtiwakeData.Is出力氏名, _HirosimaUtiwakeData.表紙TemplateProperty, True)
            GcSS_Hiroshima00.ReferenceStyle = GrapeCity.Windows.SpreadGrid.ReferenceStyle.R1C1

            _HirosimaUtiwakeData.Set内訳書_HeaderLock(GcSS_Hiroshima00, RibbonCheckBox_HiroshimaUtiwake_HeaderLock.IsChecked)

            ' The 労務賃金調書 grid is refrozen at _intCol労務入力開始列 columns and 7 rows for editing.
            GcSS_Hiroshima01.FrozenColumnCount = _intCol労務入力開始列
            GcSS_Hiroshima01.FrozenRowCount = 7
            GcSS_Hiroshima01.RowHeader.IsVisible = False
            GcSS_Hiroshima01.ColumnHeader.IsVisible = False

            If Global_Variable.Program_Mode = 1 Then
                GcSS_Hiroshima00.ColumnHeader.IsVisible = False '通期試験
            Else
                GcSS_Hiroshima00.ColumnHeader.IsVisible = False
            End If
            GcSS_Hiroshima00.RowHeader.IsVisible = False
            End Try

            '内訳書と工事費内訳書の差分を詰める（工事費内訳書を利用）----------------------------
            Dim sheets01 As Object
            Dim sheet01 As Object
            Dim sheets02 As Object
            Dim sheet02 As Object
            Dim _strMapAddress As String = ""
            Dim _MapMiniColNum As Integer = 0
            Dim _MapMiniRowNum As Integer = 0
            Dim _MapMaxColNum As Integer = 0
            Dim _MapMaxRowNum As Integer = 0
            ' _flgRoumu is not changed below, so it selects the branches that keep the 労務賃金調書 on
            ' its own sheet.
            Dim _flgRoumu As Boolean = True
            Dim _flgHyoutei As Boolean
            ' _flgHyoutei is True when 下請負表示列数 is 0. In that case the 労務賃金調書 sheet is not reshaped
            ' here and is left out of the page list.
            If _HirosimaUtiwakeData.下請負表示列数 = 0 Then
                _flgHyoutei = True
            Else
                _flgHyoutei = False
            End If
            ' Each interop object taken from Excel below is handed to _Mershal.ReleaseComObject
            ' once it has been used.
            Dim _Mershal As New SkClasses.Common.Runtime.Mershal

            ' Any failure from here on is logged and returns False. The Finally still closes every
            ' opened workbook without saving and quits Excel.
            Try
                _Workbooks = excelApp.Workbooks

                ' Each workbook is opened from the file just exported, its sheet is taken by the
                ' name Sheet1, and that sheet is unprotected so that the formatting calls below
                ' are allowed.
                wb01 = _Workbooks.Open(strExcelFile1)
                sheets01 = wb01.Worksheets
                sheet01 = sheets01("Sheet1")
                sheet01.Unprotect()

                wb02 = _Workbooks.Open(strExcelFile2)
                sheets02 = wb02.Worksheets
                sheet02 = sheets02("Sheet1")
                sheet02.Unprotect()

                ' The cover workbook is opened only when it was exported; its first sheet is
                ' renamed to the display value, and the workbook is unprotected.
                If WaterMarkVisibility = True Then
                    wb04 = _Workbooks.Open(strExcelFile_ShokaiSheet)
                    sheets04 = wb04.WorkSheets
                    sheet04 = sheets04(1)
                    sheet04.Name = _HirosimaUtiwakeData.Get項目名表示値("Sheet：表紙")
                    wb04.Unprotect()

                End If

                '必要列数を取得する
                _MapMiniColNum = GcSS_Hiroshima01.ColumnCount
                _MapMiniRowNum = GcSS_Hiroshima01.RowCount
                _MapMaxColNum = GcSS_Hiroshima00.ColumnCount
                _MapMaxRowNum = GcSS_Hiroshima00.RowCount
                ' _MapMaxRowNum is shortened by the footer rows. With 技術提案列Visible it loses
                ' footer-1 rows. From 書式年版 202309 with footers, 土木災害簡略版 loses footer+1 rows and
                ' the other types lose footer-1 rows. For example, with 100 rows and 3 footer rows
                ' the result is 98, or 96 for 簡略版.
                If _HirosimaUtiwakeData.技術提案列Visible = True Then
                    _MapMaxRowNum = GcSS_Hiroshima00.RowCount - (_HirosimaUtiwakeData.GetFooterRowCount - 1)
                ElseIf _HirosimaUtiwakeData.書式年版 >= 202309 AndAlso _HirosimaUtiwakeData.GetFooterRowCount > 0 Then
                    If _HirosimaUtiwakeData.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                        _MapMaxRowNum = GcSS_Hiroshima00.RowCount - (_HirosimaUtiwakeData.GetFooterRowCount + 1)
                    Else

                        _MapMaxRowNum = GcSS_Hiroshima00.RowCount - (_HirosimaUtiwakeData.GetFooterRowCount - 1)
                    End If
                End If

                _strMapAddress = "A:B"
                strCellName = ""

                '労務賃金調書 列削除---------------------------------------------------------
                Dim tmpLoDeleteStart As Integer
                Dim tmpLoDeleteEnd As Integer
                ' tmpLoDeleteEnd is the last 労務 row to receive borders: the count of T114労務費 rows
                ' with L000_設計書No under 10000 plus 7, but at least 60. For example, 50 rows give
                ' 60 and 58 rows give 65.
                Dim tmpL = From a In _HirosimaUtiwakeData.T114労務費 Where a.L000_設計書No < 10000

                tmpLoDeleteStart = tmpL.Count
                If tmpLoDeleteStart + 6 + 1 > 60 Then
                    tmpLoDeleteEnd = tmpLoDeleteStart + 6 + 1
                Else
                    tmpLoDeleteEnd = 60
                End If

                Dim objtmpColumns1 As Object
                ' Columns C:D of the 労務 sheet are deleted with a left shift after the rename.
                ' Column addresses used later on sheet02 refer to this narrower sheet.
                If _flgHyoutei = False Then
                    If _flgRoumu = True Then
                        sheet02.Name = _HirosimaUtiwakeData.Get項目名表示値("Sheet：労務賃金調書")
                        _strMapAddress = "C:D"
                        objtmpColumns1 = CType(sheet02, Microsoft.Office.Interop.Excel.Worksheet).Columns(_strMapAddress)
                        objtmpColumns1.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDeleteShiftDirection.xlShiftToLeft)
                        _Mershal.ReleaseComObject(objtmpColumns1)
                    Else
                        objtmpColumns1 = sheet02.Range(_strMapAddress)
                        rng = sheet01.Range(strCellName)
                        objtmpColumns1.Copy(Destination:=rng)
                        _Mershal.ReleaseComObject(objtmpColumns1)
                        _Mershal.ReleaseComObject(rng)
                        _strMapAddress = common.ExcelColNotoChr(_intCol労務入力開始列 + 1) & ":" & common.ExcelColNotoChr(_MapMiniColNum)
                        strCellName = common.ExcelColNotoChr(_MapMaxColNum + 3) & "1"
                        objtmpColumns1 = sheet02.Range(_strMapAddress)
                        rng = sheet01.Range(strCellName)
                        objtmpColumns1.Copy(Destination:=rng)
                        _Mershal.ReleaseComObject(objtmpColumns1)
                        _Mershal.ReleaseComObject(rng)
                    End If

                End If

                '帳票種類別 線の設定
                Dim rngBorders As Microsoft.Office.Interop.Excel.Borders
                Dim rngBorder As Microsoft.Office.Interop.Excel.Border
                Dim intWeight As Integer
                Dim intWeightTop As Integer

                ' For the 福山市 types, the B:G detail block and the G cells of the last three rows
                ' are unmerged before borders are redrawn. Their detail rows start at WM_PAINT
                ' plus the offset instead of 13 plus the offset.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "B" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 3).ToString
                        rng = sheet01.Range(strCellName)
                        rng.UnMerge()
                        _Mershal.ReleaseComObject(rng)
                        strCellName = "G" & (_MapMaxRowNum - 2).ToString & ":G" & _MapMaxRowNum.ToString
                        rng = sheet01.Range(strCellName)
                        rng.UnMerge()
                        _Mershal.ReleaseComObject(rng)
                End Select

                ' Border weights are read from the template's first detail cell in column B. The
                ' left edge weight becomes the outline weight and the top edge weight becomes the
                ' inner-line weight.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        rng = sheet01.Range("B" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString)
                    Case Else
                        rng = sheet01.Range("B" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString)
                End Select
                rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                intWeight = rngBorder.Weight
                _Mershal.ReleaseComObject(rngBorder)
                rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
                intWeightTop = rngBorder.Weight
                _Mershal.ReleaseComObject(rngBorder)
                _Mershal.ReleaseComObject(rng)

                ' The B:G block receives all borders at the inner weight, and its inside verticals
                ' are then removed, so B:G prints as a single band of rows. The end row is
                ' _MapMaxRowNum for 簡略版, -3 for 福山市 and -1 for the others.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        strCellName = "B" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & _MapMaxRowNum.ToString
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "B" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 3).ToString
                    Case Else
                        strCellName = "B" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 1).ToString
                End Select

                rng = sheet01.Range(strCellName)
                rngBorders = rng.Borders
                rngBorders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                rngBorders.Weight = intWeightTop
                rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                _Mershal.ReleaseComObject(rngBorder)
                _Mershal.ReleaseComObject(rngBorders)
                _Mershal.ReleaseComObject(rng)

                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道
                        If _HirosimaUtiwakeData.FukuyamaVersion < 20201001 Then

                            strCellName = "G" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 3).ToString
                            rng = sheet01.Range(strCellName)
                            rngBorders = rng.Borders
                            rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                            rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDot
                            _Mershal.ReleaseComObject(rngBorder)
                            _Mershal.ReleaseComObject(rngBorders)
                            _Mershal.ReleaseComObject(rng)
                        Else
                            strCellName = "F" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":F" & (_MapMaxRowNum - 3).ToString
                            rng = sheet01.Range(strCellName)
                            rngBorders = rng.Borders
                            rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                            rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                            _Mershal.ReleaseComObject(rngBorder)
                            _Mershal.ReleaseComObject(rngBorders)
                            _Mershal.ReleaseComObject(rng)

                            strCellName = "G" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 3).ToString
                            rng = sheet01.Range(strCellName)
                            rngBorders = rng.Borders
                            rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                            rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                            _Mershal.ReleaseComObject(rngBorder)
                            _Mershal.ReleaseComObject(rngBorders)
                            _Mershal.ReleaseComObject(rng)

                        End If

                        strCellName = "H" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":I" & (_MapMaxRowNum - 3).ToString
                    Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "G" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":G" & (_MapMaxRowNum - 3).ToString
                        rng = sheet01.Range(strCellName)
                        rngBorders = rng.Borders
                        rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                        rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDot
                        _Mershal.ReleaseComObject(rngBorder)
                        _Mershal.ReleaseComObject(rngBorders)
                        _Mershal.ReleaseComObject(rng)

                        strCellName = "H" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":I" & (_MapMaxRowNum - 3).ToString
                    Case 広島県内訳書種類.土木災害簡略版

                        strCellName = "H" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":I" & _MapMaxRowNum.ToString


                    Case Else
                        strCellName = "H" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":I" & (_MapMaxRowNum - 1).ToString

                End Select


                rng = sheet01.Range(strCellName)
                rngBorders = rng.Borders
                rngBorders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                rngBorders.Weight = intWeightTop
                rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                _Mershal.ReleaseComObject(rngBorder)
                _Mershal.ReleaseComObject(rngBorders)
                _Mershal.ReleaseComObject(rng)

                ' The J:M block (H:M for 福山市) keeps every border, including the inside verticals,
                ' at the inner weight.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        strCellName = "J" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & _MapMaxRowNum.ToString
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "H" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & (_MapMaxRowNum - 3).ToString
                    Case Else
                        strCellName = "J" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & (_MapMaxRowNum - 1).ToString
                End Select

                rng = sheet01.Range(strCellName)
                rngBorders = rng.Borders
                rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
                rngBorders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                rngBorders.Weight = intWeightTop
                _Mershal.ReleaseComObject(rngBorder)
                _Mershal.ReleaseComObject(rngBorders)
                _Mershal.ReleaseComObject(rng)

                ' The outline runs to column M when 技術提案列Visible is set and to L otherwise,
                ' because column M is deleted later when it is hidden. The block starts one row
                ' above the detail rows, except for 福山市, whose end row also subtracts the footer
                ' rows.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        If _HirosimaUtiwakeData.技術提案列Visible = True Then
                            strCellName = "B" & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & _MapMaxRowNum.ToString
                        Else
                            strCellName = "B" & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":L" & _MapMaxRowNum.ToString
                        End If
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        If _HirosimaUtiwakeData.技術提案列Visible = True Then
                            strCellName = "B" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & (_MapMaxRowNum - 3 - _HirosimaUtiwakeData.GetFooterRowCount).ToString
                        Else
                            strCellName = "B" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":L" & (_MapMaxRowNum - 3 - _HirosimaUtiwakeData.GetFooterRowCount).ToString
                        End If
                    Case Else
                        If _HirosimaUtiwakeData.技術提案列Visible = True Then
                            strCellName = "B" & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & (_MapMaxRowNum - 1).ToString
                        Else
                            strCellName = "B" & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":L" & (_MapMaxRowNum - 1).ToString
                        End If
                End Select
                rng = sheet01.Range(strCellName)
                rng.BorderAround(LineStyle:=Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Weight:=intWeight)
                _Mershal.ReleaseComObject(rng)


                ' The weight is read again from the first detail cell in column O and used for the
                ' grid from O to the column before last. 福山市 also gets an up diagonal in O on the
                ' row after its first detail row.
                rng = sheet01.Range("O" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString)
                rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                intWeight = rngBorder.Weight
                _Mershal.ReleaseComObject(rngBorder)
                _Mershal.ReleaseComObject(rng)
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        strCellName = "O" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum - 1) & _MapMaxRowNum.ToString
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        rng = sheet01.Range("O" & (14 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString)
                        rngBorders = rng.Borders
                        rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp)
                        rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                        rngBorder.Weight = intWeight
                        _Mershal.ReleaseComObject(rngBorder)
                        _Mershal.ReleaseComObject(rngBorders)
                        _Mershal.ReleaseComObject(rng)
                        strCellName = "O" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum - 1) & (_MapMaxRowNum - 3).ToString
                    Case Else
                        strCellName = "O" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum - 1) & (_MapMaxRowNum - 1).ToString
                End Select


                rng = sheet01.Range(strCellName)
                rngBorders = rng.Borders
                rngBorders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                rngBorders.Weight = intWeight
                _Mershal.ReleaseComObject(rngBorders)
                _Mershal.ReleaseComObject(rng)

                ' Only the 福山市 types set WorkRowCount, as _MapMaxRowNum minus 17. It feeds the
                ' page arithmetic further down, which the other types skip.
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        point_startrowNo = WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset()
                        WorkRowCount = _MapMaxRowNum - 14 - 3
                    Case Else
                        point_startrowNo = 13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset()
                End Select

                Dim objCell As Object
                Dim CelNaiyou As String = ""
                Dim TargetColorInterior As Object
                Dim iRow As Integer

                '処理点クリア
                objCell = sheet01.Cells
                ' Rows are visited from the bottom up, so deleting a row does not move rows that
                ' are still to be visited. For example, with rows 13 to 20 where row 18 reads
                ' FALSE, deleting 18 moves only 19 and 20, which have already been handled.
                Try

                    For iRow = _MapMaxRowNum - 1 To point_startrowNo Step -1

                        objRange = objCell(iRow, 1)

                        ' Column A carries the flag text. A row reading FALSE or False is deleted
                        ' and counted; in any other row the flag cell is only emptied.
                        CelNaiyou = objRange.Value
                        If CelNaiyou = "FALSE" OrElse CelNaiyou = "False" Then
                            _Mershal.ReleaseComObject(objRange)
                            objrow = sheet01.Rows
                            objRange = objrow(iRow)
                            objRange.Delete()
                            _Mershal.ReleaseComObject(objRange)
                            _Mershal.ReleaseComObject(objrow)
                            DeleteCount = DeleteCount + 1
                        Else

                            objRange.Value = ""
                            _Mershal.ReleaseComObject(objRange)

                            ' In a kept row, the font colour of column L is read. If it equals
                            ' 16777215, the cells from L to the column before last in that row are
                            ' emptied.
                            objRange = objCell(iRow, 12)
                            TargetColorInterior = objRange.Font
                            Dim objFontColor As Long = TargetColorInterior.Color
                            _Mershal.ReleaseComObject(TargetColorInterior)
                            _Mershal.ReleaseComObject(objRange)
                            If objFontColor = 16777215 Then
                                For iCol1 As Integer = 12 To _MapMaxColNum - 1
                                    objRange = objCell(iRow, iCol1)
                                    objRange.Value = ""
                                    _Mershal.ReleaseComObject(objRange)
                                Next
                            End If
                        End If

                    Next
                    ' After the loop, the column A cell just above the detail block is unmerged
                    ' and cleared: row 12 plus the offset for 福山市, row 11 plus the offset for the
                    ' others.
                    Select Case _HirosimaUtiwakeData.帳票種類
                        Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                            objRange = objCell(12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset(), 1)
                        Case Else
                            objRange = objCell(11 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset(), 1)
                    End Select
                    objRange.UnMerge()
                    objRange.Clear()
                    _Mershal.ReleaseComObject(objRange)
                    _Mershal.ReleaseComObject(objCell)

                Catch ex As Exception
                    ' The exception is rethrown so that the enclosing Catch logs it and returns
                    ' False.
                    Throw
                Finally
                    _Mershal.ReleaseComObject(objRange)
                    _Mershal.ReleaseComObject(objrow)
                    _Mershal.ReleaseComObject(objCell)

                End Try

                Dim iCol As Integer
                ' The 労務 sheet gets a solid grid from row 8 to tmpLoDeleteEnd, starting at column
                ' A for 福山市 and B for the others, with the weight read from that first row-8 cell.
                ' Every second column from 4 up to _MapMiniColNum-3 gets a dotted left edge. For
                ' example, with 13 columns these are 4, 6, 8 and 10.
                If _flgHyoutei = False Then
                    If _flgRoumu = True Then
                        Select Case _HirosimaUtiwakeData.帳票種類
                            Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                                rng = sheet02.Range("A8")
                            Case Else
                                rng = sheet02.Range("B8")
                        End Select


                        rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                        intWeight = rngBorder.Weight
                        _Mershal.ReleaseComObject(rngBorder)
                        _Mershal.ReleaseComObject(rng)

                        Select Case _HirosimaUtiwakeData.帳票種類
                            Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                                strCellName = "A8:" & common.ExcelColNotoChr(_MapMiniColNum - 3) & tmpLoDeleteEnd.ToString
                            Case Else
                                strCellName = "B8:" & common.ExcelColNotoChr(_MapMiniColNum - 3) & tmpLoDeleteEnd.ToString
                        End Select


                        rng = sheet02.Range(strCellName)
                        rngBorders = rng.Borders
                        rngBorders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                        rngBorders.Weight = intWeight
                        _Mershal.ReleaseComObject(rngBorder)
                        _Mershal.ReleaseComObject(rngBorders)
                        _Mershal.ReleaseComObject(rng)

                        For iCol = 4 To _MapMiniColNum - 3 Step 2
                            strCellName = common.ExcelColNotoChr(iCol) & "8:" & common.ExcelColNotoChr(iCol) & tmpLoDeleteEnd.ToString
                            rng = sheet02.Range(strCellName)
                            rngBorder = rng.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                            rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlDot
                            rngBorder.Weight = intWeight
                            _Mershal.ReleaseComObject(rngBorder)
                            _Mershal.ReleaseComObject(rng)
                        Next
                    End If
                End If


                '帳票種類別 罫線の色をなくす（労務賃金調書）
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        ' For 福山市, the vertical line between columns A and B of the 労務 rows is
                        ' removed.
                        strCellName = "A8:B" & tmpLoDeleteEnd.ToString
                        rng = sheet02.Range(strCellName)
                        rngBorders = rng.Borders
                        rngBorder = rngBorders.Item(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                        rngBorder.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
                        _Mershal.ReleaseComObject(rngBorder)
                        _Mershal.ReleaseComObject(rngBorders)
                        _Mershal.ReleaseComObject(rng)
                End Select

                '帳票種類別 罫線の色をなくす（内訳明細）
                Select Case _HirosimaUtiwakeData.帳票種類
                    ' The interior colour of the detail area is set to ColorIndex 0 in two ranges,
                    ' A:M and N through _MapMaxColNum+1, and then likewise on the 労務 sheet from
                    ' C8.
                    Case 広島県内訳書種類.土木災害簡略版
                        strCellName = "A" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & _MapMaxRowNum.ToString
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "A" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & _MapMaxRowNum.ToString
                    Case Else
                        strCellName = "A" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":M" & _MapMaxRowNum.ToString
                End Select

                rng = sheet01.Range(strCellName)
                rng.Interior.ColorIndex = 0
                _Mershal.ReleaseComObject(rng)

                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        strCellName = "N" & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & _MapMaxRowNum.ToString
                    Case Else
                        strCellName = "N" & (13 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & _MapMaxRowNum.ToString
                End Select


                rng = sheet01.Range(strCellName)
                rng.Interior.ColorIndex = 0
                _Mershal.ReleaseComObject(rng)

                If _flgHyoutei = False Then
                    If _flgRoumu = True Then
                        strCellName = "C8:" & common.ExcelColNotoChr(_MapMiniColNum - 2) & _MapMiniRowNum.ToString
                        rng = sheet02.Range(strCellName)
                        rng.Interior.ColorIndex = 0
                        _Mershal.ReleaseComObject(rng)
                    Else
                        strCellName = common.ExcelColNotoChr(_MapMaxColNum + 3) & "8:" & common.ExcelColNotoChr(_MapMaxColNum + _MapMiniColNum + 1) & _MapMiniRowNum.ToString
                        rng = sheet01.Range(strCellName)
                        rng.Interior.ColorIndex = 0
                        _Mershal.ReleaseComObject(rng)
                    End If
                End If

                ' On the cover, the fill is reset over the grid's extent. Coordinates for 出力会社名,
                ' 出力住所 and 出力氏名 are read as X for column and Y for row. For example, (3,5) is row
                ' 5, column 3. Cells outside the grid are skipped, and the rest get ShrinkToFit.
                If WaterMarkVisibility = True Then
                    If sheet04 IsNot Nothing Then
                        strCellName = "A1:" & common.ExcelColNotoChr(GcSS_Hiroshima_Hyoshi.ColumnCount) & GcSS_Hiroshima_Hyoshi.RowCount.ToString
                        rng = sheet04.Range(strCellName)
                        rng.Interior.ColorIndex = 0
                        _Mershal.ReleaseComObject(rng)

                        Dim dicPs As Dictionary(Of String, System.Windows.Point) = _HirosimaUtiwakeData.Get表紙出力項目座標(_HirosimaUtiwakeData.表紙TemplateProperty)
                        For Each tString In dicPs
                            Select Case tString.Key
                                Case "出力会社名", "出力住所", "出力氏名"

                                    Dim intPsX As Integer = CInt(tString.Value.X)
                                    Dim intPsY As Integer = CInt(tString.Value.Y)
                                    If intPsX >= 1 AndAlso intPsX <= GcSS_Hiroshima_Hyoshi.ColumnCount AndAlso intPsY >= 1 AndAlso intPsY <= GcSS_Hiroshima_Hyoshi.RowCount Then
                                        rng = sheet04.Cells(RowIndex:=intPsY, ColumnIndex:=intPsX)
                                        rng.ShrinkToFit = True
                                        _Mershal.ReleaseComObject(rng)

                                    End If

                            End Select


                        Next
                        dicPs.Clear()
                        dicPs = Nothing

                    End If

                End If
                ' Processing-point columns are cleared from column 16 + ExcelColNum through
                ' _MapMaxColNum+1. The rows run from the header row (WM_PAINT plus the offset for
                ' 福山市) down to _MapMaxRowNum less the deleted rows, and one row less for the
                ' general types. For example, ExcelColNum 2 starts the clear at column 18.
                PageCount_NaiyakuATai = 0

                '帳票種類別処理点外し
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.土木災害簡略版
                        PageCount_NaiyakuATai = 0
                        strCellName = common.ExcelColNotoChr(16 + ExcelColNum) & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & (_MapMaxRowNum - PageCount_NaiyakuATai - DeleteCount).ToString
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        PageCount_NaiyakuATai = 0
                        strCellName = common.ExcelColNotoChr(16 + ExcelColNum) & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & (_MapMaxRowNum - PageCount_NaiyakuATai - DeleteCount).ToString
                    Case Else
                        PageCount_NaiyakuATai = 1 + DeleteCount
                        strCellName = common.ExcelColNotoChr(16 + ExcelColNum) & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & (_MapMaxRowNum - PageCount_NaiyakuATai).ToString
                End Select

                rng = sheet01.Range(strCellName)
                rng.ClearContents()
                _Mershal.ReleaseComObject(rng)

                ' When no column passed the check, a second clear starts at column 16 from
                ' WM_PAINT plus the offset, for all types.
                If ExcelColNum = 0 Then
                    Select Case _HirosimaUtiwakeData.帳票種類
                        Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                            strCellName = common.ExcelColNotoChr(16) & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & (_MapMaxRowNum - DeleteCount).ToString
                        Case Else
                            strCellName = common.ExcelColNotoChr(16) & (WM_PAINT + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString & ":" & common.ExcelColNotoChr(_MapMaxColNum + 1) & (_MapMaxRowNum - DeleteCount - 1).ToString

                    End Select


                    rng = sheet01.Range(strCellName)
                    rng.ClearContents()
                    _Mershal.ReleaseComObject(rng)

                End If
                '----------------------------------------------------------------------
                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                    Case Else

                        ' For the types other than 福山市, text wrapping is turned on for F7:G7 in
                        ' the simplified 内訳鑑 layout, or for F7:G8 and F9:G10 otherwise.
                        If _HirosimaUtiwakeData.内訳鑑出力項目簡略 = True Then
                            rng = sheet01.Range("F7:G7")
                        Else
                            rng = sheet01.Range("F7:G8")
                        End If
                        rng.WrapText = True
                        _Mershal.ReleaseComObject(rng)

                        If _HirosimaUtiwakeData.内訳鑑出力項目簡略 = False Then
                            rng = sheet01.Range("F9:G10")
                            rng.WrapText = True
                            _Mershal.ReleaseComObject(rng)
                        End If
                End Select


                '帳票種類別処理点外し
                Dim iLoop As Integer = 0
                Dim iLoopht As Integer = 0
                Dim iLoopV As Integer = 0

                Select Case _HirosimaUtiwakeData.帳票種類
                    Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        ' 福山市 pagination: pages = ceil((WorkRowCount - DeleteCount) / 45), and
                        ' padding = pages × 45 minus the remaining rows. For example, 95 remaining
                        ' rows give 3 pages and 40 padding rows, while 90 rows give 2 pages and no
                        ' padding. iLoopht is the last detail row, 14 plus the remaining rows.
                        NaiyakuATai_Max = CInt(Math.Ceiling((WorkRowCount - DeleteCount) / Gyousu))
                        NaiyakuATai = NaiyakuATai_Max * Gyousu - (WorkRowCount - DeleteCount)

                        iLoopht = WorkRowCount - DeleteCount + 14

                        iLoopV = -4121
                        ' The padding rows are inserted below the last detail row, receive that
                        ' row's format by copy, and are then emptied, so the last page prints
                        ' blank lined rows.
                        If NaiyakuATai > 0 Then

                            objNaiyou = sheet01.Range(String.Format("{0}:{1}", iLoopht + 1, iLoopht + 1 + NaiyakuATai - 1))
                            objNaiyou.Insert(Shift:=iLoopV)
                            _Mershal.ReleaseComObject(objNaiyou)

                            objRows = sheet01.Rows
                            objNaiyou = objRows(iLoopht)

                            rng = sheet01.Range(String.Format("{0}:{1}", iLoopht + 1, iLoopht + 1 + NaiyakuATai - 1))
                            objNaiyou.Copy(Destination:=rng)
                            _Mershal.ReleaseComObject(objNaiyou)
                            _Mershal.ReleaseComObject(rng)
                            _Mershal.ReleaseComObject(objRows)
                            rng = sheet01.Range(String.Format("{0}:{1}", iLoopht + 1, iLoopht + 1 + NaiyakuATai - 1))
                            rng.ClearContents()
                            _Mershal.ReleaseComObject(rng)
                        End If
                        ' For page j ≥ 2, 17 rows are inserted at 62(j-1)-2, and rows 1:14 are
                        ' copied into the last 14 of them. For example, with j=2, rows 60:76 are
                        ' inserted and the header goes to 63:76.
                        If NaiyakuATai_Max > 1 Then
                            For j As Integer = 2 To NaiyakuATai_Max
                                iLoop = (14 + Gyousu + 3) * (j - 1) - 3
                                objNaiyou = sheet01.Range(String.Format("{0}:{1}", iLoop + 1, iLoop + 14 + 3))
                                objNaiyou.Insert(Shift:=iLoopV)
                                _Mershal.ReleaseComObject(objNaiyou)
                                '新しい空欄行に元の行をコピー＆ペーストする
                                objNaiyou = sheet01.Range(String.Format("{0}:{1}", 1, 14))
                                objRows = sheet01.Rows
                                rng = objRows(iLoop + 1 + 3)
                                objNaiyou.Copy(Destination:=rng)
                                _Mershal.ReleaseComObject(objNaiyou)
                                _Mershal.ReleaseComObject(rng)
                                _Mershal.ReleaseComObject(objRows)

                                ' The three rows at 14 + 45 × pages + 17(j-1) + 1 are copied into
                                ' the first three inserted rows, and a page break is added before
                                ' row 62(j-1)+1. For j=2 and 3 pages, rows 167:169 go to 60:62 and
                                ' the break falls at row 63.
                                iLoop = 14 + Gyousu * NaiyakuATai_Max + 17 * (j - 1)
                                objNaiyou = sheet01.Range(String.Format("{0}:{1}", iLoop + 1, iLoop + 3))
                                objRows = sheet01.Rows
                                iLoop = (14 + Gyousu + 3) * (j - 1) - 3
                                rng = objRows(iLoop + 1)
                                objNaiyou.Copy(Destination:=rng)
                                _Mershal.ReleaseComObject(objNaiyou)
                                _Mershal.ReleaseComObject(rng)
                                _Mershal.ReleaseComObject(objRows)
                                objRows = sheet01.Rows
                                iLoop = (14 + Gyousu + 3) * (j - 1)
                                objNaiyou = objRows(iLoop + 1)
                                Dim pgbreak As Microsoft.Office.Interop.Excel.HPageBreaks = sheet01.HPageBreaks
                                pgbreak.Add(objNaiyou)
                                _Mershal.ReleaseComObject(objNaiyou)
                                _Mershal.ReleaseComObject(pgbreak)
                                _Mershal.ReleaseComObject(objRows)
                            Next
                        End If
                    Case Else
                End Select

                ' Column M is deleted only now, after every range above was built with M in place;
                ' this shifts the columns to its right one place left.
                If _HirosimaUtiwakeData.技術提案列Visible = False Then
                    objrow = sheet01.Columns
                    objRange = objrow(13)
                    objRange.Delete()
                    _Mershal.ReleaseComObject(objRange)
                    _Mershal.ReleaseComObject(objrow)
                End If

                ' For the non-福山市 types, columns A:K and rows 2 through 12 plus the offset repeat
                ' on each page. Every sheet set up here gets zoom 55, a 0.8 cm right margin, A4
                ' paper and portrait orientation.
                Dim pageobject As Object = sheet01.PageSetUp
                With pageobject
                    Select Case _HirosimaUtiwakeData.帳票種類
                        Case 広島県内訳書種類.福山市水道, 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市下水
                        Case Else
                            If _HirosimaUtiwakeData.技術提案列Visible = True Then
                                .PrintTitleColumns = "$A:$K"
                            Else
                                .PrintTitleColumns = "$A:$K"
                            End If
                            .PrintTitleRows = "$2:$" & (12 + _HirosimaUtiwakeData.Get内訳明細開始RowOffset).ToString


                    End Select

                    .Zoom = 55
                    .RightMargin = excelApp.CentimetersToPoints(0.8)
                    .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                    .Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
                End With
                _Mershal.ReleaseComObject(pageobject)
                If _WorkSheet02 IsNot Nothing Then
                    pageobject = _WorkSheet02.PageSetUp
                    With pageobject
                        .PrintTitleColumns = "$A:$B"
                        .Zoom = 55
                        .RightMargin = excelApp.CentimetersToPoints(0.8)
                        .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                        .Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
                    End With
                    _Mershal.ReleaseComObject(pageobject)
                End If

                ' The 労務 sheet repeats columns A:B and uses the same print settings.
                pageobject = sheet02.PageSetUp
                With pageobject
                    .PrintTitleColumns = "$A:$B"
                    .Zoom = 55
                    .RightMargin = excelApp.CentimetersToPoints(0.8)
                    .PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperA4
                    .Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
                End With
                _Mershal.ReleaseComObject(pageobject)

                ' sheet01 is renamed only after all the work above, which went through the sheet
                ' object rather than its name.
                sheet01.Name = _HirosimaUtiwakeData.Get項目名表示値("Sheet：工事費内訳書")

                '別複票印刷用Excel----------------
                If WaterMarkVisibility = True AndAlso Excel_SanshouList IsNot Nothing AndAlso Excel_SanshouList.Count > 0 Then
                    ' Each reference file is opened, its first sheet renamed from the key, and the
                    ' workbook unprotected. For 誓約書, the fill is reset and the three output fields
                    ' get ShrinkToFit using the coordinates of _lstTemplateProperty(1). The file
                    ' is then saved and closed, so it is complete on disk before it is listed.
                    For Each kvpshouSan_temp In Excel_SanshouList

                        wbSanshou01 = _Workbooks.Open(kvpshouSan_temp.Value)

                        ShtPages_Sanshou = wbSanshou01.WorkSheets
                        wsSanshou1 = ShtPages_Sanshou(1)
                        wsSanshou1.Name = _HirosimaUtiwakeData.Get項目名表示値("Sheet：" & kvpshouSan_temp.Key)

                        wbSanshou01.Unprotect()

                        Select Case kvpshouSan_temp.Key
                            Case "誓約書"

                                strCellName = "A1:" & common.ExcelColNotoChr(GcSS_Hiroshima_Seiyaku.ColumnCount) & GcSS_Hiroshima_Seiyaku.RowCount.ToString

                                rng = wsSanshou1.Range(strCellName)
                                rng.Interior.ColorIndex = 0
                                _Mershal.ReleaseComObject(rng)
                                Dim dicPs As Dictionary(Of String, System.Windows.Point) = _HirosimaUtiwakeData.Get表紙出力項目座標(_lstTemplateProperty(1))
                                For Each tString In dicPs
                                    Select Case tString.Key
                                        Case "出力会社名", "出力住所", "出力氏名"

                                            Dim intPsX As Integer = CInt(tString.Value.X)
                                            Dim intPsY As Integer = CInt(tString.Value.Y)
                                            If intPsX >= 1 AndAlso intPsX <= GcSS_Hiroshima_Seiyaku.ColumnCount AndAlso intPsY >= 1 AndAlso intPsY <= GcSS_Hiroshima_Seiyaku.RowCount Then
                                                rng = wsSanshou1.Cells(RowIndex:=intPsY, ColumnIndex:=intPsX)
                                                rng.ShrinkToFit = True
                                                _Mershal.ReleaseComObject(rng)

                                            End If

                                    End Select


                                Next
                                dicPs.Clear()
                                dicPs = Nothing
                            Case Else
                        End Select

                        _Mershal.ReleaseComObject(wsSanshou1)
                        _Mershal.ReleaseComObject(ShtPages_Sanshou)
                        ShtPages_Sanshou = Nothing
                        wsSanshou1 = Nothing
                        ' Alerts are turned off so that Save does not stop on an Excel prompt
                        ' while Excel is hidden.
                        excelApp.DisplayAlerts = False
                        CType(wbSanshou01, Microsoft.Office.Interop.Excel.Workbook).Save()
                        wbSanshou01.Close(SaveChanges:=False)

                        _Mershal.ReleaseComObject(wbSanshou01)
                        wbSanshou01 = Nothing

                    Next
                End If

                '-----------------------------------------------------
                strPageFilePath = ""
                ' The page list joins paths with "[,]" in print order: cover, 内訳書, then 労務賃金調書
                ' unless _flgHyoutei, then every reference file that exists. For example:
                ' 表紙.xls[,]内訳書.xls[,]労務賃金調書.xls.
                If WaterMarkVisibility = True Then
                    strPageFilePath = strExcelFile_ShokaiSheet & "[,]"
                End If
                strPageFilePath = strPageFilePath & strExcelFile1


                If _flgHyoutei = False Then
                    If String.IsNullOrWhiteSpace(strPageFilePath) = True Then
                        strPageFilePath = strExcelFile2
                    Else
                        strPageFilePath = strPageFilePath & "[,]" & strExcelFile2
                    End If
                End If

                If WaterMarkVisibility = True AndAlso Excel_SanshouList IsNot Nothing AndAlso Excel_SanshouList.Count > 0 Then
                    For Each kvpshouSan_temp In Excel_SanshouList
                        If String.IsNullOrWhiteSpace(kvpshouSan_temp.Value) = False Then
                            If IO.File.Exists(kvpshouSan_temp.Value) = True Then
                                strPageFilePath = strPageFilePath & "[,]" & kvpshouSan_temp.Value
                            End If
                        End If
                    Next
                End If
                ' Sheet and collection references are released before the owning workbooks are
                ' saved and closed.
                _Mershal.ReleaseComObject(_WorkSheet02)
                _Mershal.ReleaseComObject(sheet02)
                _Mershal.ReleaseComObject(sheets02)
                sheets02 = Nothing
                sheet02 = Nothing
                _WorkSheet02 = Nothing
                _Mershal.ReleaseComObject(sheet01)
                _Mershal.ReleaseComObject(sheets01)
                _Mershal.ReleaseComObject(sheet04)
                _Mershal.ReleaseComObject(sheets04)

                ' Both version branches make the same Save calls. The Finally below closes with
                ' SaveChanges False, so these calls are what write the edits to disk.
                excelApp.DisplayAlerts = False
                If excelApp.Version < 12 Then
                    CType(wb01, Microsoft.Office.Interop.Excel.Workbook).Save()

                    CType(wb02, Microsoft.Office.Interop.Excel.Workbook).Save()
                    If wb04 IsNot Nothing Then
                        CType(wb04, Microsoft.Office.Interop.Excel.Workbook).Save()
                    End If

                Else
                    CType(wb01, Microsoft.Office.Interop.Excel.Workbook).Save()
                    CType(wb02, Microsoft.Office.Interop.Excel.Workbook).Save()
                    If wb04 IsNot Nothing Then
                        CType(wb04, Microsoft.Office.Interop.Excel.Workbook).Save()
                    End If

                End If


            Catch ex As Exception
                ' A failure during the interop work is written to the event log and the file log,
                ' and the method returns False without queuing the preview. The Finally still runs
                ' first.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                Return False
            Finally
                'workbookがNothing以外ならすべてCloseする
                If wb02 IsNot Nothing Then
                    wb02.Close(SaveChanges:=False)
                    _Mershal.ReleaseComObject(wb02)
                    wb02 = Nothing
                End If


                If wb01 IsNot Nothing Then
                    wb01.Close(SaveChanges:=False)
                    _Mershal.ReleaseComObject(wb01)
                    wb01 = Nothing
                End If

                If wb04 IsNot Nothing Then
                    wb04.Close(SaveChanges:=False)
                    _Mershal.ReleaseComObject(wb04)
                    wb04 = Nothing
                End If

                If Wb00 IsNot Nothing Then
                    Wb00.Close(SaveChanges:=False)
                    _Mershal.ReleaseComObject(Wb00)
                    Wb00 = Nothing
                End If

                If _Workbooks IsNot Nothing Then
                    CType(_Workbooks, Microsoft.Office.Interop.Excel.Workbooks).Close()
                    _Mershal.ReleaseComObject(_Workbooks)
                    _Workbooks = Nothing
                End If

                'EXCELアプリケーションを終了する
                Try
                    excelApp.Quit()
                Catch ex As Exception
                    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                End Try

                'オブジェクトの参照カウンタを解放する
                _Mershal.ReleaseComObject(excelApp)
                excelApp = Nothing
            End Try


            ' The UI thread is held for one second before the preview is queued. BeginInvoke runs
            ' the lambda after this method returns, so the preview opens only after True has been
            ' returned.
            System.Threading.Thread.Sleep(1000)
            ' The lambda passes strMode, the "[,]"-joined page list and the save name chosen by
            ' version.
            Dispatcher.BeginInvoke(New System.Action(Sub() exportPreviewOmnibusWindow2(strMode, strPageFilePath, strSaveFileName)), System.Windows.Threading.DispatcherPriority.Normal)
        Catch ex As Exception
            ' Reached for failures outside the interop block, such as template checks, file
            ' deletion or grid export. The inner Finally sets excelApp to Nothing, so Quit here
            ' runs only when Excel was started but that block was never entered or finished.
            If excelApp IsNot Nothing Then
                Try
                    excelApp.Quit()
                Catch exQuit As Exception
                    myEventlog.WriteEntry(exQuit.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
                    myFilelog.Append(exQuit.Message, EventLogEntryType.Warning, 1)
                End Try
                Dim _MershalApp As New SkClasses.Common.Runtime.Mershal
                _MershalApp.ReleaseComObject(excelApp)
                excelApp = Nothing
            End If
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Unlike the interop block's Catch, this path also shows the error text to the user
            ' before returning False.
            MessageBox.Show(ex.Message)
            Return False

        End Try
        ' Success only means the preview was queued; errors inside exportPreviewOmnibusWindow2 are
        ' not reported through this return value.
        Return True

    End Function


End Class
