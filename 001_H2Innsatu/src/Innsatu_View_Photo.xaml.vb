' Defines a ribbon-styled photo view window whose code-behind holds handlers for editing, sorting,
' cell entry and drag events on the spread grid GcSS_00, and for tree view selection and check box
' clicks. Each handler has an empty body, so these events currently change no data or state.
Imports System.Windows

''' <summary>
''' Innsatu_View_Photo.xaml の相互作用ロジック
''' </summary>
Public Class Innsatu_View_Photo
    Inherits Microsoft.Windows.Controls.Ribbon.RibbonWindow
    Private Sub GcSS_00_CellEditEnding(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndingEventArgs)

    End Sub
    Private Sub GcSS_00_CellEditEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)

    End Sub
    Private Sub GcSS_00_EditElementShowing(sender As Object, e As GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)

    End Sub
    Private Sub GcSS_00_Sorted(sender As Object, e As EventArgs)

    End Sub
    Private Sub GcSS_00_CellEnter(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCellEnterEventArgs)

    End Sub
    Private Sub GcSS_00_DragEnded(sender As Object, e As GrapeCity.Windows.SpreadGrid.DragEventArgs)

    End Sub
    Private Sub Treeview_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))

    End Sub
    Private Sub Treeview_CheckBox1_Click(sender As Object, e As RoutedEventArgs)
    End Sub
End Class
