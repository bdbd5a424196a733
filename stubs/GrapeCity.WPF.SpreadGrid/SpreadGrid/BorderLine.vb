' Stand-in for GrapeCity SpreadGrid for WPF: BorderLine, a cell border line (color and style).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class BorderLine

        Public Sub New()
        End Sub

        Public Sub New(color As Color, style As BorderLineStyle)
            Me.Color = color
            Me.Style = style
        End Sub

        Public Sub New(color As Color)
            Me.New(color, BorderLineStyle.Thin)
        End Sub

        Public Property Color As Color
        Public Property Style As BorderLineStyle

    End Class

End Namespace
