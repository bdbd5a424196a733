' Stand-in for GrapeCity SpreadGrid for WPF: CellPosition, a row and column index pair.
Namespace GrapeCity.Windows.SpreadGrid

    Public Structure CellPosition

        Public Sub New(row As Integer, column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub

        Public Sub New(row As Integer, columnName As String)
            Me.Row = row
            Me.Column = -1
            Me.ColumnName = columnName
        End Sub

        Public Property Row As Integer
        Public Property Column As Integer
        Public Property ColumnName As String

        Public Shared ReadOnly Property Empty As CellPosition
            Get
                Return New CellPosition(-1, -1)
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Row < 0 AndAlso Column < 0
            End Get
        End Property

        Public Shared Operator =(a As CellPosition, b As CellPosition) As Boolean
            Return a.Row = b.Row AndAlso a.Column = b.Column AndAlso a.ColumnName = b.ColumnName
        End Operator

        Public Shared Operator <>(a As CellPosition, b As CellPosition) As Boolean
            Return Not a = b
        End Operator

    End Structure

End Namespace
