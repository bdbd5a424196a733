' Stand-in for FarPoint Spread for Windows Forms: Columns, a sheet's columns (widths and visibility).
Namespace FarPoint.Win.Spread

    ''' <summary>
    ''' Widths and hidden columns are kept by index in this stub; a column never set is 64 wide and
    ''' visible.
    ''' </summary>
    Public Class Columns

        Private ReadOnly _sheet As SheetView
        Private ReadOnly _width As New Dictionary(Of Integer, Single)
        Private ReadOnly _hidden As New HashSet(Of Integer)

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Public Property [Default] As New Column(Nothing, -1)

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(_sheet, index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _sheet.ColumnCount
            End Get
        End Property

        Friend Function GetWidth(i As Integer) As Single
            Dim h As Single
            If _width.TryGetValue(i, h) Then Return h
            Return 64
        End Function

        Friend Sub SetWidth(i As Integer, h As Single)
            _width(i) = h
        End Sub

        Friend Function GetVisible(i As Integer) As Boolean
            Return Not _hidden.Contains(i)
        End Function

        Friend Sub SetVisible(i As Integer, v As Boolean)
            If v Then _hidden.Remove(i) Else _hidden.Add(i)
        End Sub

    End Class

End Namespace
