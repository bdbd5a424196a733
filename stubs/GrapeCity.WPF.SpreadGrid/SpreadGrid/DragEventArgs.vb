' Stand-in for GrapeCity SpreadGrid for WPF: DragEventArgs, data of the grid's DragEnded event (the moved range).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DragEventArgs
        Inherits EventArgs

        Public Property FromRange As CellRange
        Public Property ToRange As CellRange

    End Class

End Namespace
