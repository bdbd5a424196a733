' Stand-in for GrapeCity SpreadGrid for WPF: NumberCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class NumberCellType
        Inherits CellType

        Public Property SpinButtonVisibility As CellButtonVisibility
        Public Property DropDownButtonVisibility As CellButtonVisibility
        Public Property DisplayFieldSet As Editors.NumberDisplayFieldSet
        Public Property FieldSet As Editors.NumberFieldSet
        Public Property NegativeForeground As Brush
        Public Property AllowDeleteToNull As Boolean
        Public Property AutoOpenDropDown As Boolean
        Public Property MaxValue As Decimal = Decimal.MaxValue
        Public Property MinValue As Decimal = Decimal.MinValue

    End Class

End Namespace
