' Stand-in for GrapeCity SpreadGrid for WPF: DateTimeCellType, a cell type (settings only; drawing stays plain).
Namespace GrapeCity.Windows.SpreadGrid

    Public Class DateTimeCellType
        Inherits CellType

        Public Property FieldSet As Editors.DateFieldSet
        Public Property DisplayFieldSet As Editors.DateDisplayFieldSet
        Public Property WatermarkDisplayNull As String
        Public Property WatermarkDisplayNullForeground As Brush
        Public Property WatermarkDisplayEmptyEra As String
        Public Property DropDownButtonVisibility As CellButtonVisibility

    End Class

End Namespace
