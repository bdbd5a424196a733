' Stand-in for GrapeCity SpreadGrid for WPF: TextCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class TextCellType
        Inherits CellType

    End Class

End Namespace
