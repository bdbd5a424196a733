' The constructor only calls InitializeComponent, which loads this user control's markup content.
Imports System.Windows.Controls

Partial Public Class Kihon_View_HasuSyoriSettei
    Inherits UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
