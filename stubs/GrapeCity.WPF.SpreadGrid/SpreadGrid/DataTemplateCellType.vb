' Stand-in for GrapeCity SpreadGrid for WPF: DataTemplateCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DataTemplateCellType
        Inherits CellType

        Public Property DisplayElementTemplate As DataTemplate
        Public Property EditElementTemplate As DataTemplate
        Public Property DisplayTemplate As DataTemplate
        Public Property EditTemplate As DataTemplate

    End Class

End Namespace
