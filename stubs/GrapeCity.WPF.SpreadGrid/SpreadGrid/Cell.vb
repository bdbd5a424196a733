' Stand-in for GrapeCity SpreadGrid for WPF: Cell, one grid cell. Its value is kept in the cell, or read from and
' written to the bound item of its row through its column's binding path.
Imports System.ComponentModel

Namespace GrapeCity.Windows.SpreadGrid

    Public Class Cell

        Private ReadOnly _row As Row
        Private ReadOnly _column As Column
        Private _value As Object

        Friend Sub New(row As Row, column As Column)
            _row = row
            _column = column
        End Sub

        Public ReadOnly Property RowIndex As Integer
            Get
                Return _row.Index
            End Get
        End Property

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return _column.Index
            End Get
        End Property

        Public ReadOnly Property Position As CellPosition
            Get
                Return New CellPosition(RowIndex, ColumnIndex)
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim path = _column.BindingPath()
                If path IsNot Nothing AndAlso _row.DataItem IsNot Nothing Then Return BoundValue.Read(_row.DataItem, path)
                Return _value
            End Get
            Set(value As Object)
                Dim path = _column.BindingPath()
                If path IsNot Nothing AndAlso _row.DataItem IsNot Nothing Then
                    BoundValue.Write(_row.DataItem, path, value)
                Else
                    _value = value
                End If
                If _row.Owner IsNot Nothing Then _row.Owner.OnCellValueChanged(Me)
            End Set
        End Property

        ' The value as shown: formatted with FormatString when one is set.
        Public ReadOnly Property Text As String
            Get
                Dim v = Value
                If v Is Nothing Then Return ""
                If Not String.IsNullOrEmpty(FormatString) AndAlso TypeOf v Is IFormattable Then
                    Return DirectCast(v, IFormattable).ToString(FormatString, Nothing)
                End If
                Return v.ToString()
            End Get
        End Property

        Public Property FormatString As String
        Public Property Formula As String
        Public Property CellType As CellType
        Public Property Locked As Boolean
        Public Property IsReadOnly As Boolean
        Public Property Background As Brush
        Public Property Foreground As Brush
        Public Property FontWeight As FontWeight = FontWeights.Normal
        Public Property FontSize As Double
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property Tag As Object
        Public Property ValidationErrors As New List(Of Object)

        Public ReadOnly Property Row As Row
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property Column As Column
            Get
                Return _column
            End Get
        End Property

    End Class

End Namespace
