' Stand-in for GrapeCity SpreadGrid for WPF: Cell, one grid cell. Its value is kept in the cell, or read from and
' written to the bound item of its row through its column's binding path.
Imports System.ComponentModel

Namespace GrapeCity.Windows.SpreadGrid

    Public Class Cell
        Inherits Data.SpreadElement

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
                Dim old = Me.Value
                Dim path = _column.BindingPath()
                If path IsNot Nothing AndAlso _row.DataItem IsNot Nothing Then
                    BoundValue.Write(_row.DataItem, path, value)
                Else
                    _value = value
                End If
                If _row.Owner IsNot Nothing Then _row.Owner.OnCellValueChanged(Me, old)
            End Set
        End Property

        ' The value as shown: formatted with FormatString when one is set. Setting it sets the value to the text.
        Public Property Text As String
            Set(value As String)
                Me.Value = value
            End Set
            Get
                Dim v = Value
                If v Is Nothing Then Return ""
                Dim fmt = FormatString
                If String.IsNullOrEmpty(fmt) AndAlso TypeOf InheritedCellType Is GeneralCellType Then fmt = DirectCast(InheritedCellType, GeneralCellType).FormatString
                If Not String.IsNullOrEmpty(fmt) AndAlso TypeOf v Is IFormattable Then
                    Return DirectCast(v, IFormattable).ToString(fmt, Nothing)
                End If
                Return v.ToString()
            End Get
        End Property

        Public Property FormatString As String
        Public Property Formula As String
        Public Property IsReadOnly As Boolean
        Public Property FontWeight As FontWeight = FontWeights.Normal
        Public Property FontSize As Double
        Public Property Tag As Object
        Public Property ColumnSpan As Integer = 1
        Public Property RowSpan As Integer = 1
        Public Property Focusable As Boolean = True
        Public Property FontFamily As FontFamily
        Public Property TextIndent As Double
        Public Property StyleName As String
        Public Property BorderLeft As BorderLine
        Public Property BorderTop As BorderLine
        Public Property BorderRight As BorderLine
        Public Property BorderBottom As BorderLine

        ' The style in effect for the cell (its own font settings; unset ones fall back to the grid's).
        Public ReadOnly Property InheritedStyle As StyleInfo
            Get
                Dim d = If(_row.Owner?.DefaultStyle, New StyleInfo())
                Return New StyleInfo() With {.FontFamily = If(FontFamily, d.FontFamily), .FontSize = If(FontSize > 0, FontSize, d.FontSize),
                    .FontStretch = d.FontStretch, .FontStyle = d.FontStyle, .FontWeight = If(FontWeight <> FontWeights.Normal, FontWeight, If(d.FontWeight, FontWeight)),
                    .Background = If(Background, d.Background), .Foreground = If(Foreground, d.Foreground),
                    .BorderLeft = BorderLeft, .BorderTop = BorderTop, .BorderRight = BorderRight, .BorderBottom = BorderBottom}
            End Get
        End Property

        ' The plain stand-in edits values directly, so a cell is never in edit mode.
        Public ReadOnly Property IsEditing As Boolean
            Get
                Return False
            End Get
        End Property

        ' The cell type in effect: the cell's own, else its column's.
        Public ReadOnly Property InheritedCellType As CellType
            Get
                If CellType IsNot Nothing Then Return CellType
                Return _column.CellType
            End Get
        End Property

        Private _element As SpreadGridCellElement

        ' The element that shows the cell.
        Public ReadOnly Property Element As SpreadGridCellElement
            Get
                If _element Is Nothing Then _element = New SpreadGridCellElement() With {.Row = RowIndex, .Column = ColumnIndex}
                Return _element
            End Get
        End Property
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
