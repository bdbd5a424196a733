' Shows the rounding target chosen in the calculation-settings view model by tinting cells in two
' grids: the header amount grid and the detail grid. The view model raises
' CurrentHasuSyoriMeisaiChanged, and the handler first sets the visibility of the 明細種類 columns. It
' then clears the cells it tinted last time and tints the cells that match the new target. The
' tinted range and header cell are kept in fields so the next event can undo them. The Loaded
' handler subscribes to the event of whatever view model is the DataContext, and Dispose
' unsubscribes and releases the DataContext.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Annotations
Imports H2.Kihon.Kihon_Model
Imports H2.Kihon.Kihon_ViewModel
Imports H2.Kihon.Kihon_View
Partial Public Class Kihon_View_MeisaiUtiwake_UC
    Implements IDisposable
    Dim _activeCell_明細詳細 As GrapeCity.Windows.SpreadGrid.CellPosition
    ''' <summary>
    ''' Detail-grid cells whose backgrounds were last tinted, stored as start row and column plus
    ''' row and column counts. It stays Nothing until the first detail highlight, so the clearing
    ''' loop is skipped until then.
    ''' </summary>
    Dim _activeCellRange_明細詳細 As GrapeCity.Windows.SpreadGrid.CellRange
    ''' <summary>
    ''' Header cell last tinted; once it differs from CellPosition.Empty, every later event clears
    ''' both header amount cells.
    ''' </summary>
    Dim _activeCell_表題 As GrapeCity.Windows.SpreadGrid.CellPosition

    ''' <summary>
    ''' Guard so the cleanup in Dispose(Boolean) runs only on the first call.
    ''' </summary>
    Private disposedValue As Boolean
    ''' <summary>
    ''' Event handler for CurrentHasuSyoriMeisaiChanged: undo the old tint, work out the new range
    ''' from e.項目名 (and for the quantity item, from the tree node's classification), then tint that
    ''' range. Anything other than a Kihon_ViewModel_KeisanSettei DataContext makes it do nothing.
    ''' </summary>
    Private Sub CurrentHasuSyoriMeisaiChanged(sender As Object, e As CurrentHasuSyoriMeisaiChangedEventArgs)
        Dim _vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If _vm IsNot Nothing Then
            ' Both grids' 明細種類 columns follow the view model flag on every event, even when the
            ' highlighting below returns early.
            If _vm.明細種類ColumnVisible Then
                表題明細種類Column.IsVisible = True
                明細明細種類Column.IsVisible = True
            Else
                表題明細種類Column.IsVisible = False
                明細明細種類Column.IsVisible = False
            End If

            ' Any grid lookup failure below is shown to the user in a message box, so the
            ' exception does not go back to the code that raised the event.
            Try
                Dim _col As Integer = 0
                Dim _sameRow As Integer = -1

                ' The grid may have shrunk since the range was saved, so each index is checked
                ' before use. For example, if the saved range covers rows 0 to 9 and the grid now
                ' has 5 rows, clearing stops after row 4.
                If _activeCellRange_明細詳細 IsNot Nothing Then
                    For _row = 0 To _activeCellRange_明細詳細.RowCount - 1
                        If GcSpreadGrid_MeisaiSyosai.RowCount - 1 < _activeCellRange_明細詳細.Row + _row Then
                            Exit For
                        End If
                        For _col2 = 0 To _activeCellRange_明細詳細.ColumnCount - 1
                            If GcSpreadGrid_MeisaiSyosai.ColumnCount - 1 < _activeCellRange_明細詳細.Column + _col2 Then
                                Exit For
                            End If
                            DirectCast(GcSpreadGrid_MeisaiSyosai.Cells(_activeCellRange_明細詳細.Row + _row, _activeCellRange_明細詳細.Column + _col2), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = Nothing
                        Next
                    Next
                End If

                ' Both amount cells in header row 0 are cleared, whichever one was tinted, and
                ' only when the header grid has a row.
                If _activeCell_表題 <> GrapeCity.Windows.SpreadGrid.CellPosition.Empty Then
                    If GcSpreadGrid_MeisaiSyosai_Header.RowCount > 0 Then
                        DirectCast(GcSpreadGrid_MeisaiSyosai_Header.Cells(0, "単位当たり金額"), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = Nothing
                        DirectCast(GcSpreadGrid_MeisaiSyosai_Header.Cells(0, "合計金額"), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = Nothing
                    End If
                End If

                ' Each item name is matched against the enum member's own name from ToString("F")
                ' and also against the literal aliases listed with it.
                Select Case e.項目名
                    Case 端数処理設定対象.表題_単位当り金額.ToString("F"), "単位当り金額", "表題_単位当り", "表題_単位当たり"
                        ' Header highlights apply only to row 0 of the column keyed "単位当たり金額"; an
                        ' empty header grid leaves nothing tinted.
                        _col = GcSpreadGrid_MeisaiSyosai_Header.Columns("単位当たり金額").Index
                        If GcSpreadGrid_MeisaiSyosai_Header.RowCount > 0 Then
                            GcSpreadGrid_MeisaiSyosai_Header.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, _col)
                            DirectCast(GcSpreadGrid_MeisaiSyosai_Header.ActiveCell, GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                            ' Recorded so the next event clears the header amount cells.
                            _activeCell_表題 = GcSpreadGrid_MeisaiSyosai_Header.ActiveCellPosition
                            DirectCast(GcSpreadGrid_MeisaiSyosai_Header.Cells(0, _col), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                        End If
                    Case 端数処理設定対象.表題_合計.ToString("F"), "表題_合計金額"
                        _col = GcSpreadGrid_MeisaiSyosai_Header.Columns("合計金額").Index
                        If GcSpreadGrid_MeisaiSyosai_Header.RowCount > 0 Then
                            GcSpreadGrid_MeisaiSyosai_Header.ActiveCellPosition = New GrapeCity.Windows.SpreadGrid.CellPosition(0, _col)
                            DirectCast(GcSpreadGrid_MeisaiSyosai_Header.ActiveCell, GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                            _activeCell_表題 = GcSpreadGrid_MeisaiSyosai_Header.ActiveCellPosition
                            DirectCast(GcSpreadGrid_MeisaiSyosai_Header.Cells(0, _col), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                        End If
                    ' The detail column is keyed by the first two characters of the item name, so
                    ' "数量率端数処理" selects column "数量" and "単価率端数処理" selects "単価".
                    Case "数量率端数処理", "単価率端数処理"
                        Dim _columnName As String = e.項目名.Substring(0, 2)
                        If GcSpreadGrid_MeisaiSyosai.Columns(_columnName) IsNot Nothing Then
                            _col = GcSpreadGrid_MeisaiSyosai.Columns(_columnName).Index
                            ' Whole column: from row 0 for RowCount rows, one column wide.
                            _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(0, _col, GcSpreadGrid_MeisaiSyosai.RowCount, 1)
                        Else
                            Return
                        End If
                        ' Besides the grid selection, each cell's own Background is set. That
                        ' per-cell tint is what the clearing loop at the top undoes on the next
                        ' event.
                        GcSpreadGrid_MeisaiSyosai.Select(_activeCellRange_明細詳細, GrapeCity.Windows.SpreadGrid.SelectionType.Column)
                        GcSpreadGrid_MeisaiSyosai.SelectionBackground = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                        For _row = 0 To _activeCellRange_明細詳細.RowCount - 1
                            For _col2 = 0 To _activeCellRange_明細詳細.ColumnCount - 1
                                DirectCast(GcSpreadGrid_MeisaiSyosai.Cells(_activeCellRange_明細詳細.Row + _row, _activeCellRange_明細詳細.Column + _col2), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                            Next
                        Next
                    Case Else
                        ' Drops the "明細_" prefix to get the column key, e.g. "明細_数量" becomes "数量".
                        ' Names without the prefix are used unchanged.
                        Dim _columnName As String = e.項目名.Replace("明細_", "")
                        If GcSpreadGrid_MeisaiSyosai.Columns(_columnName) IsNot Nothing Then
                            _col = GcSpreadGrid_MeisaiSyosai.Columns(_columnName).Index
                            ' Only the quantity item can narrow the tint to a single row, and how
                            ' it does so depends on the parent classification of the tree node.
                            If e.項目名 = 端数処理設定対象.明細_数量.ToString("F") Then
                                Select Case e.TreeViewModel_計算設定_端数処理.親明細区分
                                    ' "J": tints the first row whose 区分 text equals the node's
                                    ' 明細集計区分. Without a 区分 column, every row is compared using the
                                    ' same blank value.
                                    Case "J"
                                        For _row = 0 To GcSpreadGrid_MeisaiSyosai.RowCount - 1
                                            Dim _区分 As String
                                            If GcSpreadGrid_MeisaiSyosai.Columns("区分") Is Nothing Then
                                                _区分 = ""
                                            Else
                                                _区分 = GcSpreadGrid_MeisaiSyosai.Cells(_row, "区分").Text
                                            End If
                                            If _区分 = e.TreeViewModel_計算設定_端数処理.明細集計区分 Then
                                                _sameRow = _row
                                                Exit For
                                            End If
                                        Next
                                        ' If no row matches, _sameRow stays -1 and nothing
                                        ' new is tinted.
                                        If _sameRow < 0 Then
                                            Return
                                        End If
                                        _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(_sameRow, _col, 1, 1)
                                    ' "B": a row with 明細区分 "D" matches when "D" joined with its
                                    ' 集計区分ID equals 明細集計区分, e.g. ID "05" gives "D05". Any other
                                    ' row matches when its 明細区分 equals the node's 明細区分. The first
                                    ' match wins.
                                    Case "B"
                                        For _row = 0 To GcSpreadGrid_MeisaiSyosai.RowCount - 1
                                            Dim _明細区分 As String
                                            If GcSpreadGrid_MeisaiSyosai.Columns("明細区分") Is Nothing Then
                                                _明細区分 = ""
                                            Else
                                                _明細区分 = GcSpreadGrid_MeisaiSyosai.Cells(_row, "明細区分").Text
                                            End If

                                            If _明細区分 = "D" Then
                                                Dim _集計区分ID As String
                                                If GcSpreadGrid_MeisaiSyosai.Columns("集計区分ID") Is Nothing Then
                                                    _集計区分ID = ""
                                                Else
                                                    _集計区分ID = GcSpreadGrid_MeisaiSyosai.Cells(_row, "集計区分ID").Text
                                                End If
                                                If (_明細区分 & _集計区分ID) = e.TreeViewModel_計算設定_端数処理.明細集計区分 Then
                                                    _sameRow = _row
                                                    Exit For
                                                End If
                                            Else
                                                Dim _集計区分ID As String = ""
                                                If _明細区分 = e.TreeViewModel_計算設定_端数処理.明細区分 Then
                                                    _sameRow = _row
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        ' With no matching row, the old tint is already cleared
                                        ' and nothing new is tinted. The saved range keeps its old
                                        ' value.
                                        If _sameRow < 0 Then
                                            Return
                                        End If
                                        _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(_sameRow, _col, 1, 1)
                                    ' Other parent classifications tint the whole quantity column.
                                    Case Else
                                        _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(0, _col, GcSpreadGrid_MeisaiSyosai.RowCount, 1)
                                End Select
                            Else
                                ' Items other than the quantity item always tint their whole
                                ' column.
                                _activeCellRange_明細詳細 = New GrapeCity.Windows.SpreadGrid.CellRange(0, _col, GcSpreadGrid_MeisaiSyosai.RowCount, 1)
                            End If
                        Else
                            ' An item name with no matching detail column returns here, after the
                            ' previous highlight has been cleared.
                            Return
                        End If
                        GcSpreadGrid_MeisaiSyosai.Select(_activeCellRange_明細詳細, GrapeCity.Windows.SpreadGrid.SelectionType.Column)
                        GcSpreadGrid_MeisaiSyosai.SelectionBackground = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))

                        For _row = 0 To _activeCellRange_明細詳細.RowCount - 1
                            For _col2 = 0 To _activeCellRange_明細詳細.ColumnCount - 1
                                DirectCast(GcSpreadGrid_MeisaiSyosai.Cells(_activeCellRange_明細詳細.Row + _row, _activeCellRange_明細詳細.Column + _col2), GrapeCity.Windows.SpreadGrid.Data.SpreadElement).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#2CFF4500"), Color))
                            Next
                        Next

                End Select

            Catch ex As Exception
                ' Only the exception message is shown; the highlight may be left partly applied.
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Subscribes to the view model that is the DataContext when the control loads. Loaded can fire
    ''' more than once in WPF, so the handler is removed before it is added, which keeps a single
    ''' subscription.
    ''' </summary>
    Private Sub Kihon_View_MeisaiUtiwake_UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim _vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
        If _vm IsNot Nothing Then
            RemoveHandler _vm.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged
            AddHandler _vm.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged
        End If

    End Sub

    ''' <summary>
    ''' Standard dispose pattern. On an explicit dispose it detaches the handler from the current
    ''' DataContext's view model and clears the DataContext. disposedValue is set whether or not
    ''' disposing is True.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                Dim _vm As Kihon_ViewModel_KeisanSettei = TryCast(DataContext, Kihon_ViewModel_KeisanSettei)
                If _vm IsNot Nothing Then
                    RemoveHandler _vm.CurrentHasuSyoriMeisaiChanged, AddressOf CurrentHasuSyoriMeisaiChanged
                End If
                DataContext = Nothing

            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを 'Dispose(disposing As Boolean)' メソッドに記述します
        Dispose(disposing:=True)
        ' Tells the runtime not to run a finalizer for this instance once cleanup has already run.
        GC.SuppressFinalize(Me)
    End Sub
End Class
