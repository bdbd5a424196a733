' Part of the FarPoint Spread stand-in: a SheetView seen as a GrapeCity.Spreadsheet.IWorksheet; Copy puts a copy of
' the sheet (values, spans, heights, widths, print settings) into the same FpSpread at the given index.
Namespace FarPoint.Win.Spread

    Friend Class SheetWorksheet
        Implements GrapeCity.Spreadsheet.IWorksheet

        Private ReadOnly _sheet As SheetView

        Public Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Public ReadOnly Property Name As String Implements GrapeCity.Spreadsheet.IWorksheet.Name
            Get
                Return _sheet.SheetName
            End Get
        End Property

        Public Sub Copy(index As Integer) Implements GrapeCity.Spreadsheet.IWorksheet.Copy
            If _sheet.Owner Is Nothing Then Throw New InvalidOperationException("The sheet belongs to no spread.")
            Dim copy = SheetXml.Read(SheetXml.Write(_sheet, _sheet.SheetName))
            copy.PrintInfo = _sheet.PrintInfo
            _sheet.Owner.Insert(Math.Min(index, _sheet.Owner.Count), copy)
        End Sub

    End Class

End Namespace
