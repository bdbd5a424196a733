' Stand-in for FarPoint Spread for Windows Forms: Row, one row of a sheet (height and visibility kept per sheet).
Namespace FarPoint.Win.Spread

    Public Class Row

        Private ReadOnly _sheet As SheetView

        Friend Sub New(sheet As SheetView, index As Integer)
            _sheet = sheet
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        Public Property Height As Single
            Get
                Return _sheet.Rows.GetHeight(Index)
            End Get
            Set(value As Single)
                _sheet.Rows.SetHeight(Index, value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _sheet.Rows.GetVisible(Index)
            End Get
            Set(value As Boolean)
                _sheet.Rows.SetVisible(Index, value)
            End Set
        End Property

    End Class

End Namespace
