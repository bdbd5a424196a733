' Stand-in for GrapeCity SpreadGrid for WPF: CellHitTestInfo, a hit on a cell or header cell (row and column index).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CellHitTestInfo
        Inherits HitTestInfo

        Public Sub New(area As SpreadArea, rowIndex As Integer, columnIndex As Integer)
            MyBase.New(area)
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
        End Sub

        Public Property RowIndex As Integer
        Public Property ColumnIndex As Integer
        Public Property ColumnName As String

        Public ReadOnly Property CellPosition As CellPosition
            Get
                Return New CellPosition(RowIndex, ColumnIndex)
            End Get
        End Property

    End Class

End Namespace
