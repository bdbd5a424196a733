' Opens the context menu attached to whichever button raised a parameter-button click inside the
' grid.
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
Partial Public Class H2_InsatuSttei_UC
    Inherits UserControl






    Private Sub GcSSFiledKomokuH_parameterButtonClick(sender As Object, e As RoutedEventArgs)
        ' DirectCast throws InvalidCastException if the original source is not a Button.
        Dim button = DirectCast(e.OriginalSource, Button)
        Dim name = button.Name
        ' Opens the button's own ContextMenu; a button with none throws NullReferenceException
        ' here.
        button.ContextMenu.IsOpen = True
    End Sub


End Class
