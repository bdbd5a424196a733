' Stand-in for GrapeCity SpreadGrid for WPF: DateDisplayFieldSet, the display format of a date cell given as a pattern string (kept as given).
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class DateDisplayFieldSet

        Public Sub New()
        End Sub

        Public Sub New(pattern As String)
            Me.Pattern = pattern
        End Sub

        Public Property Pattern As String

    End Class

End Namespace
