' Part of the GrapeCity SpreadGrid stand-in: GcSpreadGrid.SavePdf draws the cells' texts as a plain table with PDFsharp,
' in the Japanese gothic of the FarPoint stand-in's SpreadPdfFont (linked into this project).
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace GrapeCity.Windows.SpreadGrid

    Friend Module PdfOut

        Public Sub Save(grid As GcSpreadGrid, stream As System.IO.Stream, settings As PrintSettings)
            Dim doc As New PdfDocument()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New Global.FarPoint.Win.Spread.SpreadPdfFont()
            Dim font As New XFont(Global.FarPoint.Win.Spread.SpreadPdfFont.FaceName, 8)
            Dim page As PdfPage = Nothing
            Dim gfx As XGraphics = Nothing
            Dim y = 0.0
            ' A fixed 36-point margin on every side; unlike the real SavePdf, no margin, header,
            ' footer or zoom from the settings is applied.
            Const margin = 36.0
            For r = 0 To grid.RowCount - 1
                If Not grid.Rows(r).IsVisible OrElse grid.Rows(r).FilteredOut Then Continue For
                Dim h = Math.Max(grid.Rows(r).Height * 72 / 96, 10)
                If page Is Nothing OrElse y + h > page.Height.Point - margin Then
                    If gfx IsNot Nothing Then gfx.Dispose()
                    page = doc.AddPage()
                    If settings IsNot Nothing AndAlso settings.PageOrientation = PrintPageOrientation.Landscape Then page.Orientation = PdfSharp.PageOrientation.Landscape
                    gfx = XGraphics.FromPdfPage(page)
                    y = margin
                End If
                Dim x = margin
                For c = 0 To grid.ColumnCount - 1
                    Dim w = grid.Columns(c).ActualWidth * 72 / 96
                    If w <= 0 Then Continue For
                    gfx.DrawRectangle(XPens.LightGray, x, y, w, h)
                    gfx.DrawString(grid.Cells(r, c).Text, font, XBrushes.Black, New XRect(x + 1, y, w - 2, h), XStringFormats.CenterLeft)
                    x += w
                Next
                y += h
            Next
            If gfx IsNot Nothing Then gfx.Dispose()
            If doc.PageCount = 0 Then doc.AddPage()
            doc.Save(stream, False)
        End Sub

    End Module

End Namespace
