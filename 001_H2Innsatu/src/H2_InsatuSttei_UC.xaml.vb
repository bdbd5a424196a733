Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model.DataSet_Sonota
Imports H2Classes.WPF.Design
Imports Microsoft.Win32
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkClasses.WPF.Common
Imports SkClasses


''' <summary>
''' H2_InsatuSttei_UC.xaml の相互作用ロジック
''' </summary>
Partial Public Class g
    Inherits UserControl

    ''' <summary>
    ''' WithEvents lets the handlers below subscribe through Handles clauses. Reassigning one of
    ''' these fields moves those subscriptions to the new object.
    ''' </summary>
    Friend WithEvents TabItemHyoshi As TabItem
    Friend WithEvents Row_GcSSFiledKomokuH As RowDefinition
    Friend WithEvents Grid_GcSSFiledKomokuH As Grid
    Friend WithEvents GcSSFiledKomokuH As ExGcSpreadGrid
    Friend WithEvents GridSplitter1 As GridSplitter
    Friend WithEvents GridRightColumnDef As ColumnDefinition
    Friend WithEvents Stack01 As StackPanel
    Friend WithEvents Popup1 As Popup
    Friend WithEvents GcSSImage_02 As GcSpreadGrid
    Friend WithEvents GridSplitter3 As GridSplitter
    Friend WithEvents GcSSGrid As Grid
    Friend WithEvents Row_GcSSFiledKomoku As RowDefinition
    Friend WithEvents GridSplitter2 As GridSplitter
    Friend WithEvents Grid_説明 As Grid
    Friend WithEvents TextBox_項目説明 As TextBox
    Friend WithEvents TabItemItiran As TabItem
    Friend WithEvents GcSS04 As GcSpreadGrid
    Friend WithEvents TabItemKeihi As TabItem
    Friend WithEvents GcSS05 As GcSpreadGrid
    Friend WithEvents StackPanel_Progress As StackPanel
    Friend WithEvents TextBox_Slider As TextBox
    Friend WithEvents Button_ScaleSlider_Minus As Button
    Friend WithEvents Button_ScaleSlider_Plus As Button


    Private Sub ProgressBar1_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles ProgressBar1.ValueChanged
    End Sub


    Private Sub GcSSFiledKomokuH_Click(sender As Object, e As RoutedEventArgs)
        Exit Sub
    End Sub

    Private Sub GcSSFiledKomokuH_parameterButtonClick(sender As Object, e As RoutedEventArgs)
        ' DirectCast requires the routed event's original source to be the Button itself. If the
        ' click comes from an element inside the button's content, or from any other type, this
        ' raises InvalidCastException.
        Dim button = DirectCast(e.OriginalSource, Button)
        Dim name = button.Name
        ' Opens the button's context menu on an ordinary click. The button must have a ContextMenu
        ' assigned, or this throws NullReferenceException.
        button.ContextMenu.IsOpen = True
    End Sub


End Class
