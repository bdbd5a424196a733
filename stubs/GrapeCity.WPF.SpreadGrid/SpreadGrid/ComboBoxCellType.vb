' Stand-in for GrapeCity SpreadGrid for WPF: ComboBoxCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ComboBoxCellType
        Inherits CellType

    End Class

End Namespace
