Imports FarPoint.Win.Spread
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace SkClasses.Win.SkGcSpread

    ''' <summary>Prints an Excel workbook to one PDF file through the spread control (FpSpread), sheet by sheet.</summary>
    Public Class SKGcSpreadPDFPrint

        ''' <summary>
        ''' Prints every sheet of strExcelFile, at intZoom percent and in landscape where lstLandscape says so
        ''' (portrait for sheets it has no entry for), into the PDF strPdfFile (replaced when it exists).
        ''' </summary>
        Public Function PDFPrintFromExcel(ByVal strExcelFile As String, ByVal strPdfFile As String, ByVal intZoom As Integer,
                                          ByVal lstLandscape As List(Of Boolean)) As Boolean
            Dim parts As New List(Of String)
            Try
                Using spread As New FpSpread
                    spread.OpenExcel(strExcelFile)
                    For i As Integer = 0 To spread.Sheets.Count - 1
                        Dim sheet = spread.Sheets(i)
                        Dim part As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & ".pdf")
                        With sheet.PrintInfo
                            .Orientation = If(lstLandscape IsNot Nothing AndAlso i < lstLandscape.Count AndAlso lstLandscape(i), PrintOrientation.Landscape, PrintOrientation.Portrait)
                            .ZoomFactor = CSng(intZoom / 100)
                            .PrintToPdf = True
                            .PdfFileName = part
                        End With
                        spread.PrintSheet(i)
                        If System.IO.File.Exists(part) Then parts.Add(part)
                    Next
                End Using
                Using doc As New PdfDocument
                    For Each part In parts
                        Using src = PdfReader.Open(part, PdfDocumentOpenMode.Import)
                            For Each page As PdfPage In src.Pages
                                doc.AddPage(page)
                            Next
                        End Using
                    Next
                    If doc.PageCount = 0 Then Return False
                    If System.IO.File.Exists(strPdfFile) Then System.IO.File.Delete(strPdfFile)
                    doc.Save(strPdfFile)
                End Using
                Return True
            Finally
                For Each part In parts
                    Try
                        System.IO.File.Delete(part)
                    Catch ex As System.IO.IOException
                    End Try
                Next
            End Try
        End Function

    End Class

End Namespace
