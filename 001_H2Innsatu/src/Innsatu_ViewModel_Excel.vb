' Prepares an Excel workbook through COM interop for editing, preview, printing or export.
' Combine_File either opens a single file or, when the path list contains the "[,]" separator,
' builds a new workbook and copies every worksheet of each listed file into it in order, carrying
' page setup across with H2_Insatu_ViewModel.ExcelCopyPageSetup. The workbook collection, the
' resulting workbook and a sheet reference are handed back through ByRef parameters, so the caller
' owns them afterwards. Temporary COM references are released with Mershal.ReleaseComObject once
' they are no longer needed, and failures are logged to the shared event and file logs rather than
' thrown.
Imports H2.Kihon.Classes.Model

Public Class Innsatu_ViewModel_Excel
    ''' <summary>
    ''' Both loggers come from the WPF application's Properties when the object is created; TryCast
    ''' leaves them Nothing if an entry is absent or of another type, so these entries must be
    ''' registered before this class is created.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)          '2020/03/11
    Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)                  '2020/03/11

    Public Sub New()

    End Sub

    ''' <summary>
    ''' strFiles holds one path or several joined by "[,]"; the strMode values handled are Edit,
    ''' Preview, Printer, Excel, PDF and 2003To2007, and they decide alert display and print
    ''' settings. Returns True on success; on any exception it closes any open source workbook
    ''' without saving, logs the message and returns False, leaving whatever was already assigned to
    ''' BooksExcel, BookExcel and SheetExcel.
    ''' </summary>
    Public Function Combine_File(ByRef AppExcel As Microsoft.Office.Interop.Excel.Application,
                                 ByRef BooksExcel As Object,
                                 ByRef BookExcel As Object,
                                 ByRef SheetExcel As Object,
                                 ByVal strMode As String,
                                 ByVal strFiles As String) As Boolean

        Dim mySheets As Object
        Dim mySheets_Old As Object
        Dim mySheet As Object
        Dim mySheet_Old As Object
        Dim strFile As String
        Dim myBook As Object
        Dim i As Integer
        Dim ii As Integer
        Dim iDest As Integer
        Dim pageSetup As Object

        Try
            Dim myXLS As New SkClasses.Common.Runtime.Mershal
            Dim myViewModel_Excel As New H2_Insatu_ViewModel

            'EXCEL version
            Dim ver As Integer
            ' Version is a text such as "16.0"; when it is not numeric or no application is given,
            ' 11 is assumed, which skips the save-format handling below that needs 12 or later.
            If AppExcel IsNot Nothing AndAlso IsNumeric(AppExcel.Version) Then
                ver = AppExcel.Version
            Else
                ver = 11
            End If

            ' With AppExcel Nothing this throws, and the outer Catch returns False.
            BooksExcel = AppExcel.Workbooks

            'デフォルトの設定を保存
            Dim format As Integer = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
            ' Split gives more than one part only when the "[,]" separator is present, e.g.
            ' "a.xlsx[,]b.xlsx" gives 2 and takes the combine branch; a trailing separator alone
            ' also counts, its empty part being skipped later.
            If 1 < Split(strFiles, "[,]").Count Then
                ' DefaultSaveFormat is switched to xlOpenXMLWorkbook only around Workbooks.Add, so
                ' the new book is created in that format, and the earlier value kept in format is
                ' put back right after.
                If ver >= 12 AndAlso AppExcel.DefaultSaveFormat <> format Then
                    format = AppExcel.DefaultSaveFormat
                    AppExcel.DefaultSaveFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
                End If

                BookExcel = BooksExcel.Add

                '2015/02/06 行追加
                If ver >= 12 AndAlso format <> Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook Then
                    AppExcel.DefaultSaveFormat = format
                End If

                BookExcel.Application.DisplayAlerts = False

                If (Not BookExcel Is Nothing) Then
                    mySheets = BookExcel.Worksheets
                    ' Deleting the first sheet until one remains leaves a single placeholder,
                    ' renamed "Sheet"; copied sheets are inserted before it, so it stays last and
                    ' is removed once all files are merged.
                    Do While mySheets.Count > 1
                        SheetExcel = mySheets(1)
                        SheetExcel.Delete()
                        myXLS.ReleaseComObject(SheetExcel)
                        SheetExcel = Nothing
                    Loop
                    SheetExcel = mySheets(1)
                    SheetExcel.Name = "Sheet"
                    myXLS.ReleaseComObject(mySheets)
                    mySheets = Nothing
                End If
                myBook = Nothing
                mySheet_Old = Nothing

                Dim strFilesAry() As String = strFiles.Split(New String() {"[,]"}, StringSplitOptions.RemoveEmptyEntries)
                For Each strFile In strFilesAry
                    If strFile.Length > 0 Then
                        ' A missing file aborts the whole merge through the outer Catch, so sheets
                        ' copied from earlier files stay in BookExcel while the function returns
                        ' False.
                        If System.IO.File.Exists(strFile) Then
                            myBook = BooksExcel.Open(strFile)

                            i = 0
                            mySheets = BookExcel.Worksheets
                            ' iDest starts at the placeholder's position. Copy(Before) puts the
                            ' copy at iDest and pushes the placeholder one place on, so re-reading
                            ' mySheets(iDest) gets the new copy and iDest += 1 points back at the
                            ' placeholder. Example: with only the placeholder, iDest = 1, the
                            ' first copy becomes sheet 1 and the placeholder becomes sheet 2.
                            iDest = mySheets.Count

                            mySheets_Old = myBook.Worksheets
                            ii = mySheets_Old.Count

                            If ii > 0 Then
                                Do While i < ii
                                    i += 1
                                    mySheet_Old = mySheets_Old(i)
                                    mySheet = mySheets(iDest)
                                    mySheet_Old.Copy(mySheet)
                                    myXLS.ReleaseComObject(mySheet)
                                    mySheet = mySheets(iDest)
                                    myViewModel_Excel.ExcelCopyPageSetup(mySheet_Old, mySheet)
                                    myXLS.ReleaseComObject(mySheet_Old)
                                    mySheet_Old = Nothing
                                    myXLS.ReleaseComObject(mySheet)
                                    mySheet = Nothing
                                    iDest += 1
                                Loop
                            End If
                            If Not mySheet_Old Is Nothing Then
                                Try

                                Finally
                                    myXLS.ReleaseComObject(mySheet_Old)
                                End Try
                            End If
                            myXLS.ReleaseComObject(mySheets_Old)
                            mySheets_Old = Nothing
                            ' Closing without saving leaves the source file unchanged; a close
                            ' failure is only logged, so the merge goes on with the next file.
                            If Not myBook Is Nothing Then
                                Try
                                    myBook.Close(False)
                                Catch ex As Exception
                                    myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                                    myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                                Finally
                                    myXLS.ReleaseComObject(myBook)
                                    myBook = Nothing
                                End Try
                            End If
                        Else
                            Throw New ApplicationException("エクセルファイル " & strFile & " がありません。")
                        End If
                    End If
                Next strFile

                ' mySheets still holds the target's Worksheets from the last processed file, and
                ' is Nothing when no file was processed, which leaves the placeholder in place.
                ' The last sheet, the placeholder, is deleted only when another sheet exists, and
                ' a delete error is ignored.
                If (Not mySheets Is Nothing) Then
                    ii = mySheets.Count
                    If ii > 1 Then
                        Try
                            SheetExcel = mySheets(ii)
                            SheetExcel.Delete()
                        Catch ex As Exception
                        Finally
                            Select Case strMode
                                Case "Preview", "Printer", "Excel", "PDF"
                                    myXLS.ReleaseComObject(SheetExcel)
                                    SheetExcel = Nothing
                            End Select
                        End Try
                    End If
                    myXLS.ReleaseComObject(mySheets)
                    mySheets = Nothing
                End If

            Else
                If System.IO.File.Exists(strFiles) Then
                    BookExcel = BooksExcel.Open(strFiles)

                    ' Edit keeps Excel's alerts so the user sees its prompts; the other handled
                    ' modes suppress them.
                    Select Case strMode
                        Case "Edit"
                            BookExcel.Application.DisplayAlerts = True
                        Case "Preview", "Printer", "Excel", "PDF"
                            BookExcel.Application.DisplayAlerts = False
                        Case "2003To2007"
                            BookExcel.Application.DisplayAlerts = False
                    End Select

                    ' Asks Excel to strip personal information from the document properties when
                    ' the workbook is saved.
                    BookExcel.RemovePersonalInformation = True

                    Try

                        mySheets = BookExcel.Worksheets
                        ii = mySheets.Count


                        ' Only the output modes turn off gridline and heading printing on each
                        ' sheet; Edit and 2003To2007 leave the sheets as they are.
                        For i = 1 To ii
                            Select Case strMode
                                Case "Edit"

                                Case "Preview", "Printer", "Excel", "PDF"
                                    SheetExcel = mySheets(i)
                                    pageSetup = SheetExcel.PageSetup
                                    pageSetup.PrintGridlines = False
                                    pageSetup.PrintHeadings = False
                                    myXLS.ReleaseComObject(pageSetup)
                                    pageSetup = Nothing
                                    myXLS.ReleaseComObject(SheetExcel)
                                    SheetExcel = Nothing
                                Case "2003To2007"

                            End Select
                        Next i

                    Catch ex As Exception
                        Throw
                    Finally

                        myXLS.ReleaseComObject(pageSetup)
                        myXLS.ReleaseComObject(mySheets)

                    End Try

                Else
                    Throw New ApplicationException("エクセルファイル " & strFiles & " がありません。")
                End If
            End If

            Combine_File = True
        Catch ex As Exception
            ' myBook is set only while a source workbook of the combine branch is open, so this
            ' closes that file without saving before the error is logged.
            If Not myBook Is Nothing Then
                Try
                    myBook.Close(False)
                Catch
                End Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(myBook)
                myBook = Nothing
            End If
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)                 '2020/03/11
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)                      '2020/03/11
            Combine_File = False
        End Try

    End Function

End Class
