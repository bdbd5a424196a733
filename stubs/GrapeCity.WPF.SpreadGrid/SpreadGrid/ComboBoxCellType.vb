' Stand-in for GrapeCity SpreadGrid for WPF: ComboBoxCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ComboBoxCellType
        Inherits CellType

        Public Property ItemsSource As IEnumerable
        Public Property ContentPath As String
        Public Property SelectedValuePath As String
        Public Property IsEditable As Boolean
        Public Property DropDownWidth As Double
        Public Property DropDownButtonVisibility As CellButtonVisibility
        Public Property SpinButtonVisibility As CellButtonVisibility
        Public Property UseMultipleColumn As Boolean
        Public Property AutoGenerateColumns As Boolean = True
        Public Property ValueType As ComboBoxValueType
        Public Property ItemTemplate As DataTemplate
        Public Property MaxDropDownItems As Integer = 8
        Public Property AutoOpenDropDown As Boolean
        Public ReadOnly Property Items As New List(Of Object)

    End Class

End Namespace
