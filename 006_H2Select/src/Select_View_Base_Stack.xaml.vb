' User control whose constructor only loads its XAML-defined layout and adds no behavior.
Imports System.Windows.Controls
Imports System.Windows.Threading

Public Class Select_View_Base_Stack
    Inherits UserControl

    '初期化
    Public Sub New()
        InitializeComponent()
    End Sub


End Class
