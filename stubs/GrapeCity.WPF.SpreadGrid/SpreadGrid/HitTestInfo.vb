' Stand-in for GrapeCity SpreadGrid for WPF: HitTestInfo, what GcSpreadGrid.HitTest found at a point.
Namespace GrapeCity.Windows.SpreadGrid

    Public Class HitTestInfo

        Public Sub New(area As SpreadArea)
            Me.Area = area
        End Sub

        Public Property Area As SpreadArea

    End Class

End Namespace
