' Stand-in for GrapeCity SpreadGrid for WPF: DateTimeCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DateTimeCellType
        Inherits CellType

    End Class

End Namespace
