' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Worksheet, one sheet with
' its cell values kept as plain state.
Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet

        Friend ReadOnly Values As New Dictionary(Of Long, Object)
        Private _owner As Sheets

        Friend Sub New(owner As Sheets)
            _owner = owner
        End Sub

        Public Property Name As String
        Public ReadOnly Property PageSetup As New PageSetup()
        Public ReadOnly Property HPageBreaks As New HPageBreaks()
        Public ReadOnly Property VPageBreaks As New VPageBreaks()
        Public ReadOnly Property Shapes As New Shapes()

        ' Cells(row, column), 1-based.
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, 1048576, 16384)
            End Get
        End Property

        Public ReadOnly Property Range(cell1 As Object, Optional cell2 As Object = Nothing) As Range
            Get
                Dim a = Excel.Range.Parse(Me, cell1)
                If cell2 Is Nothing Then Return a
                Dim b = Excel.Range.Parse(Me, cell2)
                Return New Range(Me, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column),
                                 Math.Max(a.Row + a.RowCount, b.Row + b.RowCount) - Math.Min(a.Row, b.Row),
                                 Math.Max(a.Column + a.ColumnCount, b.Column + b.ColumnCount) - Math.Min(a.Column, b.Column))
            End Get
        End Property

        Public ReadOnly Property Rows(Optional index As Object = Nothing) As Range
            Get
                If index Is Nothing Then Return New Range(Me, 1, 1, 1048576, 16384)
                Return New Range(Me, CInt(index), 1, 1, 16384)
            End Get
        End Property

        Public ReadOnly Property Columns(Optional index As Object = Nothing) As Range
            Get
                If index Is Nothing Then Return New Range(Me, 1, 1, 1048576, 16384)
                If TypeOf index Is String Then Return Excel.Range.Parse(Me, index)
                Return New Range(Me, 1, CInt(index), 1048576, 1)
            End Get
        End Property

        Public Sub [Select](Optional replace As Object = Nothing)
        End Sub

        Public Sub Activate()
        End Sub

        ' Moves the sheet before the given one (or after it).
        Public Sub Move(Optional before As Object = Nothing, Optional after As Object = Nothing)
            Dim target = If(TryCast(before, Worksheet), TryCast(after, Worksheet))
            If target Is Nothing OrElse target._owner Is Nothing Then Return
            _owner.Remove(Me)
            Dim at = target._owner.IndexOf(target) + If(after IsNot Nothing, 1, 0)
            target._owner.Insert(at, Me)
            _owner = target._owner
        End Sub

        ' Copies the sheet with its values before or after the given one.
        Public Sub Copy(Optional before As Object = Nothing, Optional after As Object = Nothing)
            Dim target = If(TryCast(before, Worksheet), TryCast(after, Worksheet))
            Dim owner = If(target?._owner, _owner)
            Dim ws As New Worksheet(owner) With {.Name = Name & " (2)"}
            For Each kv In Values
                ws.Values(kv.Key) = kv.Value
            Next
            Dim at = If(target Is Nothing, owner.Count, owner.IndexOf(target) + If(after IsNot Nothing, 1, 0))
            owner.Insert(at, ws)
        End Sub

        Public Sub Delete()
            _owner?.Remove(Me)
        End Sub

        Public Sub PrintOut(Optional [From] As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing,
                            Optional Preview As Object = Nothing, Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing,
                            Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing)
        End Sub

    End Class

End Namespace
