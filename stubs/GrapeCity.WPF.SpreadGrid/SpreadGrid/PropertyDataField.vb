' Stand-in for GrapeCity SpreadGrid for WPF: PropertyDataField, a column's data field given as a property name of
' the row's item (also what a DataField="Name" attribute in XAML gives).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class PropertyDataField
        Inherits DataField

        Public Sub New()
        End Sub

        Public Sub New([property] As String)
            Me.Property = [property]
        End Sub

        Public Property [Property] As String

    End Class

End Namespace
