' Stand-in for GrapeCity SpreadGrid for WPF: DesignHelper, helpers for the grid's on-screen tools; the plain stand-in
' shows no drag-fill smart tag, so there is nothing to close.
Namespace GrapeCity.Windows.SpreadGrid.Design

    Public NotInheritable Class DesignHelper

        Private Sub New()
        End Sub

        Public Shared Sub CloseDragFillSmartTag(grid As GcSpreadGrid)
        End Sub

    End Class

End Namespace
