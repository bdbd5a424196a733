' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Windows, Excel's windows.
Namespace Microsoft.Office.Interop.Excel

    Public Class Windows

        Private ReadOnly _items As New List(Of Window) From {New Window()}

        Default Public ReadOnly Property Item(index As Object) As Window
            Get
                Return _items(CInt(index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

    End Class

End Namespace
