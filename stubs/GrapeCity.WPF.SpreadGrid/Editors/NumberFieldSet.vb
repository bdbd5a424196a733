' Stand-in for GrapeCity SpreadGrid for WPF: NumberFieldSet, the input format of a number cell given as a pattern string (kept as given).
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class NumberFieldSet

        Public Sub New()
        End Sub

        Public Sub New(pattern As String)
            Me.Pattern = pattern
        End Sub

        Public Property Pattern As String

        Public ReadOnly Property IntegerPart As New NumberIntegerPartField()

    End Class

End Namespace
