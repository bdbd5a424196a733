''' <summary>
''' The print window as 005 (VB6_Innsatu: 印刷経費, 印刷合算, 印刷機労材, 印刷単価表, 印刷設計書明細,
''' ランダム係数表), 007 (H2_JyokeSentaku: unit-price table output) and H2_insatu_Hikaku_List open it:
''' New Innsatu_View_Keihi(dic定数) and ShowDialog. No file of the project held it. It is the print
''' window H2_Insatu with the constants dictionary of its caller; a caller that has built its sheet itself
''' (007) hands it over in GcSpreadGrid_Preview_Property, which is then shown on the first preview tab.
''' </summary>
Public Class Innsatu_View_Keihi
    Inherits H2_Insatu

    Private _GcSpreadGrid_Preview As GrapeCity.Windows.SpreadGrid.GcSpreadGrid

    Public Sub New(ByRef dic定数 As Dictionary(Of String, Object))
        MyBase.New(dic定数)
    End Sub

    ''' <summary>A sheet built by the caller, shown as it is on the first preview tab.</summary>
    Public Property GcSpreadGrid_Preview_Property As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
        Get
            Return _GcSpreadGrid_Preview
        End Get
        Set(value As GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            _GcSpreadGrid_Preview = value
            If value Is Nothing Then Exit Property
            ' The caller's grid belongs to the caller's window: the preview shows a copy of its
            ' content through a VisualBrush, so the caller keeps its grid.
            Dim view As New Border With {.Background = New VisualBrush(value) With {.Stretch = Stretch.None, .AlignmentX = AlignmentX.Left, .AlignmentY = AlignmentY.Top},
                                         .Width = Math.Max(value.ActualWidth, 100), .Height = Math.Max(value.ActualHeight, 100)}
            ScrollViewer_01.Content = view
            ScrollViewer_01.Visibility = Visibility.Visible
            TabItem_01.Visibility = Visibility.Visible
            TabItem_01.IsSelected = True
        End Set
    End Property

End Class
