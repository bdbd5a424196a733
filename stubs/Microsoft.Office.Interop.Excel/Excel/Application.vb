' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Application, the Excel
' program. It keeps plain state (open workbooks, settings); no real Excel work is done.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application

        ' Events the code handles: a workbook about to close (Cancel keeps it open), a workbook losing focus,
        ' a cell change on a sheet. Close raises the first two; nothing edits cells here, so SheetChange stays quiet.
        Public Event WorkbookBeforeClose(Wb As Workbook, ByRef Cancel As Boolean)
        Public Event WorkbookDeactivate(Wb As Workbook)
        Public Event SheetChange(Sh As Object, Target As Range)

        ''' <summary>Raised by Workbook.Close: False when a handler cancels the close.</summary>
        Friend Function OnWorkbookClosing(wb As Workbook) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent WorkbookBeforeClose(wb, cancel)
            If cancel Then Return False
            RaiseEvent WorkbookDeactivate(wb)
            Return True
        End Function

        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public ReadOnly Property Windows As New Windows()
        Public Property Visible As Boolean
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property DefaultSaveFormat As XlFileFormat = XlFileFormat.xlOpenXMLWorkbook
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        ' The folder Excel runs from; none here.
        Public ReadOnly Property Path As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                If Workbooks.Count = 0 Then Return Nothing
                Return Workbooks(Workbooks.Count)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWorkbook?.Sheets
            End Get
        End Property

        Public ReadOnly Property Dialogs(index As XlBuiltInDialog) As Dialog
            Get
                Return New Dialog()
            End Get
        End Property

        ' The save dialog of Excel: none here, so nothing is chosen (Excel gives False then).
        Public Function GetSaveAsFilename(Optional initialFilename As Object = Nothing, Optional fileFilter As Object = Nothing,
                                          Optional filterIndex As Object = Nothing, Optional title As Object = Nothing,
                                          Optional buttonText As Object = Nothing) As Object
            Return False
        End Function

        Public Function CentimetersToPoints(centimeters As Double) As Double
            Return centimeters * 72 / 2.54
        End Function

        Public Sub Quit()
            Workbooks.Close()
        End Sub

    End Class

End Namespace
