' Stand-in for GrapeCity SpreadGrid for WPF: IImageSourceConverter, turns a cell value into the image an
' ImageCellType shows.
Namespace GrapeCity.Windows.SpreadGrid

    Public Interface IImageSourceConverter

        Function GetImageSource(value As Object) As ImageSource

    End Interface

End Namespace
