' Stand-in for FarPoint Spread for Windows Forms: Rows, a sheet's rows (heights and visibility).
Namespace FarPoint.Win.Spread

    Public Class Rows

        Private ReadOnly _sheet As SheetView
        Private ReadOnly _height As New Dictionary(Of Integer, Single)
        Private ReadOnly _hidden As New HashSet(Of Integer)

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        ''' <summary>
        ''' Default has no sheet here, so its Height or Visible throws, and unset rows stay at a
        ''' fixed 20; in FarPoint, Default.Height sets them.
        ''' </summary>
        Public Property [Default] As New Row(Nothing, -1)

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(_sheet, index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _sheet.RowCount
            End Get
        End Property

        Friend Function GetHeight(i As Integer) As Single
            Dim h As Single
            If _height.TryGetValue(i, h) Then Return h
            Return 20
        End Function

        Friend Sub SetHeight(i As Integer, h As Single)
            _height(i) = h
        End Sub

        Friend Function GetVisible(i As Integer) As Boolean
            Return Not _hidden.Contains(i)
        End Function

        Friend Sub SetVisible(i As Integer, v As Boolean)
            If v Then _hidden.Remove(i) Else _hidden.Add(i)
        End Sub

    End Class

End Namespace
