' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Workbooks, the open
' workbooks (plain list; opening records the file name only).
Imports System.Collections

Namespace Microsoft.Office.Interop.Excel

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly _app As Application
        Private ReadOnly _books As New List(Of Workbook)

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _books.Count
            End Get
        End Property

        ' 1-based, by index or by workbook name.
        Default Public ReadOnly Property Item(index As Object) As Workbook
            Get
                If TypeOf index Is String Then Return _books.FirstOrDefault(Function(b) b.Name = CStr(index))
                Return _books(CInt(index) - 1)
            End Get
        End Property

        Public Function Open(filename As String, ParamArray args As Object()) As Workbook
            Dim wb As New Workbook(_app, filename)
            _books.Add(wb)
            Return wb
        End Function

        Public Function Add(Optional template As Object = Nothing) As Workbook
            Dim wb As New Workbook(_app, Nothing)
            _books.Add(wb)
            Return wb
        End Function

        Public Sub Close()
            _books.Clear()
        End Sub

        Friend Sub Remove(wb As Workbook)
            _books.Remove(wb)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _books.GetEnumerator()
        End Function

    End Class

End Namespace
