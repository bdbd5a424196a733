' Code-behind for a WPF view whose GrapeCity SpreadGrid holds rounding settings per aggregation
' category. The constructor builds a two-row column header with merged group captions. On Loaded,
' the combo cell types are filled from option lists supplied by the DataContext view model, and a
' uniqueness validator is attached. Loaded also creates the row-header context menu and its delete
' item once. Each right-click decides whether that menu stays attached, and Dispose detaches the
' delete handler and clears the DataContext.
Imports H2.Kihon
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses

Partial Public Class Kihon_View_KeisanSettei_HasuuSyori_Syuukei
    Implements IDisposable

#Region " ① 変数宣言 "
    ''' <summary>
    ''' Created once in Loaded and then attached to or detached from the grid's ContextMenu on each
    ''' right-click, so one instance is reused.
    ''' </summary>
    Private ContextMenu_RowsHeader_RightButtonDown As System.Windows.Controls.ContextMenu

    ''' <summary>
    ''' Kept as a field so Dispose can remove the Click handler that Loaded added.
    ''' </summary>
    Private removeRowMenuItem As System.Windows.Controls.MenuItem

    ''' <summary>
    ''' Set once Dispose has run, so a later call skips the cleanup.
    ''' </summary>
    Private disposedValue As Boolean
