' Stand-in for GrapeCity SpreadGrid for WPF: SpreadElement, what cells, rows and columns share (look, lock, cell type).
Namespace GrapeCity.Windows.SpreadGrid.Data

    Public Class SpreadElement
        Inherits DependencyObject

        Public Property Background As Brush
        Public Property Foreground As Brush
        Public Property Locked As Boolean
        Public Property CellType As CellType
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment

    End Class

End Namespace
