' Stand-in for GrapeCity SpreadGrid for WPF: GcTextBox, the text editor of a cell (a WPF TextBox).
Namespace GrapeCity.Windows.SpreadGrid.Editors

    Public Class GcTextBox
        Inherits TextBox

    End Class

End Namespace
