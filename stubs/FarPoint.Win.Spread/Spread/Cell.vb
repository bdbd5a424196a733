' Stand-in for FarPoint Spread for Windows Forms: Cell, one cell (or a block of cells) of a sheet with its value and
' look kept as plain state.
Imports System.Drawing

Namespace FarPoint.Win.Spread

    ''' <summary>
    ''' Keeps one cell's value, formula and look in its own fields. A Cell made with Block set
    ''' stands for the rectangle from its Row and Column to Block(0), Block(1); its setters only
    ''' pass each value on to every cell of that rectangle through the sheet. So on a block only
    ''' Value reads back (from the top-left cell), while the other getters return the block object's
    ''' own unset fields. A single cell's formula is first converted to A1 form by ClosedXML; if
    ''' that throws, nothing is stored.
    ''' </summary>
    Public Class Cell

        Private ReadOnly _sheet As SheetView
        Friend Block As Integer()
        Private _value As Object

        Friend Sub New(sheet As SheetView, row As Integer, column As Integer)
            _sheet = sheet
            Me.Row = New Row(sheet, row)
            Me.Column = New Column(sheet, column)
        End Sub

        Public ReadOnly Property Row As Row
        Public ReadOnly Property Column As Column

        Friend Sub MoveTo(row As Integer)
            _Row = New Row(_sheet, row)
        End Sub

        ' Runs an action on every cell of a block (or on this cell).
        Private Sub ForEachCell(act As Action(Of Cell))
            If Block Is Nothing Then
                act(Me)
                Return
            End If
            For r = Row.Index To Block(0)
                For c = Column.Index To Block(1)
                    act(_sheet.GetCell(r, c))
                Next
            Next
        End Sub

        Public Property Value As Object
            Get
                If Block IsNot Nothing Then Return _sheet.GetCell(Row.Index, Column.Index).Value
                Return _value
            End Get
            Set(v As Object)
                If Block IsNot Nothing Then
                    ForEachCell(Sub(c) c.Value = v)
                Else
                    _value = v
                End If
            End Set
        End Property

        Public Property Text As String
            Get
                Dim v = Value
                Return If(v Is Nothing, "", v.ToString())
            End Get
            Set(v As String)
                Value = v
            End Set
        End Property

        Private _formula As String

        ' In R1C1 form ("RC[-2]*RC[-1]", with or without "="), as the program's writer gives it; a formula that does not
        ' parse is refused here, as the control refuses it.
        Public Property Formula As String
            Get
                Return _formula
            End Get
            Set(v As String)
                If Block Is Nothing AndAlso Not String.IsNullOrEmpty(v) Then ClosedXML.Parser.FormulaConverter.ToA1(v.TrimStart("="c), Row.Index + 1, Column.Index + 1)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.Formula = v) Else _formula = v
            End Set
        End Property

        Private _back As Color = Color.Empty
        Private _fore As Color = Color.Empty
        Private _font As Font
        Private _cellType As FarPoint.Win.Spread.CellType.ICellType
        Private _hAlign As CellHorizontalAlignment
        Private _vAlign As CellVerticalAlignment
        Private _locked As Boolean
        Private _border As FarPoint.Win.IBorder

        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(v As Color)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.BackColor = v) Else _back = v
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(v As Color)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.ForeColor = v) Else _fore = v
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(v As Font)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.Font = v) Else _font = v
            End Set
        End Property

        Public Property CellType As FarPoint.Win.Spread.CellType.ICellType
            Get
                Return _cellType
            End Get
            Set(v As FarPoint.Win.Spread.CellType.ICellType)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.CellType = v) Else _cellType = v
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return _hAlign
            End Get
            Set(v As CellHorizontalAlignment)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.HorizontalAlignment = v) Else _hAlign = v
            End Set
        End Property

        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return _vAlign
            End Get
            Set(v As CellVerticalAlignment)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.VerticalAlignment = v) Else _vAlign = v
            End Set
        End Property

        Public Property Locked As Boolean
            Get
                Return _locked
            End Get
            Set(v As Boolean)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.Locked = v) Else _locked = v
            End Set
        End Property

        Public Property Border As FarPoint.Win.IBorder
            Get
                Return _border
            End Get
            Set(v As FarPoint.Win.IBorder)
                If Block IsNot Nothing Then ForEachCell(Sub(c) c.Border = v) Else _border = v
            End Set
        End Property

        Public Property RowSpan As Integer = 1
        Public Property ColumnSpan As Integer = 1
        Public Property Note As String
        Public Property TextIndent As Integer
        Public Property Tag As Object

    End Class

End Namespace
