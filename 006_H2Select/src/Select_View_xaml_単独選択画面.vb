' Puts a Select_View_UserControl_xaml_単独選択画面 into Gridroot, with NaN width and height so that it
' sizes automatically to the grid.
Imports System.Windows

Public Class Select_View_xaml_単独選択画面
    Inherits Select_View

#Region "Public Constructors"

    Public Sub New()

        Me._Select_View_UserControl = New Select_View_UserControl_xaml_単独選択画面
        Me._Select_View_UserControl.Width = Double.NaN
        Me._Select_View_UserControl.Height = Double.NaN
        Me.Gridroot.Children.Add(Me._Select_View_UserControl)

    End Sub

#End Region

End Class
