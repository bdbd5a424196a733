' Part of the FarPoint Spread stand-in: prints a sheet to a PDF file as a plain table of its texts with PDFsharp, in the
' Japanese gothic of SpreadPdfFont, with the PdfSecurity passwords and permissions of its PrintInfo. A formula cell
' prints its value, as ClosedXML computes it in the book of the sheet's spread.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace FarPoint.Win.Spread

    Friend Module SpreadPdf

        ' The sheets go into one document, each from a new page; the first sheet's PrintInfo gives the security.
        Public Sub Save(sheets As IEnumerable(Of SheetView), fileName As String)
            Dim doc As New PdfDocument()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New SpreadPdfFont()
            Dim font As New XFont(SpreadPdfFont.FaceName, 8)
            Dim info As PrintInfo = Nothing
            Dim books As New Dictionary(Of IList(Of SheetView), ClosedXML.Excel.XLWorkbook)
            For Each sheet In sheets
                Dim sheetInfo = sheet.PrintInfo
                Dim ws As ClosedXML.Excel.IXLWorksheet = Nothing
                If sheet.CellMap.Values.Any(Function(x) Not String.IsNullOrEmpty(x.Formula)) Then
                    Dim book As IList(Of SheetView) = If(sheet.Owner IsNot Nothing AndAlso sheet.Owner.Contains(sheet), sheet.Owner, {sheet})
                    If Not books.ContainsKey(book) Then books(book) = SpreadExcel.ToWorkbook(book)
                    ws = books(book).Worksheet(book.IndexOf(sheet) + 1)
                End If
                If info Is Nothing Then info = sheetInfo
                Dim page As PdfPage = Nothing
                Dim gfx As XGraphics = Nothing
                Dim y = 0.0
                Dim r0 = 0, r1 = sheet.RowCount - 1, c0 = 0, c1 = sheet.ColumnCount - 1
                ' PageRange and CurrentPage print the whole sheet here, unlike Spread, which
                ' limits printing to those pages.
                If sheetInfo.PrintType = PrintType.CellRange Then
                    r0 = sheetInfo.RowStart : r1 = Math.Min(sheetInfo.RowEnd, r1) : c0 = sheetInfo.ColStart : c1 = Math.Min(sheetInfo.ColEnd, c1)
                End If
                Dim zoom = If(sheetInfo.ZoomFactor > 0, sheetInfo.ZoomFactor, 1.0F)
                ' A fixed margin of 36 points is used, and PrintInfo.Margin, the row and column
                ' headers and any page header or footer are not printed, unlike Spread, which lays
                ' the page out from PrintInfo.
                Const margin = 36.0
                For r = r0 To r1
                    If Not sheet.Rows(r).Visible Then Continue For
                    Dim h = sheet.Rows(r).Height * 72 / 96 * zoom
                    If page Is Nothing OrElse y + h > page.Height.Point - margin Then
                        If gfx IsNot Nothing Then gfx.Dispose()
                        page = doc.AddPage()
                        If sheetInfo.Orientation = PrintOrientation.Landscape Then page.Orientation = PdfSharp.PageOrientation.Landscape
                        gfx = XGraphics.FromPdfPage(page)
                        y = margin
                    End If
                    Dim x = margin
                    For c = c0 To c1
                        If Not sheet.Columns(c).Visible Then Continue For
                        Dim w = sheet.Columns(c).Width * 72 / 96 * zoom
                        If sheetInfo.ShowGrid Then gfx.DrawRectangle(XPens.LightGray, x, y, w, h)
                        Dim cell = sheet.Cells(r, c)
                        Dim text = If(ws IsNot Nothing AndAlso Not String.IsNullOrEmpty(cell.Formula), ws.Cell(r + 1, c + 1).Value.ToString(), cell.Text)
                        ' A span is not merged: each cell draws its own text clipped to its own
                        ' column, unlike Spread, which prints a spanned cell as one block.
                        gfx.DrawString(text, font, XBrushes.Black, New XRect(x + 1, y, Math.Max(w - 2, 1), h), XStringFormats.CenterLeft)
                        x += w
                    Next
                    y += h
                Next
                If gfx IsNot Nothing Then gfx.Dispose()
            Next
            For Each wb In books.Values
                wb.Dispose()
            Next
            If doc.PageCount = 0 Then doc.AddPage()
            If info IsNot Nothing AndAlso info.PdfSecurity IsNot Nothing Then
                Dim s = doc.SecuritySettings
                s.OwnerPassword = info.PdfSecurity.OwnerPassword
                s.UserPassword = info.PdfSecurity.UserPassword
                Dim p = info.PdfSecurity.Permissions
                s.PermitPrint = (p And FarPoint.PDF.PdfPermissions.AllowPrint) <> 0
                s.PermitFullQualityPrint = s.PermitPrint
                s.PermitModifyDocument = (p And FarPoint.PDF.PdfPermissions.AllowModify) <> 0
                s.PermitExtractContent = (p And FarPoint.PDF.PdfPermissions.AllowCopy) <> 0
                s.PermitAnnotations = (p And FarPoint.PDF.PdfPermissions.AllowAnnotations) <> 0
            End If
            Try
                doc.Save(fileName)
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' A file that cannot be written (in use, read-only, folder missing): the IO error as the InnerException.
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

    End Module

End Namespace
