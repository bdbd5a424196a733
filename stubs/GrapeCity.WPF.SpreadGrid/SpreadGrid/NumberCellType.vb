' Stand-in for GrapeCity SpreadGrid for WPF: NumberCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class NumberCellType
        Inherits CellType

    End Class

End Namespace
