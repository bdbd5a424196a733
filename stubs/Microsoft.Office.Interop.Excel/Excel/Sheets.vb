' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Sheets, a workbook's sheets
' (plain list).
Imports System.Collections

Namespace Microsoft.Office.Interop.Excel

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly _sheets As New List(Of Worksheet)

        Public ReadOnly Property Count As Integer
            Get
                Return _sheets.Count
            End Get
        End Property

        ' 1-based, by index or by sheet name.
        Default Public ReadOnly Property Item(index As Object) As Worksheet
            Get
                ' Names match case-sensitively and a missing name gives Nothing, whereas Excel
                ' ignores case and raises an error.
                If TypeOf index Is String Then Return _sheets.FirstOrDefault(Function(s) s.Name = CStr(index))
                Return _sheets(CInt(index) - 1)
            End Get
        End Property

        Public Function Add(Optional before As Object = Nothing, Optional after As Object = Nothing, Optional count As Object = Nothing, Optional type As Object = Nothing) As Worksheet
            Dim ws As New Worksheet(Me) With {.Name = "Sheet" & (_sheets.Count + 1)}
            ' With no before or after, the sheet goes last here, whereas Excel puts it before the
            ' active sheet.
            Dim at = _sheets.Count
            If TypeOf before Is Worksheet Then at = _sheets.IndexOf(DirectCast(before, Worksheet))
            If TypeOf after Is Worksheet Then at = _sheets.IndexOf(DirectCast(after, Worksheet)) + 1
            _sheets.Insert(at, ws)
            Return ws
        End Function

        Friend Function IndexOf(ws As Worksheet) As Integer
            Return _sheets.IndexOf(ws)
        End Function

        Friend Sub Insert(index As Integer, ws As Worksheet)
            _sheets.Insert(index, ws)
        End Sub

        Friend Sub Remove(ws As Worksheet)
            _sheets.Remove(ws)
        End Sub

        Public Sub [Select](Optional replace As Object = Nothing)
        End Sub

        Public Sub PrintOut(Optional [From] As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing,
                            Optional Preview As Object = Nothing, Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing,
                            Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _sheets.GetEnumerator()
        End Function

    End Class

End Namespace
