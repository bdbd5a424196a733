' Stand-in for GrapeCity SpreadGrid for WPF: GeneralCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class GeneralCellType
        Inherits CellType

    End Class

End Namespace
