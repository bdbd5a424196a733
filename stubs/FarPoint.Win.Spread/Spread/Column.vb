' Stand-in for FarPoint Spread for Windows Forms: Column, one column of a sheet (width and visibility kept per sheet).
Namespace FarPoint.Win.Spread

    Public Class Column

        Private ReadOnly _sheet As SheetView

        Friend Sub New(sheet As SheetView, index As Integer)
            _sheet = sheet
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        Public Property Width As Single
            Get
                Return _sheet.Columns.GetWidth(Index)
            End Get
            Set(value As Single)
                _sheet.Columns.SetWidth(Index, value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _sheet.Columns.GetVisible(Index)
            End Get
            Set(value As Boolean)
                _sheet.Columns.SetVisible(Index, value)
            End Set
        End Property

    End Class

End Namespace
