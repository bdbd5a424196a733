' Stand-in for GrapeCity SpreadGrid for WPF: CheckBoxCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class CheckBoxCellType
        Inherits CellType

        Public Property IsThreeState As Boolean
        Public Property Content As Object
        Public Property ContentTemplate As DataTemplate
        Public Property FalseContent As Object
        Public Property TrueContent As Object

    End Class

End Namespace
