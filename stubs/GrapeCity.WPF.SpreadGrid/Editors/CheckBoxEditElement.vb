' Stand-in for GrapeCity SpreadGrid for WPF: CheckBoxEditElement, the editor a CheckBoxCellType shows (a WPF CheckBox).
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class CheckBoxEditElement
        Inherits CheckBox

    End Class

End Namespace
