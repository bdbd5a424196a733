' Part of the FarPoint Spread stand-in: FpSpread.OpenExcel / SaveExcel hand the sheets' values on to ClosedXML.
' A cell's Formula is kept in R1C1 form ("RC[-2]*RC[-1]"), the form the program's writer gives it.
Imports ClosedXML.Excel

Namespace FarPoint.Win.Spread

    Friend Module SpreadExcel

        ' A lone row reference ("R[-2]", no C part) used as a value (next to an operator, or the whole formula), which
        ' Excel reads at the formula cell's own column (implicit intersection); ClosedXML would read the row's first cell.
        Private ReadOnly LoneRow As New Text.RegularExpressions.Regex("(?<=(^|[-+*/^&=<>])\s*)R(\[-?\d+\]|\d+)(?![\w\[(:!])|(?<![\w.!:\]])R(\[-?\d+\]|\d+)(?=\s*([-+*/^&=<>]|$))")

        Public Sub Open(spread As FpSpread, fileName As String)
            spread.Sheets.Clear()
            ' Through a stream, since ClosedXML refuses a file name with another extension than its own (the program's .xls).
            Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite), wb As New XLWorkbook(fs)
                For Each ws In wb.Worksheets
                    Dim sv As New SheetView(ws.Name)
                    Dim used = ws.RangeUsed()
                    If used IsNot Nothing Then
                        sv.RowCount = used.LastRow().RowNumber()
                        sv.ColumnCount = used.LastColumn().ColumnNumber()
                        For Each xc In used.CellsUsed()
                            Dim c = sv.Cells(xc.Address.RowNumber - 1, xc.Address.ColumnNumber - 1)
                            If xc.HasFormula Then c.Formula = xc.FormulaR1C1
                            Dim v = xc.Value
                            If v.IsBoolean Then
                                c.Value = v.GetBoolean()
                            ElseIf v.IsNumber Then
                                c.Value = v.GetNumber()
                            ElseIf v.IsDateTime Then
                                c.Value = v.GetDateTime()
                            ElseIf Not v.IsBlank Then
                                c.Value = v.ToString()
                            End If
                        Next
                        For r = 1 To sv.RowCount
                            sv.Rows(r - 1).Height = CSng(ws.Row(r).Height * 96 / 72)
                        Next
                        For cI = 1 To sv.ColumnCount
                            sv.Columns(cI - 1).Width = CSng(ws.Column(cI).Width * 7)
                        Next
                    End If
                    spread.Sheets.Add(sv)
                Next
            End Using
        End Sub

        Public Sub Save(spread As FpSpread, fileName As String)
            Using wb = ToWorkbook(spread.Sheets)
                Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
                    wb.SaveAs(fs)
                End Using
            End Using
        End Sub

        ' The sheets as a ClosedXML workbook, one worksheet each in their order (also read by SpreadPdf for the
        ' values of formula cells).
        Public Function ToWorkbook(sheets As IEnumerable(Of SheetView)) As XLWorkbook
            Dim wb As New XLWorkbook()
            Dim n = 0
            For Each sv In sheets
                n += 1
                Dim ws = wb.Worksheets.Add(If(String.IsNullOrEmpty(sv.SheetName), "Sheet" & n, sv.SheetName))
                For Each c In sv.CellMap.Values
                    Dim xc = ws.Cell(c.Row.Index + 1, c.Column.Index + 1)
                    If Not String.IsNullOrEmpty(c.Formula) Then
                        xc.FormulaR1C1 = LoneRow.Replace(c.Formula, "$0C")
                    ElseIf c.Value IsNot Nothing Then
                        xc.Value = XLCellValue.FromObject(c.Value)
                    End If
                    If c.RowSpan > 1 OrElse c.ColumnSpan > 1 Then ws.Range(c.Row.Index + 1, c.Column.Index + 1, c.Row.Index + c.RowSpan, c.Column.Index + c.ColumnSpan).Merge()
                Next
                For r = 0 To sv.RowCount - 1
                    ws.Row(r + 1).Height = sv.Rows(r).Height * 72 / 96
                    If Not sv.Rows(r).Visible Then ws.Row(r + 1).Hide()
                Next
                For c = 0 To sv.ColumnCount - 1
                    ws.Column(c + 1).Width = sv.Columns(c).Width / 7
                    If Not sv.Columns(c).Visible Then ws.Column(c + 1).Hide()
                Next
            Next
            If n = 0 Then wb.Worksheets.Add("Sheet1")
            Return wb
        End Function

    End Module

End Namespace
