Option Strict On
Option Explicit On

Partial Public Class Kihon_View
    Inherits System.Windows.Window
    Implements System.IDisposable
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents GCSpreadGrid_設定内容表示2 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents tabitem_yomikomi As System.Windows.Controls.TabItem
    Friend WithEvents GCSpreadGrid_自動読込値表示 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents Grid_ChangeTabButton As System.Windows.Controls.Grid
    Friend WithEvents Button_BackStep As System.Windows.Controls.Button
    Friend WithEvents Image_BackStep As System.Windows.Controls.Image
    Friend WithEvents Button_NextStep As System.Windows.Controls.Button
    Friend WithEvents Image_NextStep As System.Windows.Controls.Image
    Friend WithEvents Button_Gasan As System.Windows.Controls.Button
    Friend WithEvents Image_Gasan As System.Windows.Controls.Image
    Friend WithEvents Button_GotoKeihi_IH As System.Windows.Controls.Button
    Friend WithEvents TextBlock_GotoKeihi_IH As System.Windows.Controls.TextBlock
    Friend WithEvents Image_GotoKeihi_IH As System.Windows.Controls.Image
    Friend WithEvents Button_GotoCyoko_IH As System.Windows.Controls.Button
    Friend WithEvents TextBlock_GotoCyoko_IH As System.Windows.Controls.TextBlock
    Friend WithEvents Image_GotoCyoko_IH As System.Windows.Controls.Image
    Friend WithEvents Button_Preview As System.Windows.Controls.Button
    Friend WithEvents TextBlock_Preview As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_Button_Preview As System.Windows.Controls.TextBlock
    Friend WithEvents Button_PreviewBack As System.Windows.Controls.Button
    Friend WithEvents Image_PreviewBack As System.Windows.Controls.Image
    Friend WithEvents Button_PreviewBack_Sokatu As System.Windows.Controls.Button
    Friend WithEvents Image_PreviewBack_Sokatu As System.Windows.Controls.Image
    Friend WithEvents Button_設定内容表示_閉じる As System.Windows.Controls.Button
    Friend WithEvents StackPanel_積算切替 As System.Windows.Controls.StackPanel
    Friend WithEvents Button_積算0 As System.Windows.Controls.Button
    Friend WithEvents TextBlock_積算0_ToolTip As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_積算0 As System.Windows.Controls.TextBlock
    Friend WithEvents Button_積算1 As System.Windows.Controls.Button
    Friend WithEvents TextBlock_積算1_ToolTip As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_積算1 As System.Windows.Controls.TextBlock
    Friend WithEvents Button_積算2 As System.Windows.Controls.Button
    Friend WithEvents TextBlock_積算2_ToolTip As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_積算2 As System.Windows.Controls.TextBlock
    Friend WithEvents Button_積算3 As System.Windows.Controls.Button
    Friend WithEvents TextBlock_積算3_ToolTip As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_積算3 As System.Windows.Controls.TextBlock
    Friend WithEvents DockPanel1 As System.Windows.Controls.DockPanel
    Friend WithEvents StatusBar1 As System.Windows.Controls.Primitives.StatusBar
    Friend WithEvents Item1 As System.Windows.Controls.Primitives.StatusBarItem
    Friend WithEvents Item2 As System.Windows.Controls.Primitives.StatusBarItem
    Friend WithEvents Item3 As System.Windows.Controls.Primitives.StatusBarItem
    Friend WithEvents ButtonCyokko As System.Windows.Controls.Button
    Friend WithEvents Button_YomikomiVisible2 As System.Windows.Controls.Button
    Friend WithEvents Checkbox_YomikomiVisible2 As System.Windows.Controls.CheckBox
    Friend WithEvents Border_PopupMessage As System.Windows.Controls.Border
    Friend WithEvents TextBlock_PopupMessage As System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/H2.Kihon;component/views/kihon_view.xaml", System.UriKind.Relative)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

End Class
