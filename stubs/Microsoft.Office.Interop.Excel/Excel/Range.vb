' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Range, a block of cells of
' a worksheet; values are kept on the sheet as plain state, formatting as plain properties.
Imports System.Collections
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Range
        Implements IEnumerable

        Private ReadOnly _sheet As Worksheet

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            _sheet = sheet
            Me.Row = row
            Me.Column = column
            Me.RowCount = rowCount
            Me.ColumnCount = columnCount
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Friend ReadOnly Property RowCount As Integer
        Friend ReadOnly Property ColumnCount As Integer

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return _sheet
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return RowCount * ColumnCount
            End Get
        End Property

        Private Shared Function Key(r As Integer, c As Integer) As Long
            Return CLng(r) * 100000L + c
        End Function

        ' One value for a single cell, an Object(1 To rows, 1 To columns) array for a block.
        Public Property Value(Optional rangeValueDataType As Object = Nothing) As Object
            Get
                If RowCount = 1 AndAlso ColumnCount = 1 Then
                    Dim v As Object = Nothing
                    _sheet.Values.TryGetValue(Key(Row, Column), v)
                    Return v
                End If
                Dim arr = Array.CreateInstance(GetType(Object), New Integer() {RowCount, ColumnCount}, New Integer() {1, 1})
                For r = 0 To RowCount - 1
                    For c = 0 To ColumnCount - 1
                        Dim v As Object = Nothing
                        _sheet.Values.TryGetValue(Key(Row + r, Column + c), v)
                        arr.SetValue(v, r + 1, c + 1)
                    Next
                Next
                Return arr
            End Get
            Set(value As Object)
                ' A 1-D array is stored whole in every cell, and cells past a smaller 2-D array
                ' get Nothing; Excel spreads a 1-D array along a row and gives #N/A past the
                ' array.
                Dim arr = TryCast(value, Array)
                For r = 0 To RowCount - 1
                    For c = 0 To ColumnCount - 1
                        Dim v = value
                        If arr IsNot Nothing AndAlso arr.Rank = 2 Then
                            Dim ri = arr.GetLowerBound(0) + r, ci = arr.GetLowerBound(1) + c
                            v = If(ri <= arr.GetUpperBound(0) AndAlso ci <= arr.GetUpperBound(1), arr.GetValue(ri, ci), Nothing)
                        End If
                        _sheet.Values(Key(Row + r, Column + c)) = v
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same as Value here, with none of the date or currency conversion to Double that Excel's
        ''' Value2 does.
        ''' </summary>
        Public Property Value2 As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        ''' <summary>
        ''' Formula text is kept as the cell value and never calculated, unlike Excel.
        ''' </summary>
        Public Property Formula As Object
            Get
                Return Value
            End Get
            Set(v As Object)
                Value = v
            End Set
        End Property

        ''' <summary>
        ''' NumberFormat is ignored, unlike Excel's formatted Text.
        ''' </summary>
        Public ReadOnly Property Text As Object
            Get
                Dim v = Value
                Return If(v Is Nothing, "", v.ToString())
            End Get
        End Property

        ' Cells(row, column) relative to this range, 1-based.
        Public ReadOnly Property Cells(Optional rowIndex As Object = Nothing, Optional columnIndex As Object = Nothing) As Range
            Get
                If rowIndex Is Nothing Then Return Me
                ' A single index moves down rows only, while Excel counts it across the range's
                ' columns first.
                Return New Range(_sheet, Row + CInt(rowIndex) - 1, Column + If(columnIndex Is Nothing, 0, CInt(columnIndex) - 1), 1, 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(rowIndex As Object, Optional columnIndex As Object = Nothing) As Range
            Get
                Return Cells(rowIndex, columnIndex)
            End Get
        End Property

        Public Function Resize(Optional rowSize As Object = Nothing, Optional columnSize As Object = Nothing) As Range
            Return New Range(_sheet, Row, Column, If(rowSize Is Nothing, RowCount, CInt(rowSize)), If(columnSize Is Nothing, ColumnCount, CInt(columnSize)))
        End Function

        Public Function Offset(Optional rowOffset As Object = Nothing, Optional columnOffset As Object = Nothing) As Range
            Return New Range(_sheet, Row + If(rowOffset Is Nothing, 0, CInt(rowOffset)), Column + If(columnOffset Is Nothing, 0, CInt(columnOffset)), RowCount, ColumnCount)
        End Function

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(_sheet, Row, 1, RowCount, 16384)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(_sheet, 1, Column, 1048576, ColumnCount)
            End Get
        End Property

        Public ReadOnly Property Address(Optional rowAbsolute As Object = Nothing, Optional columnAbsolute As Object = Nothing, Optional referenceStyle As Object = Nothing, Optional external As Object = Nothing, Optional relativeTo As Object = Nothing) As String
            Get
                ' The arguments are ignored, so the result is always absolute A1 style.
                Dim a = "$" & ColumnName(Column) & "$" & Row
                If RowCount = 1 AndAlso ColumnCount = 1 Then Return a
                Return a & ":$" & ColumnName(Column + ColumnCount - 1) & "$" & (Row + RowCount - 1)
            End Get
        End Property

        ''' <summary>
        ''' These are held per Range object, and indexed Cells, Offset and Resize make new ones, so
        ''' formatting is not kept on the cells as it is in Excel.
        ''' </summary>
        Public ReadOnly Property Borders As New Borders()
        Public ReadOnly Property Font As New Font()
        Public ReadOnly Property Interior As New Interior()
        Public Property MergeCells As Object = False
        Public Property HorizontalAlignment As Object
        Public Property VerticalAlignment As Object
        Public Property NumberFormat As Object
        Public Property NumberFormatLocal As Object
        Public Property ColumnWidth As Object
        Public Property RowHeight As Object
        Public Property WrapText As Object
        Public Property ShrinkToFit As Object

        ' The merged block this range belongs to: the range itself in the plain stand-in.
        Public ReadOnly Property MergeArea As Range
            Get
                Return Me
            End Get
        End Property

        Public Sub Merge(Optional across As Object = Nothing)
            MergeCells = True
        End Sub

        Public Sub UnMerge()
            MergeCells = False
        End Sub

        Public Sub [Select]()
        End Sub

        Public Sub Activate()
        End Sub

        ' Copies the values to the destination range (its top left cell).
        Public Function Copy(Optional Destination As Object = Nothing) As Object
            ' Without a destination nothing is copied, whereas Excel uses the clipboard; only
            ' values are copied, not formats.
            Dim dest = TryCast(Destination, Range)
            If dest Is Nothing Then Return True
            Dim vals As New List(Of Tuple(Of Integer, Integer, Object))
            For Each kv In _sheet.Values
                Dim r = CInt(kv.Key \ 100000L) - Row, c = CInt(kv.Key Mod 100000L) - Column
                If r >= 0 AndAlso r < RowCount AndAlso c >= 0 AndAlso c < ColumnCount Then vals.Add(Tuple.Create(r, c, kv.Value))
            Next
            For Each t In vals
                dest._sheet.Values(Key(dest.Row + t.Item1, dest.Column + t.Item2)) = t.Item3
            Next
            Return True
        End Function

        Public Sub ClearContents()
            Value = Nothing
        End Sub

        Public Sub Clear()
            Value = Nothing
        End Sub

        ' Removes the cells, moving the cells below up (or the cells to the right left).
        Public Sub Delete(Optional shift As Object = Nothing)
            ' No shift means shift up here, whereas Excel picks the direction from the range's
            ' shape.
            Dim toLeft = shift IsNot Nothing AndAlso CInt(shift) = XlDeleteShiftDirection.xlShiftToLeft
            Move(If(toLeft, 0, -RowCount), If(toLeft, -ColumnCount, 0), toLeft)
        End Sub

        ' Inserts empty cells here, moving the cells down (or right).
        Public Sub Insert(Optional shift As Object = Nothing, Optional copyOrigin As Object = Nothing)
            Dim toRight = shift IsNot Nothing AndAlso CInt(shift) = XlInsertShiftDirection.xlShiftToRight
            Move(If(toRight, 0, RowCount), If(toRight, ColumnCount, 0), toRight)
        End Sub

        Private Sub Move(dr As Integer, dc As Integer, sideways As Boolean)
            Dim moved As New Dictionary(Of Long, Object)
            For Each kv In _sheet.Values.ToList()
                Dim r = CInt(kv.Key \ 100000L), c = CInt(kv.Key Mod 100000L)
                Dim inBand = If(sideways, r >= Row AndAlso r < Row + RowCount AndAlso c >= Column, c >= Column AndAlso c < Column + ColumnCount AndAlso r >= Row)
                If Not inBand Then Continue For
                _sheet.Values.Remove(kv.Key)
                Dim nr = r + dr, nc = c + dc
                Dim removed = (dr < 0 AndAlso r < Row + RowCount) OrElse (dc < 0 AndAlso c < Column + ColumnCount)
                If Not removed Then moved(Key(nr, nc)) = kv.Value
            Next
            For Each kv In moved
                _sheet.Values(kv.Key) = kv.Value
            Next
        End Sub

        Public Sub PrintOut(Optional [From] As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing,
                            Optional Preview As Object = Nothing, Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing,
                            Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Range)
            ' Enumeration stops after 100000 rows, unlike Excel.
            For r = 0 To Math.Min(RowCount, 100000) - 1
                For c = 0 To Math.Min(ColumnCount, 16384) - 1
                    list.Add(New Range(_sheet, Row + r, Column + c, 1, 1))
                Next
            Next
            Return list.GetEnumerator()
        End Function

        Friend Shared Function ColumnName(column As Integer) As String
            Dim s = ""
            While column > 0
                Dim m = (column - 1) Mod 26
                s = ChrW(65 + m) & s
                column = (column - 1) \ 26
            End While
            Return s
        End Function

        Private Shared Function ColumnNumber(name As String) As Integer
            Dim n = 0
            For Each ch In name.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n
        End Function

        ' Reads "A1", "A1:C3", "D:D", "3:5" or a Range.
        Friend Shared Function Parse(sheet As Worksheet, a As Object) As Range
            If TypeOf a Is Range Then Return DirectCast(a, Range)
            ' Only single cells and rectangular A1 references are read; comma unions and defined
            ' names are not resolved as Excel resolves them.
            Dim s = CStr(a).Replace("$", "")
            Dim parts = s.Split(":"c)
            Dim p1 = Cell(parts(0))
            Dim p2 = If(parts.Length > 1, Cell(parts(1)), p1)
            Dim r1 = If(p1.Item1 = 0, 1, p1.Item1), r2 = If(p2.Item1 = 0, 1048576, p2.Item1)
            Dim c1 = If(p1.Item2 = 0, 1, p1.Item2), c2 = If(p2.Item2 = 0, 16384, p2.Item2)
            Return New Range(sheet, Math.Min(r1, r2), Math.Min(c1, c2), Math.Abs(r2 - r1) + 1, Math.Abs(c2 - c1) + 1)
        End Function

        Private Shared Function Cell(s As String) As Tuple(Of Integer, Integer)
            Dim m = Regex.Match(s.Trim(), "^([A-Za-z]*)([0-9]*)$")
            Dim col = If(m.Groups(1).Value = "", 0, ColumnNumber(m.Groups(1).Value))
            Dim row = If(m.Groups(2).Value = "", 0, Integer.Parse(m.Groups(2).Value))
            Return Tuple.Create(row, col)
        End Function

    End Class

End Namespace
