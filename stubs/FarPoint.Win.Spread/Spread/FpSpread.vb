' Stand-in for FarPoint Spread for Windows Forms: FpSpread, the spreadsheet control. A plain WinForms control that
' keeps its sheets (SheetView) and their cells; Excel files go through ClosedXML, PDF output through PDFsharp.
Imports System.Windows.Forms

Namespace FarPoint.Win.Spread

    Public Class FpSpread
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(behaviors As LegacyBehaviors)
        End Sub

        ' The form designer's constructor: the second argument is the designer's saved sheet state, which the stand-in
        ' does not read; sheets are made as GetSheet asks for them.
        Public Sub New(behaviors As LegacyBehaviors, designerState As Object)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Sheets As New SheetViewCollection()

        Public ReadOnly Property ActiveSheet As SheetView
            Get
                If Sheets.Count = 0 Then Return Nothing
                Return Sheets(Math.Min(ActiveSheetIndex, Sheets.Count - 1))
            End Get
        End Property

        Public Property ActiveSheetIndex As Integer
        Public Property AllowCellOverflow As Boolean
        Public Property ShowBorder As Boolean
        Public Property ZoomFactor As Single = 1

        ' The sheet at index; sheets up to it are made when missing (as the form designer's code expects).
        Public Function GetSheet(index As Integer) As SheetView
            While Sheets.Count <= index
                Sheets.Add(New SheetView("Sheet" & (Sheets.Count + 1)))
            End While
            Return Sheets(index)
        End Function

        ' Clears every sheet back to an empty spread.
        Public Sub Reset()
            Sheets.Clear()
        End Sub

        ' Reads every sheet of an xlsx file (values, row heights, column widths).
        Public Function OpenExcel(fileName As String, Optional flags As FarPoint.Excel.ExcelOpenFlags = Nothing) As Boolean
            SpreadExcel.Open(Me, fileName)
            Return True
        End Function

        Public Function SaveExcel(fileName As String, Optional flags As FarPoint.Excel.ExcelSaveFlags = Nothing) As Boolean
            Try
                SpreadExcel.Save(Me, fileName)
            Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' A file that cannot be written (in use, read-only, folder missing): the IO error as the InnerException.
                Throw New Exception(ex.Message, ex)
            End Try
            Return True
        End Function

        ' Prints a sheet (index -1: every sheet): to the PDF file its PrintInfo names when PrintToPdf is set (PDFsharp);
        ' sheets naming the same file share one document. No printer is driven here.
        Public Sub PrintSheet(sheet As Integer)
            If sheet = -1 Then
                For Each g In Enumerable.Range(0, Sheets.Count).Select(Function(i) Sheets(i)).
                        Where(Function(s) s.PrintInfo IsNot Nothing AndAlso s.PrintInfo.PrintToPdf AndAlso Not String.IsNullOrEmpty(s.PrintInfo.PdfFileName)).
                        GroupBy(Function(s) s.PrintInfo.PdfFileName)
                    SpreadPdf.Save(g, g.Key)
                Next
            Else
                PrintSheet(Sheets(sheet))
            End If
        End Sub

        Public Sub PrintSheet(sheet As SheetView)
            If sheet.PrintInfo IsNot Nothing AndAlso sheet.PrintInfo.PrintToPdf AndAlso Not String.IsNullOrEmpty(sheet.PrintInfo.PdfFileName) Then
                SpreadPdf.Save({sheet}, sheet.PrintInfo.PdfFileName)
            End If
        End Sub

    End Class

End Namespace
