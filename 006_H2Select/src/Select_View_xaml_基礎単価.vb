''' <summary>
''' Select_View window titled for 基礎単価 selection, hosting its user control auto-sized and given a
''' fresh 基礎単価 data view model before being added.
''' </summary>
Public Class Select_View_xaml_基礎単価
    Inherits Select_View

    Public Sub New()
        Me.Title = "基礎単価選択"
        Me._select_View_UserControl = New H2.[Select].Select_View_UserControl_xaml_基礎単価()
        Me._select_View_UserControl.Width = System.Double.NaN
        Me._select_View_UserControl.Height = System.Double.NaN
        Me._select_View_UserControl.ViewModel_Data = New H2.[Select].Select_ViewModel_Data_基礎単価
        Me.Gridroot.Children.Add(Me._select_View_UserControl)
    End Sub

End Class
