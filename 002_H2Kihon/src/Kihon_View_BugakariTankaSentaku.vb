' The constructor only calls InitializeComponent, which loads the window's markup-defined content.
Imports System.Windows

Partial Public Class Kihon_View_BugakariTankaSentaku
    Inherits Window

    Public Sub New()
        InitializeComponent()
    End Sub


End Class
