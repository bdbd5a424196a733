' Helpers for a Windows Forms output screen: picking files through open and save dialogs, saving
' the FpSpread1 grid as an Excel file, and sending an Excel workbook to print or to PDF. Both
' dialog helpers share the form field _strOutputPath. A successful save updates it, and the
' dialogs use it as their starting folder. The Excel-automation methods follow one pattern: start
' an Excel instance, open the workbook, work on the first book, and in Finally close it and
' release each COM object. PDF形式出力_Excel asks for the target path before opening the workbook,
' while PDF形式出力_GCSS skips Excel and writes the PDF from the grid itself.
Option Explicit On
Imports Microsoft.Office.Interop
Imports H2.Select
Imports H2.Kihon
Imports SkClasses.Common
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports stdole
Imports H2Classes.ViewModel.h2_innsatu_ExecelOutPutVM
Imports SkClasses.Common.SkErrCheck
Imports H2.Innsatu.H2_Insatu

Partial Public Class h2_innsatu_ExecelOutPut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 指定フォルダーをオープンする
    ''' </summary>
    ''' <param name="strMode">Excel or PDF </param>
    ''' <param name="str指定読込Path">省略可 初期フォルダー名を指定可能</param>
    ''' <param name="str読込Path">選択結果の保存用引数</param>
    ''' <param name="strTitle">省略可 タイトル変更可能</param>
    Private Function File指定読込(ByVal strMode As String, ByVal str指定読込Path As String, ByRef str読込Path As String, ByVal strTitle As String) As Boolean
        ' The version check runs before any dialog, so an Excel version below 12 returns False
        ' without showing a dialog (the code treats 12 and above as Excel 2007 or later).
        Try
            If Global_Variable.Excel_Version < 12 Then
                System.Windows.MessageBox.Show("サポート対象外の旧バージョンのエクセルがインストールされています。xls形式には対応していません。")
                Return False
            End If
            ' str読込Path is ByRef and is filled by ダイアログ表示_Open. A cancel there comes back as False
            ' here, and the caller must not use the path.
            If ダイアログ表示_Open(strMode, str指定読込Path, str読込Path, strTitle) = False Then
                str指定読込Path = ""
                Return False
            End If

            Return True
        Catch ex As Exception
            ' Exceptions go to both the event log and the file log as warnings with id 1. The
            ' caller only sees False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows a save dialog and returns True with the chosen full path in str保存先Path. On cancel or
    ''' error it returns False and leaves the path empty.
    ''' </summary>
    Private Function ダイアログ表示_Save(ByVal strMode As String, ByVal str指定保存先Path As String, ByRef str保存先Path As String) As Boolean
        Try
            Dim IWstr保存前先頭文字 As String = ""
            Dim SkStringData As New SkStringMath.SkStringData
            Dim cDlg = New System.Windows.Forms.SaveFileDialog
            ' A prefix is added only when the special settings string contains the token ";IW;".
            ' The prefix is then read with PrmGet under the key 印刷先頭文字指定, so with prefix "X_" a
            ' suggested "folder\a.pdf" is offered as "X_a.pdf".
            If InStr(1, Global_Variable.Registry_INI_特殊, ";IW;") > 0 Then
                IWstr保存前先頭文字 = SkStringData.PrmGet(Global_Variable.Registry_INI_特殊, "印刷先頭文字指定")
            End If

            With cDlg
                ' 初期表示するファイル名
                If Not String.IsNullOrWhiteSpace(str指定保存先Path) Then
                    ' The suggested name is built from the file-name part only. A null or blank
                    ' suggestion leaves FileName empty and adds no prefix.
                    .FileName = IWstr保存前先頭文字 & System.IO.Path.GetFileName(str指定保存先Path)
                    ' 初期表示するフォルダ
                    .InitialDirectory = System.IO.Path.GetDirectoryName(str指定保存先Path)
                End If
                ' This assignment runs after the conditional block, so the dialog opens in the
                ' remembered output folder rather than the suggested path's folder.
                .InitialDirectory = _strOutputPath

                ' The mode only picks the file-type filter. The overwrite mode shares the Excel
                ' filter here, and an unknown mode shows a message but still opens the dialog.
                If strMode = "Excel" OrElse strMode = "発注者エクセルに上書き" Then
                    ' [ファイルの種類]に表示するフィルタ(オプション)
                    ' 「文字列：すべてを含むパターン|*.*」と指定すると、すべてのファイルが表示
                    .Filter =
                        "エクセルファイル(*.xlsx;*.xls)|*.xlsx;*.xls|すべてのファイル(*.*)|*.*"
                ElseIf strMode = "PDF" Then
                    .Filter =
                        "PDFファイル(*.PDF)|*.PDF|すべてのファイル(*.*)|*.*"
                Else
                    System.Windows.MessageBox.Show("Modeが不正です->" & strMode)
                End If
                ' [ファイルの種類]に表示する最初のフィルターのインデックス(オプション)
                .FilterIndex = 1
                ' ダイアログボックスのタイトル(オプション)
                .Title =
                    "保存するファイル名指定してください"

                ' ダイアログを閉じる前に現在のディレクトリを復元する
                .RestoreDirectory = True
                ' ファイルが存在しない場合に警告を表示
                .CheckFileExists = False
                ' ディレクトリが存在しない場合に警告を表示
                .CheckPathExists = True
                '上書きしますか？
                .OverwritePrompt = True

                ' Cleared before showing the dialog so a cancelled dialog hands back an empty
                ' path, not the caller's old value.
                str保存先Path = ""
                ' ダイアログを表示
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' [OK]がクリックされた時
                    Console.WriteLine(.FileName)
                    str保存先Path = .FileName

                    ' Remembers the chosen folder so later open and save dialogs start there.
                    _strOutputPath = System.IO.Path.GetDirectoryName(str保存先Path)

                    Return True
                End If
                Return False
            End With
        Catch ex As Exception
            ' Exceptions here are not logged, unlike the other methods. The caller cannot tell an
            ' error from a cancel.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Open-file counterpart of the save dialog; returns True with the selected path in str読込Path.
    ''' An empty strTitle falls back to a default title.
    ''' </summary>
    Private Function ダイアログ表示_Open(ByVal strMode As String, ByVal str指定読込Path As String, ByRef str読込Path As String, ByVal strTitle As String) As Boolean
        Try
            Dim ofd = New System.Windows.Forms.OpenFileDialog

            With ofd
                ' 初期表示するファイル名
                If Not String.IsNullOrWhiteSpace(str指定読込Path) Then
                    .FileName = System.IO.Path.GetFileName(str指定読込Path)
                    ' 初期表示するフォルダ
                    .InitialDirectory = System.IO.Path.GetDirectoryName(str指定読込Path)
                End If
                ' Falls back to the remembered output folder only when no folder came from the
                ' suggested path, for example when the suggestion was blank or a bare file name.
                If String.IsNullOrWhiteSpace(.InitialDirectory) Then .InitialDirectory = _strOutputPath

                ' Each of the three accepted modes gets its own filter. Any other mode shows a
                ' message and continues with no filter set.
                If strMode = "Excel" Then
                    ' [ファイルの種類]に表示するフィルタ(オプション)
                    ' 「文字列：すべてを含むパターン|*.*」と指定すると、すべてのファイルが表示
                    .Filter =
                        "エクセルファイル(*.xlsx;*.xls)|*.xlsx;*.xls|すべてのファイル(*.*)|*.*"
                ElseIf strMode = "発注者エクセルに上書き" Then
                    .Filter =
                        "エクセルファイル(*内訳*.xlsx;*内訳*.xls)|*.xlsx;*.xls|すべてのファイル(*.*)|*.*"
                ElseIf strMode = "PDF" Then
                    .Filter =
                        "PDFファイル(*.PDF)|*.PDF|すべてのファイル(*.*)|*.*"
                Else
                    System.Windows.MessageBox.Show("Modeが不正です->" & strMode)
                End If
                ' [ファイルの種類]に表示する最初のフィルターのインデックス(オプション)
                .FilterIndex = 1
                ' ダイアログボックスのタイトル(オプション)
                If String.IsNullOrWhiteSpace(strTitle) Then
                    .Title =
                        "読込ファイルを指定してください。"
                Else
                    .Title = strTitle
                End If

                ' ダイアログを閉じる前に現在のディレクトリを復元する
                .RestoreDirectory = True
                ' ファイルが存在しない場合に警告を表示
                .CheckFileExists = False
                ' ディレクトリが存在しない場合に警告を表示
                .CheckPathExists = True

                ' Cleared first so that every path other than OK leaves the result empty.
                str読込Path = ""
                ' ダイアログを表示
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' [OK]がクリックされた時
                    Console.WriteLine(.FileName)
                    str読込Path = .FileName
                    Return True
                Else
                    ' A cancel sets the shared gintEsc to 2 so other code can see the user backed
                    ' out. Only the cancel path sets it, and OK does not reset it.
                    gintEsc = 2
                End If
                Return False
            End With
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes FpSpread1 to str保存先Path, possibly rewriting the path's extension. It returns True or
    ''' False boxed as Object.
    ''' </summary>
    Private Function Excel形式保存_sub(ByRef str保存先Path As String, ByVal str特殊な様式 As String) As Object
        Try
            'primeでは拡張子入力していたので消している
            If str特殊な様式 <> "発注者エクセルに上書き" Then
                ' Forces the .xlsx extension except in overwrite mode, so "out\report.xls" becomes
                ' "out\report.xlsx". As a result, the .xls branch below can only be reached when
                ' overwriting an existing workbook.
                str保存先Path = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(str保存先Path), System.IO.Path.GetFileNameWithoutExtension(str保存先Path) & ".xlsx")
            End If

            Dim blnLoop As Boolean
            blnLoop = False
            ' Repeats the save until it succeeds or the user gives up, so a file locked by an open
            ' Excel window can be closed and retried.
            While blnLoop = False
                Try '重複させず
                    ''エラーが出たら、オープンしっぱなしだからということで以下エラーちゃんと
                    If StrConv(System.IO.Path.GetExtension(str保存先Path), VbStrConv.Lowercase) = ".xls" Then
                        ' The legacy format is written with custom column headers and the filtered
                        ' view. Every other extension is written as OOXML.
                        FpSpread1.SaveExcel(str保存先Path, FarPoint.Excel.ExcelSaveFlags.SaveCustomColumnHeaders Or FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered)
                    Else
                        FpSpread1.SaveExcel(str保存先Path, FarPoint.Excel.ExcelSaveFlags.UseOOXMLFormat)
                    End If
                    blnLoop = True
                Catch ex As Exception
                    Dim msgresult As String = ""
                    ' A sharing-violation message in the inner exception means the file is open
                    ' elsewhere. Only the first line of that exception text is shown, followed by
                    ' a request to close the file.
                    If IsNothing(ex.InnerException) = False AndAlso
                        ex.InnerException.ToString.Contains("別のプロセスで使用されているため") Then
                        msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "エクセルファイルを開いているときは閉じて「OK」をクリックしてください。", "保存エラー", System.Windows.MessageBoxButton.OKCancel)
                    Else
                        msgresult = System.Windows.MessageBox.Show("エクセルファイルを開いているときは閉じて「OK」をクリックしてください。", "保存エラー", System.Windows.MessageBoxButton.OKCancel)
                    End If
                    ' OK leaves blnLoop False, so the loop retries the save. Any other answer
                    ' shows an abort message and ends the loop.
                    If msgresult <> System.Windows.MessageBoxResult.OK Then
                        msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "保存を中止します。", System.Windows.MessageBoxResult.OK)
                        blnLoop = True '閉じるチェックがなされたら処理をぬける
                    End If
                End Try
            End While

            ' True is returned even when the user aborted the save loop. Only an exception outside
            ' the loop yields False.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the workbook at strExcelPath in a new Excel instance and shows Excel's own print
    ''' dialog for it.
    ''' </summary>
    Private Function Printer出力_Excel(ByVal strExcelPath As String) As Boolean
        ' The COM references start as Nothing so Finally can tell which of them were actually
        ' created before an error.
        Dim appExcel As Excel.Application = Nothing
        Dim objBooks As Excel.Workbooks = Nothing
        Dim objSheets As Excel.Sheets = Nothing

        ''''''''''''''''''''''''''''''''''''''''''
        Try
            ' EXCELインスタンス生成
            Try
                ' A failure to create the Excel COM object is turned into a readable message. The
                ' outer Catch logs it and returns False.
                appExcel = New Excel.Application
            Catch ex As Exception
                Throw New Exception("Microsoft Office Excelがインストールされていないため" & vbCrLf & "印刷できません。")
            End Try
            '開く
            objBooks = appExcel.Workbooks
            objBooks.Open(strExcelPath) 'Primeと異なる
            ' Excelを非表示にする
            appExcel.Visible = False

            '印刷する
            'ファイルタブ→名前を付けて保存を姿、重複　反映さえ、印刷可能に等
            objSheets = objBooks(1).Sheets
            ' Selecting the whole Sheets collection of the first workbook groups all its sheets,
            ' so the print dialog applies to every sheet, not only the active one.
            objSheets.Select()
            'エクセルインスタンス生成というMSの機能により生成されているので消去は出来ずPrintOutの機能だけではできない こうする
            objBooks(1).Author = "" 'nullだとシステム処理している背景でエラー
            '個人情報は削除する
            objBooks(1).RemovePersonalInformation = True

            'マクロからはないが印刷ボタンに設定してあれば表示される教えてくださいVBAでの印刷操作メニュー　確認
            appExcel.Visible = True
            ' Excel is made visible and then minimized before the print dialog is opened.
            appExcel.WindowState = Excel.XlWindowState.xlMaximized
            appExcel.WindowState = Excel.XlWindowState.xlMinimized
            'PDFの方などNothingをセットするとしているところはパラメータがない場合に警告としてNothingは入ったままなのでmissingに変更
            appExcel.Dialogs(Excel.XlBuiltInDialog.xlDialogPrint).Show(Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value,
                                                                       Reflection.Missing.Value)

            ' The print dialog's result is not checked, so True is returned whether the user
            ' printed or cancelled.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        Finally
            ' The Count check covers the case where Open failed. Setting Saved to True lets Close
            ' run without a save prompt.
            If Not objBooks Is Nothing AndAlso objBooks.Count > 0 AndAlso Not IsNothing(objBooks(1)) Then
                objBooks(1).Saved = True 'Primeにも導入
                objBooks.Close()
            End If

            ' The COM objects are released from innermost to outermost: sheets, then workbooks,
            ' then the application.
            If Not objSheets Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheets)
            objSheets = Nothing

            If Not objBooks Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objBooks)
            objBooks = Nothing

            If Not appExcel Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(appExcel)
            appExcel = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Exports the workbook at strExcelpath to PDF after asking for the target path. strPdfPath
    ''' carries the suggested path in and the chosen path out, and strPrinterName may be rewritten.
    ''' </summary>
    Private Function PDF形式出力_Excel(ByRef strPdfPath As String, ByVal strExcelpath As String, ByRef strPrinterName As String) As Boolean
        Dim appExcel As Excel.Application = Nothing
        Dim objBooks As Excel.Workbooks = Nothing
        Dim objSheets As Excel.Sheets = Nothing

        Dim pPrinters As New SkClasses.Common.Dictionary

        Try
            ' EXCELインスタンス生成
            Try
                appExcel = New Excel.Application
            Catch ex As Exception
                Throw New Exception("Microsoft Office Excelがインストールされていないため" & vbCrLf & "印刷できません。")
            End Try
            Dim strPDFPath2 As String
            strPDFPath2 = ""
            ' The save dialog uses the form's _strMode for its filter. A cancel returns False
            ' before any workbook is opened, so Finally only has the Excel instance to release.
            If ダイアログ表示_Save(_strMode, strPdfPath, strPDFPath2) Then
                strPdfPath = strPDFPath2
            Else
                Return False
            End If

            '開く
            objBooks = appExcel.Workbooks
            objBooks.Open(strExcelpath) 'Primeと異なる
            ' Excelを非表示にする
            appExcel.Visible = False

            '印刷する
            'ファイルタブ→名前を付けて保存を姿、重複　反映さえ、印刷可能に等
            appExcel.Visible = False

            objSheets = objBooks(1).Sheets
            objSheets.Select()
            'エクセルインスタンス生成というMSの機能により生成されているので消去は出来ずPrintOutの機能だけではできない こうする
            objBooks(1).Author = "" 'nullだとシステム処理している背景でエラー
            '個人情報は削除する
            objBooks(1).RemovePersonalInformation = True
            ' The sheets are selected again after the document properties change, so the output
            ' covers all sheets of the first workbook.
            objSheets.Select()

            Dim blnPrintOk As Boolean
            blnPrintOk = False

            'アカウントがertと英数大文字小文字エラーを起こすため次のように変更
            'Printer名が　Microsoft Print To PDF である場合
            ' Printer名から探す場合はMicrosoftPrintToPDF という文字列が存在するか確認
            'と同等の条件で探すべき これを変更する必要ないと思われる
            If strPrinterName = "Microsoft Print to PDF" Then
                For Each strPrt In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                    If strPrt = "Microsoft Print to PDF" Then
                        'name指定名がstr検索名と違うとみなされる
                        strPrinterName = strPrt
                        blnPrintOk = True
                        Exit For
                    End If
                Next
            End If

            'アカウントがertと英数大文字小文字エラーを起こすため次のように変更
            'Printer名が　Microsoft Print To PDF である場合
            ' Printer名から探す場合はMicrosoftPrintToPDF という文字列が存在するか確認
            'と同等の条件で探すべき これを変更する必要ないと思われる
            If blnPrintOk AndAlso
                strPrinterName = "Microsoft Print to PDF" Then
                '上書き確認
                If System.IO.File.Exists(strPdfPath) AndAlso
                    System.Windows.MessageBox.Show("同名のPDFファイルがあります。上書きしますか？", "PDF保存確認", System.Windows.MessageBoxButton.YesNo) = System.Windows.MessageBoxResult.No Then
                    ' If a PDF with the same name exists and the user answers No, nothing is
                    ' written, but the method still reports success.
                    Return True '保存しないので成功とみなす
                End If

                ' The flag is reset here so it can now serve as the exit condition of the retry
                ' loop.
                blnPrintOk = False
                'エラーが出たら、オープンしっぱなしだからということで以下エラーちゃんと
                While blnPrintOk = False
                    Try '重複させず
                        ' PrToFileName sends the printer output straight to the chosen path.
                        objBooks(1).Sheets.PrintOut(ActivePrinter:="Microsoft Print to PDF", PrintToFile:="True", PrToFileName:=strPdfPath)
                        objBooks(1).Saved = True 'Primeにも導入
                        blnPrintOk = True '閉じる
                    Catch ex As Exception
                        Dim msgresult As String = ""
                        If IsNothing(ex.InnerException) = False AndAlso
                            ex.InnerException.ToString.Contains("別のプロセスで使用されているため") Then
                            msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "PDFファイルを開いているときは閉じて「OK」をクリックしてください。", "保存エラー", System.Windows.MessageBoxButton.OKCancel)
                            ' OK retries the print after the user closes the file. Any other
                            ' answer, or any other error, falls through to the abort message.
                            If msgresult = System.Windows.MessageBoxResult.OK Then Continue While

                        End If
                        'ユーザーキャンセル　しかしbolに保存成功していなくとも中断ならOK
                        msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "保存を中止します。", System.Windows.MessageBoxResult.OK)
                        blnPrintOk = True '閉じる
                        ' An aborted print also returns True, so callers cannot tell it apart from
                        ' a written file.
                        Return True
                    End Try
                End While
            Else 'プリンタ名が指定されていない場合
                ' This branch runs when no matching PDF printer was found. With an Excel version
                ' below 12 nothing is written, yet the method still returns True.
                Dim SK印刷処理 As New FarPoint.Win.Spread.PrintInfo
                SK印刷処理.ShowPrintDialog = True

                ' 次の手段としてエクセルコマンドでのPDF出力を試みる
                If Global_Variable.Excel_Version >= 12 Then
                    ' Excel2007以降は直接出力を試みる


                    While blnPrintOk = False
                        Try ' 重複させず
                            ' Range.ExportAsFixedFormatメソッドを使ってPDFに出力
                            CType(objBooks(1), Microsoft.Office.Interop.Excel._Workbook).ExportAsFixedFormat(Microsoft.Office.Interop.Excel.XlFixedFormatType.xlTypePDF, strPdfPath, Microsoft.Office.Interop.Excel.XlFixedFormatQuality.xlQualityMinimum, True, False, OpenAfterPublish:=False)
                            objBooks(1).Saved = True 'Excelクラッシュ防止
                            blnPrintOk = True

                        Catch ex As Exception

                            Dim msgresult As String = ""
                            If IsNothing(ex.InnerException) = False AndAlso
                                ex.InnerException.ToString.Contains("別のプロセスで使用されているため") Then
                                msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "PDFファイルを開いているときは閉じて「OK」をクリックしてください。", "保存エラー", System.Windows.MessageBoxButton.OKCancel)
                                ' OK retries the export after the user closes the file.
                                If msgresult = System.Windows.MessageBoxResult.OK Then Continue While

                            End If
                            'ユーザーキャンセル　しかしbolに保存成功していなくとも中断ならOK
                            msgresult = System.Windows.MessageBox.Show(Split(ex.InnerException.ToString, vbCrLf)(0) & vbCrLf & "保存を中止します。", System.Windows.MessageBoxResult.OK)
                            blnPrintOk = True '閉じるチェックがなされたら処理をぬける
                            ' As in the printer branch, giving up after an export error still
                            ' reports success.
                            Return True

                        End Try
                    End While

                End If
            End If

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Only exceptions outside the retry loops reach here, for example Excel failing to
            ' start or the workbook failing to open.
            Return False

        Finally
            ' The same cleanup as the print method: mark the workbook saved, close it without a
            ' prompt, then release the sheets, workbooks and application in order.
            If Not objBooks Is Nothing AndAlso objBooks.Count > 0 AndAlso Not IsNothing(objBooks(1)) Then
                objBooks(1).Saved = True 'Primeにも導入
                objBooks.Close()
            End If

            If Not objSheets Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objSheets)
            objSheets = Nothing

            If Not objBooks Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objBooks)
            objBooks = Nothing

            If Not appExcel Is Nothing Then System.Runtime.InteropServices.Marshal.ReleaseComObject(appExcel)
            appExcel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the grid to PDF through the Spread component's own printing, without Excel. The
    ''' chosen path is returned in str保存先Path.
    ''' </summary>
    Private Function PDF形式出力_GCSS(ByRef str指定保存先Path As String, ByRef str保存先Path As String) As Boolean
        Try
            Dim printInfo As FarPoint.Win.Spread.PrintInfo
            Dim margin As FarPoint.Win.Spread.PrintMargin

            ' Cell overflow lets long text spill into empty neighbouring cells in the printed
            ' output instead of being clipped.
            FpSpread1.AllowCellOverflow = True '重要機能

            'インスタンス
            printInfo = New FarPoint.Win.Spread.PrintInfo
            margin = New FarPoint.Win.Spread.PrintMargin

            ' The PDF gets owner and user passwords, and printing is the only permission granted.
            printInfo.PdfSecurity = New FarPoint.PDF.PdfSecurity("ownerpass", "userpass", FarPoint.PDF.PdfPermissions.AllowPrint)
            printInfo.PrintToPdf = True

            'パラメータ
            margin.Left = 0
            margin.Right = 0
            margin.Top = 0
            margin.Bottom = 0
            printInfo.Centering = FarPoint.Win.Spread.Centering.Both
            printInfo.FirstPageNumber = 1
            printInfo.Margin = margin
            printInfo.Opacity = 100
            printInfo.Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape '印刷の向き
            printInfo.ShowBorder = False '常にオフ
            printInfo.ShowColor = False '常にオフ
            printInfo.ShowColumnHeader = FarPoint.Win.Spread.PrintHeader.Hide
            printInfo.ShowRowHeader = FarPoint.Win.Spread.PrintHeader.Hide
            printInfo.ShowGrid = False
            printInfo.ShowShadows = False  '常にオフ
            ' A zoom factor of 1 prints at 100 percent scale.
            printInfo.ZoomFactor = 1 '常に１
            printInfo.EnhancePreview = True
            printInfo.PrintToPdf = True

            ' The dialog is always opened in PDF mode, whatever the form's mode. A cancel returns
            ' False before any print setting is applied to the sheets.
            If ダイアログ表示_Save("PDF", str指定保存先Path, str保存先Path) = False Then Return False
            printInfo.PdfFileName = str保存先Path

            ' The same PrintInfo is assigned to every sheet, so all sheets print with identical
            ' settings and the same target file name.
            For i As Integer = 0 To FpSpread1.Sheets.Count - 1
                FpSpread1.Sheets(i).PrintInfo = printInfo
            Next

            printInfo.ShowPrintDialog = True
            ' Passing -1 asks Spread to print every sheet. With ShowPrintDialog set, the user sees
            ' a print dialog before the PDF is written.
            FpSpread1.PrintSheet(-1)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
