' Sets up the editors of the GcSpreadGrid_Hosei settings grid when the view loads. Each bound row
' is matched by the key text in its first column, and matching rows get a combo-box cell type in
' their second column. The whole grid is then locked or unlocked from the view model's IsReadOnly
' flag. The view model is read from DataContext, so DataContext and the grid's ItemsSource must
' both be set before Loaded fires, or no setup happens.
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class Kihon_View_KeisanSettei_Kikaiunntenn

    Implements IDisposable

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    Private Sub 補正設定CollectionChanged(sender As Object, e As EventArgs)
        ' TryCast gives Nothing for any other DataContext type, and the guard below then skips all
        ' setup.
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)

        If GcSpreadGrid_Hosei.ItemsSource IsNot Nothing AndAlso vm IsNot Nothing Then
            For i = 0 To GcSpreadGrid_Hosei.RowCount - 1 Step 1
                ' Unbound rows are skipped, so only rows backed by ItemsSource items get an
                ' editor.
                If GcSpreadGrid_Hosei.Rows(i).IsBound Then
                    Dim keyname As Object = GcSpreadGrid_Hosei.Cells(i, 0).Value

                    If keyname = "船舶供用係数" Then
                        ' The choices come from the view model, keyed by the row's first-column
                        ' text; ID is stored as the cell value and Name is the text shown.
                        Dim cbCellType As ComboBoxCellType = New ComboBoxCellType With {
                            .SelectedValuePath = "ID",
                            .ContentPath = "Name",
                            .ItemsSource = vm.Get_選択リスト(GcSpreadGrid_Hosei.Cells(i, 0).Value),
                            .IsEditable = False
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbCellType
                    ElseIf keyname = "機械運転計算式ｔの端数処理" Then
                        Dim cbCellType As New ComboBoxCellType()
                        'コンボボックスの項目テンプレート取得
                        Dim cTemplate = CType(FindResource("端数処理ComboItemTemplate"), Windows.DataTemplate)
                        cbCellType.SelectedValuePath = "名称"
                        cbCellType.ItemsSource = New 明細数量端数処理with有効桁ItemsList()
                        cbCellType.ItemTemplate = cTemplate
                        cbCellType.IsEditable = False
                        ' PropertyChanged writes the selection back to the source on each change.
                        cbCellType.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbCellType
                    ElseIf keyname = "岩補正" Then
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

    Private Sub Kihon_View_KeisanSettei_Kikaiunntenn_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        補正設定CollectionChanged(Nothing, Nothing)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Clearing DataContext detaches the view's bindings from the view model.
                Me.DataContext = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
