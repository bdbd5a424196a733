' Writes the cover page and body pages of a print job to Excel files in the work folder and opens
' a dialog listing the files produced. Disp_Preview_Hyoshi has a view model fill a fresh spread
' grid with the cover and saves that grid as an .xls file. It then reopens the file through Excel
' interop alongside the template workbook to copy shapes, rename the sheet, clear conditional
' formats and set margins and the print area. Disp_Preview_Syuturyoku passes body pages to
' Excel_Export, and Disp_Preview_Excel shows the file dialog. All three share form fields such as
' _dic定数, _dic帳票 and _strTemplateExcelFileWorkPath.
Option Explicit On
Imports H2.Innsatu
Imports System.Data.SqlClient
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports DORVEVIA.Kihon
Imports H2Classes.Model
Imports H2Classes.Model.Models
Imports H2Classes.Model.Repository
Imports H2Classes.Model.Services
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports H2Classes.ViewModel.BaseClass
Imports SkClasses.Common
Imports SkClasses.Common.Extensions
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF
Imports SkClasses.Win
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.WPF.Gakusyu
Imports H2Classes.Model.H2GcSpread

Namespace Global.H2.Innsatu

    Partial Public Class H2_Insatu
        Inherits Window


        ''' <summary>
        ''' Returns True whenever no exception is thrown, even if Excel_Export reports failure; that
        ''' case only shows a message naming the work folder and target path. Exceptions are logged
        ''' with event ID 2 and the function returns False.
        ''' </summary>
        Private Function Disp_Preview_Syuturyoku(intNo As Integer, strSyuturyokuMode As String, dicPageKomoku As Dictionary(Of Integer, String), recTemplateProperty As TemplateProperty, ByRef strFilePath As String, ByRef strFilePathAll As String,
                                                          dicPageNoHenkanData As Dictionary(Of Integer, String), dicPageRowHeightData As Dictionary(Of Integer, Double), ByVal dic帳票 As Dictionary(Of String, Object), ByRef oXlsx As Object) As Object
            '印刷のプレビュー表示
            Try
                ' The mode test is a substring check on a string joined by full-width spaces, so
                ' "Printer", "Excel" and "PDF" all pass. And evaluates both operands, and nothing
                ' is exported when there are no page items.
                If "Printer　Excel　PDF".Contains(strSyuturyokuMode) And dicPageKomoku.Count > 0 Then
                    If Excel_Export(intNo, dicPageKomoku, recTemplateProperty, _パターンID, _strTemplateExcelFileWorkPath, strFilePath, strFilePathAll, GcSpreadGrid1, dicPageNoHenkanData, dicPageRowHeightData, dic帳票, oXlsx) = False Then
                        MessageBox.Show("エクセルファイルの書き出しに失敗しました。⇒ワークフォルダー" & _strTemplateExcelFileWorkPath & "  エクセルファイルのフルパス⇒" & strFilePath)
                    End If
                End If
                Return True
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                MessageBox.Show(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds the cover page, then for Printer, Excel or PDF writes it to strFilePath in the
        ''' work folder. Returns 2 when gintEsc is 2 or the Excel post-processing of the cover fails,
        ''' otherwise 1. intRuisekiPageNo is read but not
        ''' advanced here.
        ''' </summary>
        Public Function Disp_Preview_Hyoshi(ByRef intRuisekiPageNo As Integer, strSyuturyokuMode As String, recTemplateProperty As TemplateProperty, strNo As String, ByRef strFilePath As String) As Integer
            Dim strData As New SkStringMath.SkStringData
            Dim sk As New SkClasses.Common.Dictionary
            Dim view = New H2_Insatu_ViewModelHyoji()
            Call TreeView_Make_All(2)
            Dim oRet
            '2020/01/16タブから直接の出力の場合、DataGridがないので作成する。
            Dim GcSpreadGrid1_disp As New GcSpreadGrid
            ' Stores the cover's page number as the next page after the running count before the
            ' view model builds the cover, for example 4 becomes 5; the caller's counter itself is
            ' left unchanged.
            sk.ValueSet(_dic定数, "ページ番号", intRuisekiPageNo + 1)
            Dim strFilePathAll As String = ""                                                                                 'PDFファイル結合のためのEXCELファイルのPDF変換後のPDFファイルのフルパス

            ' Both calls pass the same arguments except the HyoshiMode, which is Print for the
            ' output modes and Preview otherwise.
            If "Printer　Excel　PDF".Contains(strSyuturyokuMode) Then
                view.Disp_Hyoshi(strNo, TabControl1, recTemplateProperty, _dic設定値, _dic帳票, _dic定数, _dic基本項目, _dic追加項目, _パターンID, _strTemplateID, gstrWorkExcelFileFullPath, _strTemplateExcelFileWorkPath,
                                     strFilePathAll, _intTabItemF, GcSpreadGrid1_disp, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, H2_Insatu_ViewModelHyoji.HyoshiMode.Print, _Grid_ColumnDefinition_TabControl0_Collespand, Grid_ColumnDefinition_TabContorl0.Width)
            Else
                view.Disp_Hyoshi(strNo, TabControl1, recTemplateProperty, _dic設定値, _dic帳票, _dic定数, _dic基本項目, _dic追加項目, _パターンID, _strTemplateID, gstrWorkExcelFileFullPath, _strTemplateExcelFileWorkPath,
                                     strFilePathAll, _intTabItemF, GcSpreadGrid1_disp, _lstU000_U040_Kijyun, _lstU000_U040_Taisyo, H2_Insatu_ViewModelHyoji.HyoshiMode.Preview, _Grid_ColumnDefinition_TabControl0_Collespand, Grid_ColumnDefinition_TabContorl0.Width)
            End If
            ' gintEsc is checked only after Disp_Hyoshi has run, so a value of 2 skips all file
            ' writing.
            If gintEsc = 2 Then
                Return 2
            Else
                If "Printer　Excel　PDF".Contains(strSyuturyokuMode) Then
                    ' The file name is work folder\pattern name_template ID成果, plus _sheet number
                    ' when 点在設計番号 is numeric. For example, pattern "A", template "T1" and sheet 3
                    ' give "A_T1成果_3.xls".
                    If IsNumeric(sk.ValueGet(_dic定数, "点在設計番号", "")) Then
                        strFilePath = _strTemplateExcelFileWorkPath & "\" & _dic帳票(_dic定数("パターンID"))("パターン名") & "_" & recTemplateProperty.テンプレートID & "成果" & "_" & _
                            CInt(_dic定数("点在シート番号")).ToString & ".xls"
                    Else
                        strFilePath = _strTemplateExcelFileWorkPath & "\" & _dic帳票(_dic定数("パターンID"))("パターン名") & "_" & recTemplateProperty.テンプレートID & "成果.xls"
                    End If
                    Dim g成果セーブ As New ExcelSaveSettings()
                    ' Both names built above end in ".xls", so the XLS format is the one chosen
                    ' here.
                    If strFilePath.Contains(".xlsx") Then
                        g成果セーブ.FileFormat = ExcelFileFormat.XLSX
                    Else
                        g成果セーブ.FileFormat = ExcelFileFormat.XLS
                    End If
                    ' Saves the grid that Disp_Hyoshi filled; the Excel steps below reopen this
                    ' file to post-process it.
                    GcSpreadGrid1_disp.SaveExcel(strFilePath, g成果セーブ)
                    Dim mershal As New SkClasses.Common.Runtime.Mershal
                    Dim prosseccExcel As New SkClasses.Common.Diagnostics.Process
                    ' Taken before Excel starts and passed to During_Terminate in the Finally
                    ' block.
                    Dim startTime As Date = Now
                    Try
                        Dim ExcelApp As Microsoft.Office.Interop.Excel.Application
                        ExcelApp = New Microsoft.Office.Interop.Excel.Application
                        Dim 処理済成果 As New Object
                        Dim ExcelBook処理済成果 As Object = ExcelApp.Workbooks.Open(strFilePath)
                        Dim ExcelSheet処理済成果 As Object = ExcelBook処理済成果.Worksheets
                        処理済成果 = ExcelSheet処理済成果(1)

                        Dim 元テンプレート = New Object()
                        ' The workbook at strFilePathAll serves as the source of shapes; both
                        ' workbooks use only their first worksheet.
                        Dim ExcelBook元テンプレート As Object = ExcelApp.Workbooks.Open(strFilePathAll)  'テンプレートファイル
                        Dim ExcelSheet元テンプレート As Object = ExcelBook元テンプレート.Worksheets
                        元テンプレート = ExcelSheet元テンプレート(1)

                        ' Each shape on the template's first sheet is copied and pasted through
                        ' the clipboard onto the result sheet.
                        For Each オートシェイプ As Object In 元テンプレート.Shapes                'テンプレート全体からオートシェイプを探す。
                            オートシェイプ.Copy()
                            処理済成果.Paste()
                        Next

                        ' Positions are matched by index: result shape i takes the top and left of
                        ' template shape i. This lines up only while the result sheet held no
                        ' shapes before pasting.
                        Dim intOtoShapes As Integer = 元テンプレート.Shapes.count
                        For intShapeNo As Integer = 1 To intOtoShapes                             'オートシェイプ貼り付け後に、位置を微調整
                            処理済成果.Shapes(intShapeNo).top = 元テンプレート.Shapes(intShapeNo).top
                            処理済成果.Shapes(intShapeNo).left = 元テンプレート.Shapes(intShapeNo).left
                        Next

                        ' The sheet is named template name_sheet number for 点在 output, otherwise
                        ' template name_(strNo − 1); for example, strNo "3" gives "name_2". A
                        ' non-numeric strNo makes CInt throw, which leads to the return of 2.
                        If IsNumeric(sk.ValueGet(_dic定数, "点在設計番号", "")) Then
                            処理済成果.Name = recTemplateProperty.テンプレート名 & "_" & CInt(_dic定数("点在シート番号"))
                        Else
                            処理済成果.Name = recTemplateProperty.テンプレート名 & "_" & (CInt(strNo) - 1).ToString
                        End If

                        ' Removes conditional formatting from every cell of the sheet and then
                        ' releases the Range COM object.
                        oRet = 処理済成果.Cells
                        oRet.FormatConditions.Delete()
                        mershal.ReleaseComObject(oRet)
                        Dim view_I = New Innsatu_ViewModel
                        ' True only when the pattern definition parameter 偶数ページ挿入 equals
                        ' "する_２頁ごとの改頁"; it is passed to the margin setup.
                        Dim 偶数ページ挿入 As Boolean = strData.PrmGet(sk.valueGet2(_dic帳票, _パターンID & ",定義情報", ""), "偶数ページ挿入") = "する_２頁ごとの改頁"          '(2023.8.30)2024.1.26学校の偶数ページ挿入, 基本項目「偶数ページ挿入」をチェック
                        view_I.Excel_Printer_余白(_dic定数, 処理済成果, ExcelApp, 偶数ページ挿入)
                        Dim ページ設定 As Object = 処理済成果.PageSetup
                        With ページ設定
                            .PrintGridlines = False
                            .PrintHeadings = False
                            ' The print area needs exactly one colon. Otherwise a message is
                            ' shown, PrintArea stays as it was, and the book is still saved.
                            If Split(recTemplateProperty.出力範囲1, ":").Count <> 2 Then
                                MessageBox.Show("出力範囲の指定が正しくありません" & recTemplateProperty.テンプレート名 & " ⇒" & recTemplateProperty.出力範囲1)
                            Else
                                Dim 出力範囲 As String = recTemplateProperty.出力範囲1
                                ' This check reads a different flag, _dic定数("偶数ページ挿入") = "する", and
                                ' extends the area's end row by 10. For example, "A1:H40" is split
                                ' into H and 40 and becomes "A1:H50".
                                If _dic定数.ContainsKey("偶数ページ挿入") AndAlso _dic定数("偶数ページ挿入") = "する" AndAlso Split(recTemplateProperty.出力範囲1, ":").Count = 2 Then       '(2023.8.30)2024.1.26学校の偶数ページ挿入, 基本項目「偶数ページ挿入」をチェック
                                    Dim view2 As New H2_Insatu_ViewModel
                                    Dim strColumn As String = ""
                                    Dim strRow As String = ""

                                    view2.ExcelColRowBunkatu(Split(出力範囲, ":")(1), strColumn, strRow)

                                    出力範囲 = Split(出力範囲, ":")(0) & ":" & strColumn & (CInt(strRow) + 10).ToString
                                End If
                                .PrintArea = 出力範囲
                            End If
                        End With
                        ' After saving, the COM objects are released from the innermost to the
                        ' outermost, then Excel quits and the application object is released.
                        ExcelBook処理済成果.Save()
                        mershal.ReleaseComObject(ページ設定)
                        mershal.ReleaseComObject(処理済成果)
                        mershal.ReleaseComObject(ExcelSheet処理済成果)
                        mershal.ReleaseComObject(ExcelBook処理済成果)
                        mershal.ReleaseComObject(元テンプレート)
                        mershal.ReleaseComObject(ExcelSheet元テンプレート)
                        mershal.ReleaseComObject(ExcelBook元テンプレート)
                        ExcelApp.Quit()
                        mershal.ReleaseComObject(ExcelApp)
                    Catch ex As Exception
                        ' Failures here are logged and shown, and the function returns 2 so the
                        ' incompletely processed file is not output.
                        myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                        myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                        MessageBox.Show(ex.Message)
                        Return 2
                    Finally
                        ' Runs on both the success and failure paths, giving the process name
                        ' "Excel" and the time Excel was started.
                        prosseccExcel.During_Terminate("Excel", startTime)
                    End Try
                End If
                ' Also returned for preview modes, where no file is written and strFilePath is not
                ' set.
                Return 1
            End If
        End Function

        ''' <summary>
        ''' Opens the Innsatu_View_Excel dialog modally with the template list, current and original
        ''' modes, file list, output path and file name. When it returns True, its blnFileOut and
        ''' strFilePath go to 表示確認 together with strExeclPath. Returns False only on an exception,
        ''' which is logged without a message box.
        ''' </summary>
        Private Function Disp_Preview_Excel(strMode As String, strFilePaths As String, strFileName As String, strExeclPath As String, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
            Try
                Dim sk = New SkClasses.Common.Dictionary()
                Dim dlg = New Innsatu_View_Excel()
                dlg.lstTemplateProperty = lstTemplateProperty
                dlg.Owner = Me
                dlg.strMode = strMode
                dlg.strMode_org = _strSyuturyokuMode_org
                dlg.strFiles = strFilePaths
                dlg.strOutputPath = _strOutputPath
                dlg.strFileName = strFileName                       '(2023.8.18)出力ファイル名　学校　20240709
                ' The dialog receives this process's ID as the caller's ID.
                Dim objProcess As Process = Process.GetCurrentProcess()
                dlg.intProcessID_h2_innsatu = objProcess.Id         '呼び出し元のプロセスIDを指定
                If dlg.ShowDialog = True Then
                    Call 表示確認(strMode, dlg.blnFileOut, dlg.strFilePath, strExeclPath)     'エクセルファイルのjPDF変換の場合jPDF へパスが戻り、オリジナルのパスが戻る。
                End If
                ' The dialog is disposed whatever it returned.
                dlg.Dispose()
                dlg = Nothing
                Return True
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 2)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
                Return False
            End Try
        End Function

    End Class

End Namespace
