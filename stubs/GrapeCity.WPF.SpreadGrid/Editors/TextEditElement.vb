' Stand-in for GrapeCity SpreadGrid for WPF: TextEditElement, the editor a TextCellType shows.
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class TextEditElement
        Inherits GcTextBox

    End Class

End Namespace
