' Stand-in for GrapeCity SpreadGrid for WPF: RadioGroupCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class RadioGroupCellType
        Inherits CellType

        Public ReadOnly Property Items As New List(Of Object)
        Public Property Orientation As Orientation
        Public Property ItemsSource As IEnumerable
        Public Property SelectedValuePath As String
        Public Property DisplayMemberPath As String

    End Class

End Namespace
