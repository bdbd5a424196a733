' Stand-in for GrapeCity SpreadGrid for WPF: StyleInfo, the look a conditional format rule gives its cells.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class StyleInfo

        Public Property Background As Brush
        Public Property Foreground As Brush
        Public Property FontFamily As FontFamily
        Public Property FontSize As Double?
        Public Property FontStretch As FontStretch?
        Public Property FontStyle As FontStyle?
        Public Property FontWeight As FontWeight?
        Public Property BorderLeft As BorderLine
        Public Property BorderTop As BorderLine
        Public Property BorderRight As BorderLine
        Public Property BorderBottom As BorderLine
        Public Property Locked As Boolean?
        Public Property CellType As CellType

    End Class

End Namespace
