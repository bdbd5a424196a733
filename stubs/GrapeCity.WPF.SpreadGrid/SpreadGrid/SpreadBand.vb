' Stand-in for GrapeCity SpreadGrid for WPF: SpreadBand, a row or column of the grid.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class SpreadBand
        Inherits Data.SpreadElement

    End Class

End Namespace
