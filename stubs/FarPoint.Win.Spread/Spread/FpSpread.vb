' Stand-in for FarPoint Spread for Windows Forms: FpSpread, the spreadsheet control. A plain WinForms control that
' keeps its sheets (SheetView) and their cells; Excel files go through ClosedXML, PDF output through PDFsharp.
Imports System.Windows.Forms

Namespace FarPoint.Win.Spread

    Public Class FpSpread
        Inherits Control

        Public Sub New()
        End Sub

        Public Sub New(behaviors As LegacyBehaviors)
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

        Public Function GetSheet(index As Integer) As SheetView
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
            SpreadExcel.Save(Me, fileName)
            Return True
        End Function

        ' Prints a sheet: to the PDF file its PrintInfo names when PrintToPdf is set (PDFsharp); no printer is driven here.
        Public Sub PrintSheet(sheet As Integer)
            PrintSheet(Sheets(sheet))
        End Sub

        Public Sub PrintSheet(sheet As SheetView)
            If sheet.PrintInfo IsNot Nothing AndAlso sheet.PrintInfo.PrintToPdf AndAlso Not String.IsNullOrEmpty(sheet.PrintInfo.PdfFileName) Then
                SpreadPdf.Save(sheet, sheet.PrintInfo.PdfFileName)
            End If
        End Sub

    End Class

End Namespace
