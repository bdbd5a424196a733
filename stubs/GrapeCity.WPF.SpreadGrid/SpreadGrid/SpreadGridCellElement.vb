' Stand-in for GrapeCity SpreadGrid for WPF: SpreadGridCellElement, the element that shows one cell (plain control).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadGridCellElement
        Inherits Control

    End Class

End Namespace
