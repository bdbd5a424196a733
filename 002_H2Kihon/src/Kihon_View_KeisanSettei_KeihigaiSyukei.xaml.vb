' Sets up a SpreadGrid editor and its row deletion. When the control is initialized, it builds a
' two-row column header with grouped captions. When it is loaded, it fills the combo-box columns
' from the view model's selection lists, locks the grid if the view model is read-only, adds a
' duplicate-name validator and builds a one-item delete context menu. A right-click on a row
' header moves the selection to that row and offers the menu only on an unlocked grid for rows
' that are not the new-row placeholder. The menu handler removes every selected row after
' confirmation.
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports SkClasses.WPF.Windows.SpreadGrid
Public Class Kihon_View_KeisanSettei_KeihigaiSyukei
    Implements IDisposable

    ''' <summary>
    ''' Created once on the first Loaded event and reused afterwards. It is attached to or detached
    ''' from the grid's ContextMenu on each load and each right-click.
    ''' </summary>
    Dim ContextMenu_RowsHeader_RightButtonDown As ContextMenu
    Dim removeRowMenuItem As MenuItem

    ''' <summary>
    ''' Does nothing unless the grid already has an ItemsSource and DataContext is a
    ''' Kihon_ViewModel_KeisanSettei. In that case the columns keep their earlier cell types and
    ''' Locked is not changed.
    ''' </summary>
    Private Sub 集計区分GcSpreadセル初期設定()
        Dim vm As Kihon_ViewModel_KeisanSettei = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)

        If Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.ItemsSource IsNot Nothing AndAlso vm IsNot Nothing Then
            '集計 集計区分
            Dim cb_i As New ComboBoxCellType
            ' Name serves as both the stored value and the display text, and the combo is
            ' editable. The cell therefore holds plain text rather than an ID.
            cb_i.SelectedValuePath = "Name"
            cb_i.ContentPath = "Name"
            cb_i.ItemsSource = vm.Get_選択リスト("経費対象外集計")
            cb_i.ValueType = ComboBoxValueType.Text
            cb_i.IsEditable = True
            Me.集計区分Column.CellType = cb_i
            '集計 明細金額丸め桁
            Dim cb_k As New ComboBoxCellType
            ' Stores the item's ID but shows its Name. The same cell type instance is shared by
            ' the two rounding-digit columns.
            cb_k.SelectedValuePath = "ID"
            cb_k.ContentPath = "Name"
            cb_k.ItemsSource = vm.Get_選択リスト("集計端数処理丸め桁")
            cb_k.IsEditable = False
            Me.明細金額丸め桁Column.CellType = cb_k
            Me.単位当り丸め桁Column.CellType = cb_k
            '集計 明細金額端数処理
            Dim cb_j As New ComboBoxCellType
            cb_j.SelectedValuePath = "ID"
            cb_j.ContentPath = "Name"
            cb_j.ItemsSource = vm.Get_選択リスト("集計端数処理方法")
            cb_j.IsEditable = False
            Me.単位当り端数処理Column.CellType = cb_j
            Me.明細金額端数処理Column.CellType = cb_j

            ' Locked is read again by the Loaded handler and the right-click handler to decide
            ' whether the delete menu is offered.
            If vm.IsReadOnly Then
                Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.Locked = True
            Else
                Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.Locked = False
            End If

        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_KeihigaiSyukei_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        '金額見出し結合
        With Me.GcSpreadGrid_KeihigaiSyukeiHasusyori
            ' Row 0 of the header holds two captions spanning columns 1–2 and 3–4. Column 0 and
            ' the corner header span both header rows so they appear as single tall cells.
            CType(.ColumnHeader, SpreadGridArea).RowCount = 2
            CType(.ColumnHeader, SpreadGridArea)(0, 1).ColumnSpan = 2
            CType(.ColumnHeader, SpreadGridArea)(0, 1).Text = "明細金額"
            CType(CType(.ColumnHeader, SpreadGridArea)(0, 1), SpreadElement).HorizontalAlignment = CellHorizontalAlignment.Center
            CType(.ColumnHeader, SpreadGridArea)(0, 3).ColumnSpan = 2
            CType(.ColumnHeader, SpreadGridArea)(0, 3).Text = "単位当り金額"
            CType(CType(.ColumnHeader, SpreadGridArea)(0, 3), SpreadElement).HorizontalAlignment = CellHorizontalAlignment.Center
            CType(.ColumnHeader, SpreadGridArea)(0, 0).RowSpan = 2
            CType(.CornerHeader, SpreadGridArea)(0, 0).RowSpan = 2
        End With

    End Sub

    ''' <summary>
    ''' Cell setup must run before the Locked check below, because that setup is what sets Locked
    ''' from the view model.
    ''' </summary>
    Private Sub Kihon_View_KeisanSettei_HasuuSyori_Syuukei_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        集計区分GcSpreadセル初期設定()
        Me.集計区分Column.CellValidator = New UniqueIdValidator(Me.GcSpreadGrid_KeihigaiSyukeiHasusyori, "名称が重複しています。")

        ' These guards stop a repeated Loaded event from creating a second menu or adding the item
        ' and its Click handler twice.
        If Me.ContextMenu_RowsHeader_RightButtonDown Is Nothing Then
            ContextMenu_RowsHeader_RightButtonDown = New ContextMenu
        End If
        If Me.removeRowMenuItem Is Nothing Then
            removeRowMenuItem = New MenuItem With {.Header = "削除", .Name = "removeRowMenuItem"}
            AddHandler removeRowMenuItem.Click, AddressOf removeRowMenuItem_Click
            ContextMenu_RowsHeader_RightButtonDown.Items.Add(removeRowMenuItem)
        End If

        If Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.Locked Then
            Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = Nothing
        Else
            Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = ContextMenu_RowsHeader_RightButtonDown
        End If
    End Sub

    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub GcSpreadGrid_SyukeiHasusyori_RowCollectionChanged(sender As Object, e As SpreadCollectionChangedEventArgs) Handles GcSpreadGrid_KeihigaiSyukeiHasusyori.RowCollectionChanged
        Select Case e.Action
            Case CollectionChangedAction.Add
            Case CollectionChangedAction.Remove
        End Select
    End Sub

    Private Sub removeRowMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Try
            If MessageBox.Show("選択された行を削除します。" & vbNewLine & vbNewLine & "よろしいですか？",
                                               "確認", MessageBoxButton.OKCancel) = MessageBoxResult.OK Then

                ' Gathers distinct row indexes because selected ranges may overlap. For example,
                ' ranges covering rows 2–3 and 3–5 yield 2, 3, 4, 5.
                Dim selectedRows As New List(Of Integer)
                For Each r As CellRange In Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.SelectedRanges
                    For k As Integer = 0 To r.RowCount - 1
                        If Not selectedRows.Contains(r.Row + k) Then selectedRows.Add(r.Row + k)
                    Next
                Next
                selectedRows.Sort()
                ' Rows are removed from the highest index down so that earlier removals do not
                ' shift rows still waiting to be removed. With rows 2 and 5, removing row 2 first
                ' would move the old row 5 to index 4.
                For i As Integer = selectedRows.Count - 1 To 0 Step -1
                    Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.Rows.Remove(selectedRows(i), 1)
                Next

            End If
        Catch ex As Exception
            ' Any exception is shown to the user and swallowed. Rows removed before the failure
            ' stay removed.
            MessageBox.Show("行を削除できませんでした。" & vbNewLine & vbNewLine & ex.Message, "エラー", MessageBoxButton.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the menu for each click. Only row-header hits can get the delete menu, and other cell
    ''' areas clear it. A hit that is not a CellHitTestInfo leaves the current menu as it was.
    ''' </summary>
    Private Sub GcSpreadGrid1_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles GcSpreadGrid_KeihigaiSyukeiHasusyori.MouseRightButtonDown

        Dim hit As HitTestInfo = GcSpreadGrid_KeihigaiSyukeiHasusyori.HitTest(e.GetPosition(GcSpreadGrid_KeihigaiSyukeiHasusyori))

        If TypeOf hit Is CellHitTestInfo Then

            Dim cht As CellHitTestInfo = TryCast(hit, CellHitTestInfo)

            Select Case cht.Area
                Case SpreadArea.RowHeader
                    ' The selection is adjusted before the Locked check, so it changes even on a
                    ' locked grid.
                    Me.RightClickRowHeader(cht.RowIndex)
                    If GcSpreadGrid_KeihigaiSyukeiHasusyori.Locked Then
                        GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = Nothing
                        Exit Sub
                    Else
                        If GcSpreadGrid_KeihigaiSyukeiHasusyori.Rows(cht.RowIndex).IsNewRow Then
                            GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = Nothing
                            Exit Sub
                        End If
                    End If
                    GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = ContextMenu_RowsHeader_RightButtonDown
                Case Else
                    GcSpreadGrid_KeihigaiSyukeiHasusyori.ContextMenu = Nothing
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Keeps an existing row-range selection when the clicked row is inside it, so a deletion
    ''' covers all of those rows. Otherwise the selection becomes just the clicked row. For example,
    ''' with rows 2–4 selected, clicking row 3 changes nothing, while clicking row 6 selects only
    ''' row 6.
    ''' </summary>
    Private Sub RightClickRowHeader(ByVal rowIndex As Integer)

        For i As Integer = 0 To Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.SelectedRanges.Count - 1

            If Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.SelectedRanges(i).RangeType = CellRangeType.RowRange Then

                For k As Integer = 0 To Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.SelectedRanges(i).RowCount - 1

                    If rowIndex = (Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.SelectedRanges(i).Row + k) Then Exit Sub

                Next

            End If

        Next

        Me.GcSpreadGrid_KeihigaiSyukeiHasusyori.Select(New CellRange(rowIndex, -1, 1, 1), SelectionType.RowRange)

    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The click handler is detached only on the first call with disposing True. Later calls
        ' just set the flag again.
        If Not Me.disposedValue Then
            If disposing Then
                If removeRowMenuItem IsNot Nothing Then
                    RemoveHandler removeRowMenuItem.Click, AddressOf removeRowMenuItem_Click
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
