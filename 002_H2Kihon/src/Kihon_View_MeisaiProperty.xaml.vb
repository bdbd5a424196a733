' WPF code-behind whose constructor only builds the view's XAML-defined content.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports GrapeCity.Windows.SpreadGrid

''' <summary>
''' Kihon_View_MeisaiProperty.xaml の相互作用ロジック
''' </summary>
Partial Public Class Kihon_View_MeisaiProperty

    ''' <summary>
    ''' Named XAML elements exist only after InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
