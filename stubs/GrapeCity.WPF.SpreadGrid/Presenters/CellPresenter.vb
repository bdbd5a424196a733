' Stand-in for GrapeCity SpreadGrid for WPF: CellPresenter, the element that hosts a cell's content.
Namespace GrapeCity.Windows.SpreadGrid.Presenters

    Public Class CellPresenter
        Inherits ContentControl

    End Class

End Namespace
