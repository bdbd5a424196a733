' Stand-in for GrapeCity SpreadGrid for WPF: ComboBoxValueType (enumeration; members as the project's code names them).
Namespace GrapeCity.Windows.SpreadGrid

    Public Enum ComboBoxValueType
        SelectedValue
        Text
        SelectedIndex
        SelectedItem
    End Enum

End Namespace
