' Stand-in for GrapeCity SpreadGrid for WPF: CheckBoxCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CheckBoxCellType
        Inherits CellType

    End Class

End Namespace
