' Stand-in for GrapeCity SpreadGrid for WPF: GeneralCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class GeneralCellType
        Inherits CellType

        Public Property FormatString As String
        Public Property TextWrapping As TextWrapping

    End Class

End Namespace
