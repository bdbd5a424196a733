''' <summary>
''' Select_View window preloaded with the マスター selection user control, auto-sized to fill its
''' Gridroot.
''' </summary>
Public Class Select_View_xaml_マスター
    Inherits Select_View

    Public Sub New()
        MyBase.New()
        Me._select_View_UserControl = New H2.[Select].Select_View_UserControl_xaml_マスター()
        Me._select_View_UserControl.Width = System.Double.NaN
        Me._select_View_UserControl.Height = System.Double.NaN
        Me.Gridroot.Children.Add(Me._select_View_UserControl)
    End Sub

End Class
