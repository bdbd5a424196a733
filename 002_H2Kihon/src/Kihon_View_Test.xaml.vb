' Test window that fills three spread grids on construction: two from lists cached in application
' properties, one from a new ViewModel_Tanka query; the passed view model is only stored.
Option Strict On
Imports System.Collections.Generic
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Windows.SpreadGrid

Partial Public Class Kihon_View_Test

  Dim _Kihon_ViewModel As Kihon_ViewModel

  Sub New(Kihon_ViewModel As Kihon_ViewModel)
    Try
      ' この呼び出しは、デザイナーで必要です。
      InitializeComponent()
      _Kihon_ViewModel = Kihon_ViewModel
      ' TryCast yields Nothing if the key is missing or mistyped, leaving the grid empty.
      Dim lst = TryCast(Application.Current.Properties("lst_tankasyurui"), List(Of Row_TankaSyurui))
      DirectCast(GcSpreadGrid1, GcSpreadGrid).ItemsSource = lst

      Dim lst2 = TryCast(Application.Current.Properties("lst_tankaname"), List(Of Row_TankaName))
      GcSpreadGrid2.ItemsSource = lst2
      Dim x As New ViewModel_Tanka
      GcSpreadGrid3.ItemsSource = x.GetList_TankaName_最新地区のみ()

    Catch ex As Exception
      ' Any construction failure, including from InitializeComponent, appears as full exception
      ' text.
      MessageBox.Show(ex.ToString())
    End Try

  End Sub
  Private Sub Kihon_View_Test_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded

  End Sub

End Class
