' Builds the final Excel output for a "[,]"-separated list of sheet files. Entries marked "[表紙]"
' are cover sheets and are split from the rest. When _bln高速出力F is set, both lists go to the fast
' output routine. Otherwise the cover sheets are copied into the open Excel instance, the workbook
' is closed into a work-folder file, Excel is shut down, and Disp_Preview_Excel produces the final
' output. The Finally block always deletes the input sheet files, and on the non-fast path it also
' deletes the split files, the work copy and its PDF.
Imports H2.Select.Vbs

Imports System.IO
Imports System.IO.Compression


Imports SkClasses.Common
Imports SkClasses.Common.Dictionary
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringData
Imports SkClasses.Protection
Imports SkClasses.Common.SkDate
Imports SkClasses.Common.Runtime
Imports SkClasses.Common.Diagnostics

Imports GrapeCity.Spreadsheet

Imports H2.Innsatu.businessUtil

Partial Public Class H2_Insatu
    Inherits System.Windows.Window


    ''' <summary>
    ''' Returns False only when the outer Catch logs and shows an exception; every other path
    ''' returns True. oXls may be Nothing, in which case preExcelPath stays empty.
    ''' </summary>
    Private Function 最終エクセル出力(strSyuturyokuMode As String, strFilePathAll As String, dtestTime As Date, ByRef oXls As Microsoft.Office.Interop.Excel.Application, ByRef Diagnostics_Process As SkClasses.Common.Diagnostics.Process,
                              ByRef Runtime_Mershal As SkClasses.Common.Runtime.Mershal, strFileSubName As String, lstTemplateProperty As List(Of TemplateProperty)) As Boolean
        Dim strExcelFileOut As String = ""
        Dim sks As New SkClasses.Common.SkStringMath.SkStringData
        Dim SK_Common_Dictionary As New SkClasses.Common.Dictionary
        Dim oBook As Object
        Try
            Dim preExcelPath As String = "" 'プレビューのエクセルパス
            If oXls IsNot Nothing Then
                preExcelPath = oXls.Path '-- 2024.09.20 プレビューのエクセルパスを取得
            End If


            Dim strFileName As String = Me.SeikaFileNameString '-- 2024.09.20

            ' A non-blank sub name is appended after an underscore, so "A" with sub name "B" gives
            ' "A_B".
            If Not String.IsNullOrWhiteSpace(strFileSubName) Then
                strFileName &= "_" & strFileSubName '-- 2024.06.21
            End If

            Dim strシートファイルコピー対象_表紙 As String = ""
            Dim strシートファイルコピー対象 As String = ""
            ' Cover entries lose their marker and the other entries stay as they are, each list
            ' rejoined with "[,]". For example, "a[表紙][,]b[,]c" gives cover "a" and others
            ' "b[,]c".
            For Each oWork In Split(strFilePathAll, "[,]")
                If oWork.Contains("[表紙]") Then
                    If Not String.IsNullOrWhiteSpace(strシートファイルコピー対象_表紙) Then
                        strシートファイルコピー対象_表紙 &= "[,]"
                    End If
                    strシートファイルコピー対象_表紙 &= Replace(oWork, "[表紙]", "") '-- 2024.02.19
                Else
                    If Not String.IsNullOrWhiteSpace(strシートファイルコピー対象) Then
                        strシートファイルコピー対象 &= "[,]"
                    End If
                    strシートファイルコピー対象 &= oWork '-- 2024.02.19
                End If
            Next

            ' The fast path returns before strExcelFileOut is set, so the Finally block deletes
            ' only the input sheet files.
            If _bln高速出力F Then
                H2_innsatu_ExecellOutPut_実行(strSyuturyokuMode, oXls, strシートファイルコピー対象_表紙, strシートファイルコピー対象)
                Return True
            End If



            Dim oBook2 As Object

            ' Only cover sheets are copied here; the other list is used only by the fast path. A
            ' copy exception is swallowed, so one failing sheet does not stop the output.
            For Each oWork In Split(strシートファイルコピー対象_表紙, "[,]")
                'シートのコピー
                If Not String.IsNullOrWhiteSpace(oWork) Then
                    Try
                        oBook2 = _H2_Insatu_ViewModel1.ExcelSheetCopy(oXls, oWork)
                    Catch ex As Exception
                    Finally
                        Call Runtime_Mershal.ReleaseComObject(oBook2)
                    End Try
                End If
            Next


            Dim ext As String = ".xls" '-- 2024.09.20
            ' Excel_Version 12 or higher selects ".xlsx".
            If Global_Variable.Excel_Version >= 12 Then '-- 拡張子
                ext = ".xlsx"
            End If

            ' The name is cleaned before both the work path and the output path are built, so the
            ' two share one base name.
            strFileName = sks.ファイル名禁則文字処理(strFileName)

            strExcelFileOut = _strTemplateExcelFileWorkPath & "\" & strFileName & ext '-- 2024.09.20

            Dim strOutputFile = _strOutputPath & "\" & strFileName & ext '-- 2024.09.20

            Try
            oBook = oXls.Workbooks
            oBook2 = oBook(1)
            _H2_Insatu_ViewModel1.ExcelClose(oXls, oBook2, _strTemplateExcelFileWorkPath & "\" & strFileName & ext) '/* 終了 */
            ' Surrounding the trimmed ProCode with brackets makes the match exact: "500584"
            ' matches, but "50058" does not, because "[50058]" is not in the string. For a listed
            ' code the workbook and Excel are not closed here, and only the process is terminated.
            If _dic定数.ContainsKey("ProCode") AndAlso Not String.IsNullOrWhiteSpace(_dic定数("ProCode")) AndAlso "[500584] [500585] [501144] [500629] [501659]".Contains("[" & _dic定数("ProCode").trim & "]") Then
                Call Diagnostics_Process.During_Terminate("Excel", dtestTime)

            Else
                oBook2.close()                                    '/* ブックを閉じる */
                Call Runtime_Mershal.ReleaseComObject(oBook2)
                Call Runtime_Mershal.ReleaseComObject(oBook)
                Call oXls.Quit()                                  '/* Excelの終了 */
                Call Runtime_Mershal.ReleaseComObject(oXls)

                Call Diagnostics_Process.During_Terminate("Excel", dtestTime)

            End If
            Catch
                ' Whatever fails while closing, Excel is still terminated, and the rethrow leads
                ' to the outer Catch returning False.
                Call Diagnostics_Process.During_Terminate("Excel", dtestTime)
                Throw
            End Try

            ' Only the base name is passed on, so "D:\out\X.xlsx" becomes "X".
            strOutputFile = System.IO.Path.GetFileNameWithoutExtension(strOutputFile)

            ' A failed preview is reported only by a message box, and the method still returns
            ' True.
            If Disp_Preview_Excel(strSyuturyokuMode, strExcelFileOut, strOutputFile, preExcelPath, lstTemplateProperty) = False Then
                System.Windows.MessageBox.Show("設計書の出力に失敗しました。⇒" & strSyuturyokuMode & "  " & strFilePathAll)
            End If


            Return True
        Catch ex As Exception
            '-- 設計書詳細付無しだと出力できないエラーとなった場合に(メニュー設定等で詳細を利用しない場合)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)  'ｲﾍﾞﾝﾄﾛｸﾞ書き込み
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            System.Windows.MessageBox.Show(ex.Message)
            Return False
        Finally
            Try
                For Each oWork In Split(strFilePathAll, "[,]")
                    ' The marker is removed and the last extension stripped, then the bare, ".xls"
                    ' and ".xlsx" forms are each deleted. For example, "C:\w\s.xls" removes
                    ' "C:\w\s", "C:\w\s.xls" and "C:\w\s.xlsx". A dot at position 0 is not treated
                    ' as an extension.
                    Dim strDeleteTarget As String = Replace(oWork, "[表紙]", "") '-- 2024.02.19
                    If IsNothing(strDeleteTarget) Then strDeleteTarget = ""
                    If strDeleteTarget.LastIndexOf(".") > 0 Then
                        strDeleteTarget = strDeleteTarget.Substring(0, strDeleteTarget.LastIndexOf("."))
                    End If
                    If File.Exists(strDeleteTarget) Then
                        File.Delete(strDeleteTarget)
                    End If
                    If File.Exists(strDeleteTarget & ".xls") Then
                        File.Delete(strDeleteTarget & ".xls")
                    End If
                    If File.Exists(strDeleteTarget & ".xlsx") Then
                        File.Delete(strDeleteTarget & ".xlsx")
                    End If
                Next
                ' The work file's folder is needed to find the split files, so this block runs
                ' only when the path contains a backslash.
                If Not String.IsNullOrWhiteSpace(strExcelFileOut) AndAlso strExcelFileOut.LastIndexOf("\") > -1 Then
                    Dim pDirPath As String = strExcelFileOut.Substring(0, strExcelFileOut.LastIndexOf("\"))
                    For Each oWork In _dic帳票(_パターンID)
                        ' Only values whose runtime type is a generic Dictionary count as
                        ' templates. Each split file is named pattern ID, "_", template ID, "0",
                        ' and only its ".xls" form is checked.
                        If oWork.value IsNot Nothing AndAlso LCase(oWork.value.GetType.Name) = LCase("dictionary`2") Then  '変換元辞書
                            Dim strBunkatuExcelFileOut As String = pDirPath & "\" & _パターンID & "_" & oWork.value("テンプレートID") & "0"
                            If File.Exists(strBunkatuExcelFileOut & ".xls") Then
                                File.Delete(strBunkatuExcelFileOut & ".xls")
                            End If
                        End If
                    Next
                    If File.Exists(strExcelFileOut) Then
                        File.Delete(strExcelFileOut)
                    End If

                    ' When PDF output is the final choice of a printer run and the central setting
                    ' also names PDF, the PDF already made is kept for printing.
                    If strSyuturyokuMode = "PDF" AndAlso _strSyuturyokuMode_org = "Printer" AndAlso
                    SK_Common_Dictionary.valueGet2(_dic定数, "パラメータセンタ設定_優先順,印刷等出力機能設定,印刷対象のファイル形式指定", "").Trim.ToUpper = "PDF" Then
                        'PDFを最終選択で印刷している場合は先に作成したPDFを削除しない
                    Else
                        ' Both replacements are tried so that a PDF is removed whichever extension
                        ' the work file had.
                        If File.Exists(sks.skReplace(strExcelFileOut, ".xls", ".pdf")) Then
                            File.Delete(sks.skReplace(strExcelFileOut, ".xls", ".pdf"))
                        End If
                        If File.Exists(sks.skReplace(strExcelFileOut, ".xlsx", ".pdf")) Then
                            File.Delete(sks.skReplace(strExcelFileOut, ".xlsx", ".pdf"))
                        End If
                    End If
                End If
            Catch e As Exception
                ''-- 設計書詳細付無しだと出力できないエラーとなった場合に(メニュー設定等で詳細を利用しない場合)
                myEventlog.WriteEntry(e.Message, EventLogEntryType.Warning)  'ｲﾍﾞﾝﾄﾛｸﾞ書き込み
                ' Cleanup errors are only logged and never rethrown, so they cannot change the
                ' return value.
                myFilelog.Append(e.Message, EventLogEntryType.Warning)
            End Try
        End Try

    End Function

End Class
