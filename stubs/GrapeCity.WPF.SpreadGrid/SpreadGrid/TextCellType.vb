' Stand-in for GrapeCity SpreadGrid for WPF: TextCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class TextCellType
        Inherits CellType

        Public Property TextWrapping As TextWrapping
        Public Property Multiline As Boolean
        Public Property AcceptsReturn As Boolean
        Public Property MaxLength As Integer
        Public Property WatermarkNull As String
        Public Property WatermarkNullForeground As Brush

        ' Applies changed settings; the plain stand-in keeps them as they are set.
        Public Sub UpdateProperties()
        End Sub

    End Class

End Namespace
