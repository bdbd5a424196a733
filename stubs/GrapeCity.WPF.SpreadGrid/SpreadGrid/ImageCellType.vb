' Stand-in for GrapeCity SpreadGrid for WPF: ImageCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class ImageCellType
        Inherits CellType

        Public Property Stretch As Stretch = Stretch.Uniform
        Public Property ImageConverter As IImageSourceConverter

    End Class

End Namespace