#End Region
#Region " ② Form, DataContext "
    ''' <summary>
    ''' Viewが表示された時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Kihon_View_KeisanSettei_HasuuSyori_Syuukei_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ''GcSpreadセルの初期設定処理
        集計区分GcSpreadセル初期設定()

        集計区分Column.CellValidator = New SkClasses.WPF.Windows.SpreadGrid.UniqueIdValidator(GcSpreadGrid_SyukeiHasusyori, "集計区分が重複しています。")

        ' WPF can raise Loaded more than once, so these null checks keep one menu and one Click
        ' subscription.
        If ContextMenu_RowsHeader_RightButtonDown Is Nothing Then
            ContextMenu_RowsHeader_RightButtonDown = New System.Windows.Controls.ContextMenu
        End If

        If removeRowMenuItem Is Nothing Then
            removeRowMenuItem = New System.Windows.Controls.MenuItem
            removeRowMenuItem.Header = "削除"
            removeRowMenuItem.Name = "removeRowMenuItem"

            AddHandler removeRowMenuItem.Click, AddressOf removeRowMenuItem_Click
            ContextMenu_RowsHeader_RightButtonDown.Items.Add(removeRowMenuItem)
        End If

        ' Locked was just set from the view model's IsReadOnly, so a read-only view starts without
        ' the menu. If initialisation returned early, Locked keeps its previous value.
        If Me.GcSpreadGrid_SyukeiHasusyori.Locked Then
            Me.GcSpreadGrid_SyukeiHasusyori.ContextMenu = Nothing
        Else
            Me.GcSpreadGrid_SyukeiHasusyori.ContextMenu = ContextMenu_RowsHeader_RightButtonDown
        End If
    End Sub

    ''' <summary>
    ''' フッタ部分のGcSpreadGridに右クリックメニュー
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub removeRowMenuItem_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            ' Only OK deletes anything; Cancel or closing the box leaves the grid unchanged.
            Dim flg As MessageBoxResult = MessageBox.Show("選択された行を削除します。" & vbCrLf & vbCrLf & "よろしいですか？", "確認", MessageBoxButton.OKCancel)
            If flg = MessageBoxResult.OK Then
                ''フッタ部分のGcSpreadGridから行削除する
                Dim selectedRows As New System.Collections.Generic.List(Of Integer)
                ' Selected ranges can overlap. For example, rows 2–4 and 3–5 give {2,3,4,5},
                ' because the Contains check stops any row index from being collected twice.
                For Each r As CellRange In Me.GcSpreadGrid_SyukeiHasusyori.SelectedRanges
                    For k As Integer = 0 To r.RowCount - 1
                        If Not selectedRows.Contains(r.Row + k) Then selectedRows.Add(r.Row + k)
                    Next
                Next
                selectedRows.Sort()
                ' Rows are removed from the highest index down, so lower indexes stay valid. With
                ' {2,5}, removing row 2 first would shift row 5 to index 4.
                For i As Integer = selectedRows.Count - 1 To 0 Step -1
                    Me.GcSpreadGrid_SyukeiHasusyori.Rows.Remove(selectedRows(i), 1)
                Next
            End If
        Catch ex As Exception
            ' If removal fails partway, the rows already removed stay removed; only the message is
            ' shown.
            MessageBox.Show("行を削除できませんでした。" & vbCrLf & vbCrLf & ex.Message, "エラー", MessageBoxButton.OK)
        End Try
    End Sub

    Private Sub GcSpreadGrid1_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles GcSpreadGrid_SyukeiHasusyori.MouseRightButtonDown
        ' The mouse position is taken relative to the grid so the hit test maps it to a grid area
        ' and row.
        Dim hitInfo As HitTestInfo = GcSpreadGrid_SyukeiHasusyori.HitTest(e.GetPosition(GcSpreadGrid_SyukeiHasusyori))

        If TypeOf hitInfo Is CellHitTestInfo Then
            'ヒットしたセルの情報を表す CellHitTestInfo オブジェクトにキャスト
            Dim cellHitInfo As CellHitTestInfo = TryCast(hitInfo, CellHitTestInfo)

            ' ヒットした場所によって処理を分ける
            Select Case cellHitInfo.Area
                ' The selection is adjusted before the menu opens, so the delete item acts on the
                ' rows the user right-clicked.
                Case SpreadArea.RowHeader
                    '行見出しを右クリックされたときの処理
                    RightClickRowHeader(cellHitInfo.RowIndex)
                    ' The placeholder new row has nothing to delete, so no menu is offered there.
                    If GcSpreadGrid_SyukeiHasusyori.Rows(cellHitInfo.RowIndex).IsNewRow Then
                        '空の行の場合はコンテキストメニューを削除　メニューを削除しないと行削除画面が表示される
                        GcSpreadGrid_SyukeiHasusyori.ContextMenu = Nothing
                    Else
                        'GcSpreadのロック状態の場合はコンテキストメニューを削除
                        If GcSpreadGrid_SyukeiHasusyori.Locked Then
                            GcSpreadGrid_SyukeiHasusyori.ContextMenu = Nothing
                        Else
                            GcSpreadGrid_SyukeiHasusyori.ContextMenu = Me.ContextMenu_RowsHeader_RightButtonDown
                        End If
                    End If
                    Exit Select
                ' Right-clicking cells or column headers clears the menu. A hit that is not a cell
                ' leaves ContextMenu as it was.
                Case Else
                    '行見出し以外を右クリックされたときはコンテキストメニューを消す
                    GcSpreadGrid_SyukeiHasusyori.ContextMenu = Nothing
                    Exit Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' 行見出しを右クリックしたとき
    ''' </summary>
    ''' <param name="rowIndex"></param>
    ''' <remarks></remarks>
    Private Sub RightClickRowHeader(rowIndex As Integer)
        ' Only whole-row ranges are checked. If rows 3–6 are selected, right-clicking row 5 keeps
        ' the selection for a multi-row delete. Right-clicking row 8 replaces the selection with
        ' row 8 alone.
        Dim selectedRanges As System.Collections.ObjectModel.ReadOnlyCollection(Of CellRange) = GcSpreadGrid_SyukeiHasusyori.SelectedRanges
        For i As Integer = 0 To selectedRanges.Count - 1
            ' すでに選択されている行を右クリックしたときは解除しない
            If selectedRanges(i).RangeType = CellRangeType.Rows Then
                For ir As Integer = 0 To selectedRanges(i).RowCount - 1
                    If rowIndex = selectedRanges(i).Row + ir Then Return
                Next
            End If
        Next
        ' 選択されている行以外を右クリックしたとき、クリックした行だけに選択を変える
        GcSpreadGrid_SyukeiHasusyori.Select(New CellRange(rowIndex, -1, 1, 1), SelectionType.Replace)
    End Sub
#End Region

#Region " ③ GcSpreadGrid ユーザー操作によるValueChangeイベント　※必要な場合のみ「ValueChangeイベント」をコピーする "

    ''' <summary>
    ''' GcSpreadGrid初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub 集計区分GcSpreadセル初期設定()
        ' The DataContext is either the 集計端数処理 wrapper, which exposes the KeisanSettei view model,
        ' or the KeisanSettei view model itself.
        Dim viewModelTmp As Kihon_ViewModel_集計端数処理 = Nothing

        Dim viewModel As Kihon_ViewModel_KeisanSettei = Nothing

        If Me.DataContext IsNot Nothing AndAlso TypeOf Me.DataContext Is Kihon_ViewModel_集計端数処理 Then
            viewModelTmp = TryCast(Me.DataContext, Kihon_ViewModel_集計端数処理)
            viewModel = viewModelTmp.ViewModel_KeisanSettei
        Else
            viewModel = TryCast(Me.DataContext, Kihon_ViewModel_KeisanSettei)
        End If

        ' Without an ItemsSource or a view model, nothing is configured and the cell types and
        ' Locked are left unchanged.
        If GcSpreadGrid_SyukeiHasusyori.ItemsSource Is Nothing Then
            Return
        End If
        If viewModel Is Nothing Then
            Return
        End If

        Dim cmbName As New ComboBoxCellType With {
            .SelectedValuePath = "Name",
            .ContentPath = "Name"
        }
        ' The 集計区分 list comes from the wrapper when there is one; the other lists always come from
        ' the inner view model.
        If viewModelTmp Is Nothing Then
            cmbName.ItemsSource = CType(viewModel.Get_選択リスト("明細ﾕｰｻﾞｰ集計区分"), IEnumerable)
        Else
            cmbName.ItemsSource = CType(viewModelTmp.Get_選択リスト("明細ﾕｰｻﾞｰ集計区分"), IEnumerable)
        End If

        ' The stored value is the Name text and the box is editable, so typed categories outside
        ' the list are accepted. The validator set in Loaded rejects duplicates.
        cmbName.ValueType = ComboBoxValueType.SelectedValue
        cmbName.IsEditable = True
        集計区分Column.CellType = cmbName

        Dim cmb明細金額丸め桁 As New ComboBoxCellType With {
            .SelectedValuePath = "ID",
            .ContentPath = "Name"
        }

        ' One cell-type instance is shared by both rounding-digit columns. The same happens below
        ' for both rounding-method columns.
        cmb明細金額丸め桁.ItemsSource = CType(viewModel.Get_選択リスト("集計端数処理丸め桁"), IEnumerable)
        cmb明細金額丸め桁.IsEditable = False

        明細金額丸め桁Column.CellType = cmb明細金額丸め桁
        単位当り丸め桁Column.CellType = cmb明細金額丸め桁

        Dim cmb端数処理 As New ComboBoxCellType With {
            .SelectedValuePath = "ID",
            .ContentPath = "Name"
        }

        cmb端数処理.ItemsSource = CType(viewModel.Get_選択リスト("集計端数処理方法"), IEnumerable)
        cmb端数処理.IsEditable = False

        単位当り端数処理Column.CellType = cmb端数処理
        明細金額端数処理Column.CellType = cmb端数処理

        ' The grid's Locked state mirrors IsReadOnly, and the right-click logic reads it to decide
        ' whether the menu is offered.
        If viewModel.IsReadOnly Then
            GcSpreadGrid_SyukeiHasusyori.Locked = True
        Else
            GcSpreadGrid_SyukeiHasusyori.Locked = False
        End If
    End Sub

#End Region

#Region " ④ ボタン動作 ※必要な場合のみ「PDFプレビュー_ContextMenu、行操作ボタン、アイテム並び順ボタン」をコピペする "

#Region " ⑥ 自動採番 ※必要な場合のみコピーする "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' In header row 0, column 1 spans columns 1–2 under 明細金額 and column 3 spans 3–4 under
        ' 単位当り金額. Column 0 and the corner span both header rows.
        With GcSpreadGrid_SyukeiHasusyori
            'カラムヘッダー行数を２行に設定
            .ColumnHeader.RowCount = 2

            '１行目カラムヘッダーのセル結合
            .ColumnHeader(0, 1).ColumnSpan = 2
            .ColumnHeader(0, 1).Text = "明細金額"
            .ColumnHeader(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader(0, 3).ColumnSpan = 2
            .ColumnHeader(0, 3).Text = "単位当り金額"
            .ColumnHeader(0, 3).HorizontalAlignment = CellHorizontalAlignment.Center

            .ColumnHeader(0, 0).RowSpan = 2

            .CornerHeader(0, 0).RowSpan = 2
        End With
    End Sub

    Private Sub GcSpreadGrid_SyukeiHasusyori_RowCollectionChanged(sender As Object, e As GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs) Handles GcSpreadGrid_SyukeiHasusyori.RowCollectionChanged
        Select Case e.Action
            Case CollectionChangedAction.Add
        End Select
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' disposedValue is set whether or not disposing is True, so cleanup runs at most once.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.removeRowMenuItem IsNot Nothing Then
                    RemoveHandler Me.removeRowMenuItem.Click, AddressOf Me.removeRowMenuItem_Click
                End If
                Me.DataContext = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' SuppressFinalize follows the usual dispose pattern, since the cleanup has already run
    ''' through Dispose(True).
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
