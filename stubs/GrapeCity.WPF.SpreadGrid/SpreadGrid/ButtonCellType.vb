' Stand-in for GrapeCity SpreadGrid for WPF: ButtonCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ButtonCellType
        Inherits CellType

        Public Property Content As Object

    End Class

End Namespace
