' Configures the GcSpreadGrid_Hosei settings grid after load, using the key text in the first
' column of each bound row to pick the editor for the second column. Four keys get combo boxes
' filled by the view model, and six get two-state check boxes whose labels use the
' WrappingTextTemplate resource. Rows are then auto-fitted to their content and raised back to the
' default height wherever fitting made them shorter. Finally the grid's Locked state follows the
' view model's IsReadOnly flag. Nothing happens unless DataContext is a
' Kihon_ViewModel_KeisanSettei and ItemsSource is set when Loaded fires.
Imports System.Windows.Controls
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class Kihon_View_KeisanSettei_KisoTanka

    Implements IDisposable

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    Private Sub 補正設定CollectionChanged(sender As Object, e As EventArgs)
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        ' Read from this control's own Resources dictionary; if the key is absent or not a
        ' DataTemplate, cbTemplate is Nothing.
        Dim cbTemplate = TryCast(Me.Resources("WrappingTextTemplate"), Windows.DataTemplate)

        If GcSpreadGrid_Hosei.ItemsSource IsNot Nothing AndAlso vm IsNot Nothing Then
            For i = 0 To GcSpreadGrid_Hosei.RowCount - 1 Step 1
                If GcSpreadGrid_Hosei.Rows(i).IsBound Then
                    ' CellValue is the row key and is compared as text against fixed names, so a
                    ' key that is not listed leaves that row's cell type unchanged.
                    Dim CellValue = GcSpreadGrid_Hosei.Cells(i, 0).Value
                    If CellValue = "賃料地域補正" _
                    OrElse CellValue = "冬期補正" _
                    OrElse CellValue = "通勤補正" _
                    OrElse CellValue = "機械賃貸長期割引" Then
                        ' The choice list is looked up by the same key; ID is the stored value and
                        ' Name is the shown text.
                        Dim cbCellType As ComboBoxCellType = New ComboBoxCellType With {
                            .SelectedValuePath = "ID",
                            .ContentPath = "Name",
                            .ItemsSource = vm.Get_選択リスト(GcSpreadGrid_Hosei.Cells(i, 0).Value),
                            .IsEditable = False
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbCellType
                    ElseIf CellValue = "特殊製品費自動設定" Then
                        ' IsThreeState False limits the value to checked or unchecked; the
                        ' branches below repeat this pattern and differ only in the label.
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "特殊製品費を明細ユーザー集計区分へ自動設定しない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    ElseIf CellValue = "管材費自動設定" Then
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "管材費を明細ユーザー集計区分へ自動設定しない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    ElseIf CellValue = "スクラップ費自動設定" Then
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "スクラップ費を明細ユーザー集計区分へ自動設定しない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    ElseIf CellValue = "スクラップ費設定" Then
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "スクラップ費を直工金額に含めない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    ElseIf CellValue = "支給品費設定" Then
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "支給品費を直工金額に含めない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    ElseIf CellValue = "官貸費設定" Then
                        Dim cbxCellType As CheckBoxCellType = New CheckBoxCellType With {
                            .IsThreeState = False,
                            .Content = "官貸費を直工金額に含めない。",
                            .ContentTemplate = cbTemplate
                        }
                        GcSpreadGrid_Hosei.Cells(i, 1).CellType = cbxCellType
                    End If
                End If
            Next
            ' Runs after all cell types are set, so fitting measures the check-box labels with
            ' their wrapping template applied.
            GcSpreadGrid_Hosei.AutoFitRows()

            ' AutoFitRows can also shrink rows, so this pass raises any row below DefaultRowHeight
            ' back up to it. For example, a fitted height of 18 with a default of 25 becomes 25,
            ' while a taller wrapped row keeps its height.
            For Each hRow As Row In GcSpreadGrid_Hosei.Rows
                If hRow.Height < GcSpreadGrid_Hosei.DefaultRowHeight Then
                    hRow.Height = GcSpreadGrid_Hosei.DefaultRowHeight
                End If
            Next

            ' Each run reapplies the current IsReadOnly value to the whole grid.
            If vm.IsReadOnly Then
                GcSpreadGrid_Hosei.Locked = True
            Else
                GcSpreadGrid_Hosei.Locked = False
            End If
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_KisoTanka_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        補正設定CollectionChanged(Nothing, Nothing)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes a second call skip the DataContext reset.
        If Not Me.disposedValue Then
            If disposing Then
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
