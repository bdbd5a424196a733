' Stand-in for FarPoint Spread for Windows Forms: SheetView, one sheet with its cells, rows, columns and print
' settings (kept as plain state).
Namespace FarPoint.Win.Spread

    Public Class SheetView

        Friend ReadOnly CellMap As New Dictionary(Of Long, Cell)
        Friend Owner As SheetViewCollection

        ' This sheet seen through the GrapeCity.Spreadsheet worksheet API.
        Public Function AsWorksheet() As GrapeCity.Spreadsheet.IWorksheet
            Return New SheetWorksheet(Me)
        End Function

        Public Sub New()
            Cells = New Cells(Me)
            Rows = New Rows(Me)
            Columns = New Columns(Me)
        End Sub

        Public Sub New(sheetName As String)
            Me.New()
            Me.SheetName = sheetName
        End Sub

        Public Property SheetName As String = "Sheet1"
        Public Property RowCount As Integer
        Public Property ColumnCount As Integer
        Public Property PrintInfo As New PrintInfo()
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property Columns As Columns
        Public Property Visible As Boolean = True
        Public Property Protect As Boolean
        Public Property ColumnHeaderVisible As Boolean = True
        Public Property RowHeaderVisible As Boolean = True

        ''' <summary>
        ''' A cell is added and RowCount and ColumnCount grow on any access through this method, so
        ''' reading with GetValue or GetText past the end enlarges the sheet here, unlike Spread,
        ''' where reading a cell leaves the counts alone.
        ''' </summary>
        Friend Function GetCell(row As Integer, column As Integer) As Cell
            Dim k = CLng(row) * 100000L + column
            Dim c As Cell = Nothing
            If Not CellMap.TryGetValue(k, c) Then
                c = New Cell(Me, row, column)
                CellMap(k) = c
                If row >= RowCount Then RowCount = row + 1
                If column >= ColumnCount Then ColumnCount = column + 1
            End If
            Return c
        End Function

        Public Function GetValue(row As Integer, column As Integer) As Object
            Return GetCell(row, column).Value
        End Function

        Public Sub SetValue(row As Integer, column As Integer, value As Object)
            GetCell(row, column).Value = value
        End Sub

        Public Function GetText(row As Integer, column As Integer) As String
            Return GetCell(row, column).Text
        End Function

        Public Sub SetText(row As Integer, column As Integer, value As String)
            GetCell(row, column).Text = value
        End Sub

        Public Sub AddSpanCell(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Dim c = GetCell(row, column)
            c.RowSpan = rowCount
            c.ColumnSpan = columnCount
        End Sub

        Public Property AutoCalculation As Boolean = True
        Public ReadOnly Property RowPageBreaks As New HashSet(Of Integer)

        Public Sub SetRowPageBreak(row As Integer, value As Boolean)
            If value Then RowPageBreaks.Add(row) Else RowPageBreaks.Remove(row)
        End Sub

        Public Sub RemoveSpanCell(row As Integer, column As Integer)
            Dim c = GetCell(row, column)
            c.RowSpan = 1
            c.ColumnSpan = 1
        End Sub

        ' Removes count rows from row, moving the rows below up.
        Public Sub RemoveRows(row As Integer, count As Integer)
            ' Row heights, hidden rows and page breaks stay at their old indexes here, unlike
            ' Spread, where they move up with the removed rows.
            Dim moved As New List(Of Cell)
            For Each kv In CellMap.ToList()
                Dim c = kv.Value
                CellMap.Remove(kv.Key)
                If c.Row.Index >= row AndAlso c.Row.Index < row + count Then Continue For
                If c.Row.Index >= row + count Then c.MoveTo(c.Row.Index - count)
                moved.Add(c)
            Next
            For Each c In moved
                CellMap(CLng(c.Row.Index) * 100000L + c.Column.Index) = c
            Next
            RowCount = Math.Max(0, RowCount - count)
        End Sub

        Public ReadOnly Property CustomNames As New Dictionary(Of String, String)

        Public Sub RemoveCustomName(name As String)
            CustomNames.Remove(name)
        End Sub

    End Class

End Namespace
