' Stand-in for GrapeCity SpreadGrid for WPF: ButtonCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ButtonCellType
        Inherits CellType

    End Class

End Namespace
