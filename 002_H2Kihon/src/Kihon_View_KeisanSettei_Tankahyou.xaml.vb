' Configures the correction-settings grid on the unit-price table view. When the view loads, each
' bound row's value cell in column 1 gets an editor chosen by the label text in column 0. The
' whole grid is then locked or unlocked to follow the view-model's read-only flag. The view-model
' comes from DataContext, which Dispose clears.
Option Explicit On
Option Strict Off

Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid

Public Class Kihon_View_KeisanSettei_Tankahyou
    Implements System.IDisposable

    Private disposedValue As Boolean

    ''' <summary>
    ''' Sender and event arguments are not read, so the Loaded handler calls this with Nothing. It
    ''' returns early until both the view-model and the grid's ItemsSource exist.
    ''' </summary>
    Private Sub 補正設定CollectionChanged(sender As Object, e As EventArgs)
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        If vm Is Nothing Then Return
        If Me.GcSpreadGrid_Hosei.ItemsSource Is Nothing Then Return

        For i = 0 To Me.GcSpreadGrid_Hosei.RowCount - 1
            If Me.GcSpreadGrid_Hosei.Rows(i).IsBound Then
                Select Case Me.GcSpreadGrid_Hosei.Cells(i, 0).Value
                    Case "単価表　歩掛指定", "県別仕様区分", "施工ﾊﾟｯｹｰｼﾞ単価表区分", "施工パッケージ タイヤ損耗費引継"
                        ' Selection labels get a fixed drop-down whose items come from the
                        ' view-model, looked up by the same label text; ID is stored as the cell
                        ' value and Name is shown.
                        Dim ct = New ComboBoxCellType With {.SelectedValuePath = "ID", .ContentPath = "Name"}
                        ct.ItemsSource = vm.Get_選択リスト(Me.GcSpreadGrid_Hosei.Cells(i, 0).Value)
                        ct.IsEditable = False
                        CType(Me.GcSpreadGrid_Hosei.Cells(i, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = ct
                    Case "供用日数割増率", "下水道 供用日数割増率"
                        ' Rate labels get a numeric spinner limited to 0 through 9.9999, with the
                        ' drop-down button hidden.
                        Dim ct2 = New NumberCellType With {.DropDownButtonVisibility = CellButtonVisibility.Collapsed, .MaxValue = 9.9999D, .MinValue = 0, .SpinButtonVisibility = CellButtonVisibility.Visible}
                        CType(Me.GcSpreadGrid_Hosei.Cells(i, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = ct2
                End Select
            End If

        Next

        ' Locking is applied after the cell types are set, so a read-only view-model leaves every
        ' cell uneditable.
        If vm.IsReadOnly Then
            Me.GcSpreadGrid_Hosei.Locked = True
        Else
            Me.GcSpreadGrid_Hosei.Locked = False
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_Tankahyou_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        補正設定CollectionChanged(Nothing, Nothing)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.DataContext = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
End Class
