' Stand-in for GrapeCity SpreadGrid for WPF: DataTemplateCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DataTemplateCellType
        Inherits CellType

    End Class

End Namespace
