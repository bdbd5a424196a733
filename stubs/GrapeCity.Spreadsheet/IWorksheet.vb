' Stand-in for GrapeCity.Spreadsheet (the worksheet API of GrapeCity/FarPoint Spread): IWorksheet, a worksheet seen
' through that API; the project copies a sheet with it (FarPoint's SheetView.AsWorksheet gives one).
Namespace GrapeCity.Spreadsheet

    Public Interface IWorksheet

        ReadOnly Property Name As String

        ' Copies this worksheet into its workbook at the given sheet index.
        Sub Copy(index As Integer)

    End Interface

End Namespace
