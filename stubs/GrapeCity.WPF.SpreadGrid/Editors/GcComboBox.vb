' Stand-in for GrapeCity SpreadGrid for WPF: GcComboBox, the combo box editor of a cell (a WPF ComboBox).
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class GcComboBox
        Inherits ComboBox

    End Class

End Namespace
