' Configures the labour-correction settings grid row by row, choosing an editor for column 1 from
' the setting name shown in column 0. Choice lists come from the view model's Get_選択リスト, keyed by
' that name. After the editors are assigned, the rows are auto-fitted and kept no shorter than the
' default height. The grid is then locked when the view model is read-only. Nothing happens until
' both ItemsSource and a Kihon_ViewModel_KeisanSettei DataContext are present.
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid

Public Class Kihon_View_KeisanSettei_RoumuHosei
    Implements IDisposable


    ''' <summary>
    ''' Assigns cell types to rows that already exist. The sender and e arguments are never read, so
    ''' callers can pass Nothing for both.
    ''' </summary>
    Private Sub 補正設定CollectionChanged(sender As Object, e As EventArgs)

        Dim aViewModel As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        Dim wrappingTemplate = Resources("WrappingTextTemplate")
        If Me.GcSpreadGrid_RoumuHosei.ItemsSource IsNot Nothing AndAlso aViewModel IsNot Nothing Then

            For intRow As Integer = 0 To Me.GcSpreadGrid_RoumuHosei.RowCount - 1
                ' Only rows bound to a data item are configured; a row whose name matches none of
                ' the branches keeps its existing cell type.
                If Me.GcSpreadGrid_RoumuHosei.Rows(intRow).IsBound Then
                    Dim aName As Object = Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 0).Value

                    ' Both of these names share one fixed combo: the cell stores the chosen item's
                    ' ID, displays its Name, and blocks free typing.
                    If aName = "亜熱帯補正" OrElse aName = "労務費一括割増" Then
                        Dim aComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                        aComboBoxCellType.SelectedValuePath = "ID"
                        aComboBoxCellType.ContentPath = "Name"
                        aComboBoxCellType.ItemsSource = aViewModel.Get_選択リスト(CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 0).Value, String))
                        aComboBoxCellType.IsEditable = False
                        CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = aComboBoxCellType
                    ElseIf aName = "労務補正端数処理" Then
                        Dim aComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                        Dim aResources = DirectCast(Me.FindResource("端数処理ComboItemTemplate"), DataTemplate)

                        aComboBoxCellType.SelectedValuePath = "ID"
                        aComboBoxCellType.ContentPath = "Name"
                        aComboBoxCellType.ItemsSource = aViewModel.Get_選択リスト("労務補正端数処理")
                        aComboBoxCellType.IsEditable = False
                        CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = aComboBoxCellType
                    ElseIf aName = "時間外割増係数" OrElse aName = "深夜割増係数" OrElse aName = "休日割増係数" Then
                        Dim aNumberCellType As New GrapeCity.Windows.SpreadGrid.NumberCellType

                        aNumberCellType.AllowDeleteToNull = True
                        aNumberCellType.AutoOpenDropDown = True
                        aNumberCellType.DropDownButtonVisibility = CellButtonVisibility.Collapsed
                        aNumberCellType.SpinButtonVisibility = CellButtonVisibility.Visible
                        CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = aNumberCellType

                    ElseIf aName = "配管工の単価補正" Then
                        Dim aComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                        aComboBoxCellType.ContentPath = "Name"
                        aComboBoxCellType.IsEditable = True
                        aComboBoxCellType.ItemsSource = aViewModel.Get_選択リスト(CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 0).Value, String))
                        CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = aComboBoxCellType

                    ElseIf aName = "配管工単価補正端数処理" Then
                        Dim aComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
                        aComboBoxCellType.SelectedValuePath = "ID"
                        aComboBoxCellType.ContentPath = "Name"
                        aComboBoxCellType.ItemsSource = aViewModel.Get_選択リスト(CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 0).Value, String))
                        aComboBoxCellType.IsEditable = False
                        CType(Me.GcSpreadGrid_RoumuHosei.Cells(intRow, 1), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).CellType = aComboBoxCellType
                    End If
                End If
            Next
            ' Auto-fit can shrink rows below the grid's default height, and the loop after it
            ' raises any such row back. For example, if DefaultRowHeight is 25, a row fitted to 18
            ' becomes 25, while a wrapped row fitted to 40 stays 40.
            Me.GcSpreadGrid_RoumuHosei.AutoFitRows()

            For Each r In Me.GcSpreadGrid_RoumuHosei.Rows
                If r.Height < Me.GcSpreadGrid_RoumuHosei.DefaultRowHeight Then
                    r.Height = Me.GcSpreadGrid_RoumuHosei.DefaultRowHeight
                End If
            Next

            ' Locking follows the view model on every run, so a later call also unlocks the grid
            ' once IsReadOnly is False.
            If aViewModel.IsReadOnly Then
                Me.GcSpreadGrid_RoumuHosei.Locked = True
            Else
                Me.GcSpreadGrid_RoumuHosei.Locked = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the grid setup on Loaded with no sender or event data.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_KisoTanka_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        補正設定CollectionChanged(Nothing, Nothing)
    End Sub

#Region "IDisposabe"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Clears DataContext once; later calls are ignored through disposedValue.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                DataContext = Nothing
            End If
            disposedValue = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        'このコードを変更しないでください。クリーンメソッドの中に Dispose(disposing As Boolean) を記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
