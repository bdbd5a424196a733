' Stand-in for GrapeCity SpreadGrid for WPF: BindingDataField, a column's data field given as a binding.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class BindingDataField
        Inherits DataField

        Public Sub New()
        End Sub

        Public Sub New(binding As BindingBase)
            Me.Binding = binding
        End Sub

        Public Property Binding As BindingBase

    End Class

End Namespace
