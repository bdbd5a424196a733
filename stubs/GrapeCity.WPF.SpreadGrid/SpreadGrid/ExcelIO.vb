' Part of the GrapeCity SpreadGrid stand-in: GcSpreadGrid.OpenExcel / SaveExcel hand the cell values on to ClosedXML.
Imports ClosedXML.Excel

Namespace GrapeCity.Windows.SpreadGrid

    Friend Module ExcelIO

        Public Sub Open(grid As GcSpreadGrid, stream As System.IO.Stream, settings As ExcelOpenSettings)
            Using wb As New XLWorkbook(stream)
                ' Of the settings only SheetIndex is read; Password goes unused, while SpreadGrid
                ' uses it to open a protected workbook.
                Dim index = If(settings Is Nothing, 0, settings.SheetIndex)
                Dim ws = wb.Worksheet(index + 1)
                Dim used = ws.RangeUsed()
                grid.ItemsSource = Nothing
                grid.RowCount = 0
                If used Is Nothing Then Return
                Dim lastRow = used.LastRow().RowNumber()
                Dim lastCol = used.LastColumn().ColumnNumber()
                grid.ColumnCount = lastCol
                grid.RowCount = lastRow
                For r = 1 To lastRow
                    If ws.Row(r).Height > 0 Then grid.Rows(r - 1).Height = ws.Row(r).Height * 96 / 72
                    For c = 1 To lastCol
                        Dim xc = ws.Cell(r, c)
                        If xc.IsEmpty() Then Continue For
                        Dim cell = grid.Cells(r - 1, c - 1)
                        If xc.HasFormula Then cell.Formula = xc.FormulaA1
                        cell.Value = ToValue(xc.Value)
                    Next
                Next
                For c = 1 To lastCol
                    grid.Columns(c - 1).Width = ws.Column(c).Width * 7
                Next
            End Using
        End Sub

        Private Function ToValue(v As XLCellValue) As Object
            If v.IsBlank Then Return Nothing
            If v.IsBoolean Then Return v.GetBoolean()
            If v.IsNumber Then Return v.GetNumber()
            If v.IsDateTime Then Return v.GetDateTime()
            If v.IsTimeSpan Then Return v.GetTimeSpan()
            Return v.ToString()
        End Function

        Public Sub Save(grid As GcSpreadGrid, fileName As String, settings As ExcelSaveSettings)
            Using wb As New XLWorkbook()
                ' FileFormat, Password and SaveRowHeaders are ignored: ClosedXML always writes an
                ' .xlsx workbook, even for XLS, where SpreadGrid writes the named format.
                Dim ws = wb.Worksheets.Add(If(settings?.SheetName, "Sheet1"))
                Dim offset = 0
                If settings IsNot Nothing AndAlso settings.SaveColumnHeaders Then
                    For c = 0 To grid.ColumnCount - 1
                        Dim h = grid.Columns(c).Header
                        If h IsNot Nothing Then ws.Cell(1, c + 1).Value = h.ToString()
                    Next
                    offset = 1
                End If
                For r = 0 To grid.RowCount - 1
                    For c = 0 To grid.ColumnCount - 1
                        Dim v = grid.Cells(r, c).Value
                        If v Is Nothing Then Continue For
                        ws.Cell(r + 1 + offset, c + 1).Value = XLCellValue.FromObject(v)
                    Next
                Next
                For c = 0 To grid.ColumnCount - 1
                    If grid.Columns(c).Width > 0 Then ws.Column(c + 1).Width = grid.Columns(c).Width / 7
                Next
                ' Through a stream, since ClosedXML refuses a file name with another extension than its own (the program's .xls).
                Using fs As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
                    wb.SaveAs(fs)
                End Using
            End Using
        End Sub

    End Module

End Namespace
