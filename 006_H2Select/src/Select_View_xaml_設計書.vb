''' <summary>
''' Builds a window titled 設計書選択 whose root grid hosts a 設計書 selection control, fed with 基礎単価
''' view-model data and left unsized (NaN) so it fills the grid.
''' </summary>
Public Class Select_View_xaml_設計書
    Inherits Select_View

    Public Sub New()
        Me.Title = "設計書選択"
        _select_View_UserControl = New Select_View_UserControl_xaml_設計書()
        _select_View_UserControl.Width = Double.NaN
        _select_View_UserControl.Height = Double.NaN
        _select_View_UserControl.ViewModel_Data = New Select_ViewModel_Data_基礎単価()
        Me.Gridroot.Children.Add(_select_View_UserControl)
    End Sub
End Class
