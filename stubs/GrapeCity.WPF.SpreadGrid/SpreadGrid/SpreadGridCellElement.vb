' Stand-in for GrapeCity SpreadGrid for WPF: SpreadGridCellElement, the element that shows one cell (plain control).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadGridCellElement
        Inherits Control

        Public Property Row As Integer
        Public Property Column As Integer

    End Class

End Namespace
