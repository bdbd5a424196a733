' Stand-in for GrapeCity SpreadGrid for WPF: ComboBoxEditElement, the editor a ComboBoxCellType shows.
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class ComboBoxEditElement
        Inherits GcComboBox

    End Class

End Namespace
