' Stand-in for Microsoft.Office.Interop.Excel (Excel is a host program not present here): Borders, a range's border
' lines (plain state).
Namespace Microsoft.Office.Interop.Excel

    Public Class Borders

        Private ReadOnly _items As New Dictionary(Of XlBordersIndex, Border)

        Default Public ReadOnly Property Item(index As XlBordersIndex) As Border
            Get
                If Not _items.ContainsKey(index) Then _items(index) = New Border()
                Return _items(index)
            End Get
        End Property

        ' Setting these sets every line of the range.
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property Color As Object

    End Class

End Namespace
