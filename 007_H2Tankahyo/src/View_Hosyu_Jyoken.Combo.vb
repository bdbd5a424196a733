Option Strict Off
Option Explicit On

''' <summary>
''' The additional-data grid's combo editor handler that View_Hosyu_Jyoken.Sort attaches while a combo cell is
''' edited and no file held: the chosen item goes into the active cell at once.
''' </summary>
Partial Public Class View_Hosyu_Jyoken

    Private Sub comboEdit_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim eCombo = TryCast(sender, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
        If eCombo Is Nothing Then Exit Sub
        Me.GcSpreadGrid_CsvPlus(Me.GcSpreadGrid_CsvPlus.ActiveRowIndex, Me.GcSpreadGrid_CsvPlus.ActiveColumnIndex).Value = eCombo.SelectedItem
    End Sub

End Class
