' Excel helpers for the printing view model, driving Excel through late-bound COM objects.
' Excelセル結合 works on one row of a sheet. When the record's IsLevel parameter is True, it scans
' right from a column to find the first cell with a right border, stores that end column in the
' caller's ByRef intLevelMergeCols, and merges the span. On calls with bolLevelFirstTime False it
' reuses the stored end column. ExcelSheetCopy opens a workbook file and, when one workbook is
' already open, copies the file's first sheet into it; both methods log failures and release the
' COM objects they take through the Mershal helper.
Imports System.ComponentModel
Imports SkClasses
Imports SkClasses.Common.Collections.Generic
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SCL.SKWEB
Imports SkClasses.WPF

Imports H2.Select
Imports H2.Kihon
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_Insatu_ViewModel : Implements INotifyPropertyChanged, IDisposable

    ''' <summary>
    ''' セル結合
    ''' </summary>
    Public Function Excelセル結合(ByRef FromSheet As Object, ByVal bolLevelFirstTime As Boolean, ByVal intCol As Integer, ByVal rec As String, ByRef intLevelMergeCols As Integer, ByVal intRowTop As Integer, ByVal intRowTopRang As Integer, ByVal intColRang As Integer) As Boolean
        Dim myXlsRange As Object
        Dim myXlsRow As Object
        Dim myXlsRows As Object

        Dim myXlsColumns As Object

        Dim SkStrObj As New SkClasses.Common.SkStringMath.SkStringData
        ' IsLevel is read from rec as a parameter list split by "[;]". Any value other than the
        ' exact string True leaves the sheet untouched and still returns True.
        Dim Islevels As String = SkStrObj.PrmGet(rec, "IsLevel", "[;]")
        Dim myBorders As Object
        Dim myXlsBooder As Object
        Dim myLineStyle As Integer
        Dim mystring As String
        Dim myMershal As New SkClasses.Common.Runtime.Mershal
        Try
            If Islevels = "True" Then
                If bolLevelFirstTime = True Then
                    ' Scanning starts at the requested column. intLevelMergeCols is ByRef, so the
                    ' end column found here goes back to the caller and is reused on later calls,
                    ' with -1 meaning no merge.
                    intLevelMergeCols = intCol
                    ' The sheet row is intRowTop - 1 + intRowTopRang, so intRowTop 5 and
                    ' intRowTopRang 2 address row 6; every cell touched in this method is on that
                    ' row.
                    myXlsRow = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                    myXlsRows = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)

                    mystring = GetExcelRangeStringFromIndex(intRowTop - 1 + intRowTopRang, intLevelMergeCols, intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                    If String.IsNullOrEmpty(mystring) Then Throw New Exception("セル範囲指定に不正があります。")

                    myXlsRange = FromSheet.Range(mystring)
                    myBorders = myXlsRange.Borders
                    myXlsBooder = myBorders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)

                    ' Reads the right border style of the start cell. -4142 is Excel's xlNone, so
                    ' the loop below runs only while the current cell has no right border.
                    myLineStyle = myXlsBooder.LineStyle

                    myMershal.ReleaseComObject(myXlsBooder)
                    myMershal.ReleaseComObject(myBorders)
                    myMershal.ReleaseComObject(myXlsRange)
                    myMershal.ReleaseComObject(myXlsRows)
                    myMershal.ReleaseComObject(myXlsRow)

                    ' Advances column by column until it meets a cell with a right border or
                    ' passes intColRang. Example: start at column 3, with no right border on
                    ' columns 3 and 4 and one on column 5; the loop ends with intLevelMergeCols 5,
                    ' and columns 3 to 5 are merged below.
                    While myLineStyle = -4142 AndAlso intLevelMergeCols <= intColRang
                        Try
                            Try
                                myXlsRow = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                                ' For a cell that is already merged, it checks the left edge of
                                ' the first cell and the right edge of the last column (start
                                ' column plus MergeArea column count minus one). When both edges
                                ' carry borders, the block is already a closed cell and the scan
                                ' gives up with -1.
                                If myXlsRow.MergeCells = True Then
                                    myXlsRange = myXlsRow.MergeArea
                                    myXlsColumns = myXlsRange.Columns
                                    Dim intCols As Integer = myXlsColumns.Count

                                    If GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols,
                                                          Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft) = -4142 OrElse
                                        GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols + (intCols - 1),
                                                           Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) = -4142 Then
                                    Else
                                        intLevelMergeCols = -1
                                        Exit While
                                    End If
                                Else
                                    ' An unmerged cell with borders on both sides is likewise a
                                    ' closed cell, so no merge is done.
                                    If GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols,
                                                          Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft) <> -4142 AndAlso
                                        GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols,
                                                           Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) <> -4142 Then
                                        intLevelMergeCols = -1
                                        Exit While
                                    End If
                                End If
                            Catch ex As System.Exception
                                Throw
                            End Try
                        Finally
                            ' Each iteration releases the COM wrappers taken in its body, whether
                            ' it continues, exits the loop or throws.
                            myMershal.ReleaseComObject(myXlsRow)
                            myMershal.ReleaseComObject(myXlsRows)

                            myMershal.ReleaseComObject(myXlsRange)
                            myMershal.ReleaseComObject(myBorders)
                            myMershal.ReleaseComObject(myXlsBooder)
                            myMershal.ReleaseComObject(myXlsColumns)
                        End Try

                        ' Moves to the next column and reads that cell's right border, which the
                        ' While condition tests next.
                        intLevelMergeCols = intLevelMergeCols + 1

                        myXlsRow = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                        myXlsRows = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)

                        mystring = GetExcelRangeStringFromIndex(intRowTop - 1 + intRowTopRang, intLevelMergeCols, intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                        If String.IsNullOrEmpty(mystring) Then
                            Throw New Exception("セル範囲指定に不正があります。")
                        End If

                        myXlsRange = FromSheet.Range(mystring)

                        myBorders = myXlsRange.Borders
                        myXlsBooder = myBorders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
                        myLineStyle = myXlsBooder.LineStyle

                        myMershal.ReleaseComObject(myXlsBooder)
                        myMershal.ReleaseComObject(myBorders)
                        myMershal.ReleaseComObject(myXlsRange)
                        myMershal.ReleaseComObject(myXlsRows)
                        myMershal.ReleaseComObject(myXlsRow)

                    End While

                    ' Running past intColRang without finding a right border means there is no
                    ' bounded span, so the merge is dropped.
                    If intLevelMergeCols > intColRang Then
                        intLevelMergeCols = -1
                    End If

                    ' When the start cell itself has a right border, the span is one cell. If that
                    ' cell also has a left border it is already boxed, so it is not merged.
                    If intCol = intLevelMergeCols Then
                        If GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols,
                                              Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft) <> -4142 AndAlso
                            GetBorderLineStyle(FromSheet, intRowTop - 1 + intRowTopRang, intLevelMergeCols,
                                               Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight) <> -4142 Then
                            intLevelMergeCols = -1
                        End If

                    End If
                    bolLevelFirstTime = False
                End If

                ' Any column of 1 or more is a valid end column. The merged range runs from intCol
                ' to intLevelMergeCols on the same row, and text wrapping is set on the start
                ' cell.
                If intLevelMergeCols >= 1 Then

                    myXlsRow = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intCol)
                    myXlsRows = FromSheet.Cells(intRowTop - 1 + intRowTopRang, intLevelMergeCols)

                    mystring = GetExcelRangeStringFromIndex(intRowTop - 1 + intRowTopRang, intCol, intRowTop - 1 + intRowTopRang, intLevelMergeCols)
                    If String.IsNullOrEmpty(mystring) Then Throw New Exception("セル範囲指定に不正があります。")

                    myXlsRange = FromSheet.Range(mystring)
                    myXlsRange.Merge()
                    myXlsRow.WrapText = True

                    myMershal.ReleaseComObject(myXlsRow)
                    myMershal.ReleaseComObject(myXlsRows)
                    myMershal.ReleaseComObject(myXlsRange)
                End If
            End If
            ' The result is set to True only after every step succeeds. An exception is logged and
            ' the function returns its default False.
            Excelセル結合 = True
        Catch ex As System.Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            ' Releases whatever wrappers are still held when an exception leaves the Try block
            ' early.
            myMershal.ReleaseComObject(myXlsRow)
            myMershal.ReleaseComObject(myXlsRows)
            myMershal.ReleaseComObject(myXlsRange)
        End Try
    End Function
    ''' <summary>
    ''' SourceXls.Workbooksのコピー
    ''' </summary>
    Public Function ExcelSheetCopy(ByRef oXls As Object, ByRef strFilePath As String) As Object
        Dim Wb As Object = Nothing
        Try
            ' The number of workbooks already open in the Excel application picks the path: none,
            ' exactly one, or more.
            Wb = oXls.Workbooks
            Dim oWb As Object
            Dim iCount As Integer = Wb.count
            Dim xlsSheets, oSheets As Microsoft.Office.Interop.Excel.Worksheet
            Dim oSheet As Object
            Dim myMershal As New SkClasses.Common.Runtime.Mershal
            If iCount = 0 Then
                ' With nothing open, the file itself is opened and returned as the working
                ' workbook.
                oWb = Wb.Open(strFilePath)
            ElseIf iCount = 1 Then
                ' With one workbook open, the file is opened alongside it. Its first worksheet is
                ' copied in front of the open workbook's first sheet, because Worksheet.Copy takes
                ' the Before sheet as its first argument.
                Dim xlsSheet As Object = Wb.Open(strFilePath)
                Dim xlsBook As Object = xlsSheet.Worksheets
                xlsSheets = xlsBook(1)
                oWb = Wb(1)
                oSheet = oWb.Sheets
                oSheets = oSheet(1)
                xlsSheets.Copy(oSheets)
                Threading.Thread.Sleep(500) '0.5秒待機
                With myMershal
                    .ReleaseComObject(xlsSheets)
                    .ReleaseComObject(xlsBook)
                    .ReleaseComObject(oSheets)
                    .ReleaseComObject(oSheet)
                End With
                xlsSheets = Nothing
                xlsBook = Nothing
                oSheets = Nothing
                oSheet = Nothing

                ' After the opened file is closed, only the workbook that was already open stays
                ' open, now holding the copied sheet, and that workbook is what oWb returns.
                xlsSheet.save()
                xlsSheet.Close() 'エクセルファイルを保存して閉じる。

                'オブジェクト解放
                With myMershal
                    .ReleaseComObject(xlsSheet)
                    .ReleaseComObject(Wb)
                End With
                ' Wb is cleared after release so the Finally block does not release it a second
                ' time.
                Wb = Nothing
            Else
                ' More than one open workbook is refused with a message box, and Nothing is
                ' returned.
                System.Windows.MessageBox.Show(" oXls.Workbooks.count=1　以外は対応していません。 oXls.Workbooks.count=" & iCount)
                Return Nothing
            End If
            Return oWb
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show(ex.Message)
            Return Nothing
        Finally
            If Wb IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(Wb)
                Wb = Nothing
            End If
        End Try
    End Function

End Class
