' Sets up the correction grid: rows whose first cell names one of three correction kinds get an
' editable combo box in column 1, filled from the view model's list for that kind. The grid is
' then locked or unlocked to match the view model's read-only flag, and disposing clears the
' DataContext once.
Imports H2.Kihon.Kihon_ViewModel_KeisanSettei

Public Class Kihon_View_KeisanSettei_SonryouTanka
    Implements IDisposable

    Private Sub 補正設定CollectionChanged(sender As Object, e As EventArgs)
        ' Nothing happens unless the DataContext is this view model and the grid has an
        ' ItemsSource.
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If Me.GcSpreadGrid_Hosei.ItemsSource IsNot Nothing AndAlso vm IsNot Nothing Then
            For i As Integer = 0 To Me.GcSpreadGrid_Hosei.RowCount - 1
                ' Only bound rows are checked, so unbound rows keep their cell type.
                If Me.GcSpreadGrid_Hosei.Rows(i).IsBound = True Then
                    Dim CellValue = Me.GcSpreadGrid_Hosei.Cells(i, 0).Value
                    If CellValue = "風浪海域補正" OrElse
                       CellValue = "豪雪地域補正" OrElse
                       CellValue = "被災地補正" Then

                        Dim ctb As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
                        ctb.IsEditable = True
                        ctb.ContentPath = "Name"
                        ' The list is chosen by the row's first-cell text, so each kind gets its
                        ' own choices.
                        ctb.ItemsSource = vm.Get_選択リスト(CStr(Me.GcSpreadGrid_Hosei.Cells(i, 0).Value))
                        Me.GcSpreadGrid_Hosei.Cells(i, 1).CellType = ctb
                    End If
                End If
            Next

            If vm.IsReadOnly Then
                GcSpreadGrid_Hosei.Locked = True
            Else
                GcSpreadGrid_Hosei.Locked = False
            End If
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_SonryouTanka_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Both arguments are Nothing because the handler ignores them.
        Call 補正設定CollectionChanged(Nothing, Nothing)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.DataContext = Nothing

            End If
        End If
        ' A repeated Dispose call then skips clearing the DataContext.
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
