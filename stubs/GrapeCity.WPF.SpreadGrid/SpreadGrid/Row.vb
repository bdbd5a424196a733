' Stand-in for GrapeCity SpreadGrid for WPF: Row, one grid row; keeps its cells and the bound item it shows.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class Row
        Inherits SpreadBand

        Friend Owner As GcSpreadGrid
        Friend ReadOnly CellMap As New Dictionary(Of Column, Cell)

        Public Property DataItem As Object

        Public ReadOnly Property Item As Object
            Get
                Return DataItem
            End Get
        End Property

        Public ReadOnly Property IsBound As Boolean
            Get
                Return DataItem IsNot Nothing
            End Get
        End Property

        Friend FilteredOut As Boolean

        Public Property Height As Double = 20
        Public Property IsVisible As Boolean = True
        Public Property IsReadOnly As Boolean
        Public Property Tag As Object
        Public Property IsNewRow As Boolean
        Public Property RowType As RowType = RowType.Data

        ' The cells of this row, one per column of the grid.
        Public ReadOnly Property Cells As List(Of Cell)
            Get
                Dim list As New List(Of Cell)
                If Owner Is Nothing Then Return list
                For c = 0 To Owner.Columns.Count - 1
                    list.Add(Owner.Cells(Index, c))
                Next
                Return list
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Rows.IndexOf(Me)
            End Get
        End Property

    End Class

End Namespace
