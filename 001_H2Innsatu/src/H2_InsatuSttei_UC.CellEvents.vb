' Keeps the template grid GcSSImage_01 and the two item lists, GcSSNiniKomoku and GcSSFiledKomoku,
' in step with each other. Entering a list row fills combo-box choices and scrolls the template to
' the row's 座標 cell. Entering a template cell selects the list row mapped to it. Edits and focus
' changes on either side are pushed back through set_ValuesToTemplate. Shared flags carry an edit
' from its begin event to its end event: _IsNiniKomokuEditing and _IsFiledKomokuEditing for list
' edits, _IsTemplateEditing* for template edits, and _EditingRowIdx for the row being edited.
Option Explicit On
Option Strict Off

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Editors
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.Model.DataSet_Sonota

Partial Public Class H2_InsatuSttei_UC
	Inherits System.Windows.Controls.UserControl








	''' <summary>
	''' Handles a typed edit in a template cell and copies the text back to the list row chosen in
	''' GcSSImage_01_CellEnter, using the template-editing flags.
	''' </summary>
	Private Sub GcSSImage_01_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
		Try

			Dim edittxt As String = GcSSImage_01(e.CellPosition).Value

			'雛形項目の編集をおこなった場合、雛形項目⇒雛形項目内容を更新し、雛形項目の値を雛形に反映する
			If _IsTemplateEditingNiniKoumoku Then
				' Several rows can share one 項目名, so every row with the same name gets the new
				' 項目値, not only the row at _EditingRowIdx.
				Dim strKomokumei As String = GcSSNiniKomoku(_EditingRowIdx, "項目名").Value
				For idx = 0 To GcSSNiniKomoku.RowCount - 1
					Dim strKomokumeiLoop As String = GcSSNiniKomoku(idx, "項目名").Value
					If strKomokumei = strKomokumeiLoop Then
						GcSSNiniKomoku(idx, "項目値").Value = edittxt

						Dim target_Row As Integer
						Dim target_Col As Integer
						Dim foundRowIdx As Integer
						' A matching row with an empty 座標 still gets its 項目値, but nothing is
						' written into the template for it.
						If Me.get_CellPosition(GcSSNiniKomoku, GcSSImage_01.ActiveCellPosition.Column, GcSSImage_01.ActiveCellPosition.Row, foundRowIdx) AndAlso GcSSNiniKomoku(idx, "座標").Value <> "" Then
							Dim vm As New H2_Insatu_ViewModelSettei
							Dim cellPos As String = GcSSNiniKomoku(idx, "座標").Value
							Dim target_Copy_Row As Integer = -1  '汎用
							Dim target_Copy_Col As Integer = -1  '汎用
							' Cell_GetPosition turns the 座標 text into target_Row and target_Col;
							' the copy outputs start at -1 and are not used here.
							vm.Cell_GetPosition(cellPos, target_Row, target_Col, target_Copy_Row, target_Copy_Col)

							' One is subtracted from each value before it is used as a grid index.
							GcSSImage_01(target_Col - 1, target_Row - 1).Value = edittxt
						End If
					End If
				Next
				Dim vm1 As New H2_Insatu_ViewModel
				' Runs once after the loop with the edited text and the item name, together with
				' _dic設定値; the flag is then cleared so the next template edit is not treated as an
				' item edit.
				vm1.Image01_Setdata(edittxt, strKomokumei, _dic設定値)
				_IsTemplateEditingNiniKoumoku = False

				'雛形項目の編集をおこなった場合、フィールド項目⇒フィールド項目内容を更新し、雛形項目の値を雛形に反映する
			ElseIf _IsTemplateEditingFiledKomoku Then
				' Field items are updated only at _EditingRowIdx; unlike item rows, rows with the
				' same name are not matched.
				GcSSFiledKomoku(_EditingRowIdx, "項目値").Value = edittxt
				_IsTemplateEditingFiledKomoku = False
			End If
		Catch ex As Exception
			' Errors are logged as warnings to both the event log and the file log, and are not
			' rethrown.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
		Finally
			' In Finally, so the MouseMove handler is attached again on every exit, including
			' after an exception.
			AddHandler GcSSImage_01.MouseMove, AddressOf GcSSImage_01_MouseMove
		End Try
	End Sub

	Private Sub GcSSImage_01_LostFocus(sender As Object, e As RoutedEventArgs)
		' Commits any pending template edit when the grid loses focus.
		GcSSImage_01.CommitCellEdit(True)
	End Sub

	''' <summary>セルが編集開始されたのを検知</summary>
	Private Sub GcSSKomoku_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)
		' Skips the event when _InitFlg is 1 or when no items exist; the other list and template
		' handlers open with the same guard.
		If Not _InitFlg = 1 Then
			If Not _IsKomokuExist Then Exit Sub
		Else
			Exit Sub
		End If

		Dim gc As GcSpreadGrid = TryCast(sender, GcSpreadGrid)
		If gc Is Nothing Then Exit Sub

		' Only edits in the 項目値 column are tracked; other columns leave both editing flags
		' unchanged.
		If gc.ActiveColumn.Name <> "項目値" Then Exit Sub

		Select Case gc.Name
			Case "GcSSFiledKomoku"
				'フィールド項目の編集を開始した
				_IsFiledKomokuEditing = True
			Case "GcSSNiniKomoku"
				'雛形項目の編集を開始した
				_IsNiniKomokuEditing = True
		End Select
	End Sub

	''' <summary>セルが編集終了されたのを検知するイベント</summary>
	Private Sub GcSSKomoku_CellEditEnded(sender As Object, e As SpreadCellEditEndedEventArgs)
		Dim gc As GcSpreadGrid = TryCast(sender, GcSpreadGrid)
		If Not _InitFlg = 1 Then
			If Not _IsKomokuExist Then Exit Sub
		Else
			Exit Sub
		End If

		' Stops when there is no active cell, that is, when the row or column index is negative.
		If Not gc.ActiveCellPosition.Row >= 0 Then Exit Sub
		If Not gc.ActiveCellPosition.Column >= 0 Then Exit Sub

		'編集完了したセルの取得
		If Not (_IsNiniKomokuEditing OrElse _IsFiledKomokuEditing) Then Exit Sub
		If gc Is Nothing Then Exit Sub
		' Reaching this point needs a flag set by GcSSKomoku_CellBeginEdit, so only edits that
		' began in 項目値 are pushed to the template.
		If Not gc.ActiveCellPosition.ColumnName = "項目値" Then Exit Sub

		'選択された値を更新
		Call set_ValuesToTemplate()

		' The flag is cleared only after set_ValuesToTemplate has finished.
		Select Case gc.Name
			Case "GcSSNiniKomoku"
				'雛形項目の編集を完了した
				_IsNiniKomokuEditing = False
			Case "GcSSFiledKomoku"
				'フィールド項目の編集を完了した
				_IsFiledKomokuEditing = False
		End Select
	End Sub

	''' <summary>選択された行の入力候補を設定し、雛形上の該当セルに反転をかける</summary>
	Private Sub GcSS_CellEnter(sender As Object, e As SpreadCellEnterEventArgs)
		Console.WriteLine("GcSS_CellEnter")
		Try
			If Not _InitFlg = 1 Then
				If Not _IsKomokuExist Then Exit Sub
			Else
				Exit Sub
			End If

			' Rows whose セクション is empty are treated as blank and leave the cell as it is.
			Dim gc As GcSpreadGrid = DirectCast(sender, GcSpreadGrid)
			Dim comboBox As New ComboBoxCellType()

			'雛形項目設定時の制御
			If gc(e.Row, "セクション").Value Is Nothing Then
				'空白行の内容が入った場合はそこで処理を終了
				Exit Sub
			End If

			If gc.Columns(e.Column).Name = "項目名" Then
				' The first two characters of セクション pick the candidate list; for example, 基本 and
				' 環境 read from _dic基本項目.
				Dim sec As String = gc(e.Row, "セクション").Value.Substring(0, 2)

				Dim comboboxCtl As New ComboBoxCellType
				comboboxCtl.IsEditable = True

				' For GcSSNiniKomoku the combo box is set on the whole 項目名 column; for the other
				' grid it is set on the entered cell only.
				If gc.Name = "GcSSNiniKomoku" Then
					Dim kmk_List As New SkStringData
					Dim kmk_Data As New List(Of AtaiProperty)
					Dim index As Integer = 0
					If sec = "基本" Or sec = "環境" Then
						For Each kvp In _dic基本項目
							' A key from _dic基本項目 is offered only if the 属性 parameter in its value
							' contains the section prefix; Index counts only the entries that were
							' added, starting at 0.
							If kmk_List.PrmGet(kvp.Value, "属性").Contains(sec) = True Then
								Dim data As New AtaiProperty
								data.Index = index
								data.値 = kvp.Key
								index += 1
								kmk_Data.Add(data)
							End If
						Next
					Else
						' Any other section offers every key of _dic追加項目 without filtering.
						For Each kvp In _dic追加項目
							Dim data As New AtaiProperty
							data.Index = index
							data.値 = kvp.Key
							index += 1
							kmk_Data.Add(data)
						Next
					End If
					comboboxCtl.ContentPath = "値"
					comboboxCtl.ItemsSource = kmk_Data
					gc.Columns("項目名").CellType = comboboxCtl
				Else
					' Here the section is read from the fourth character of A001_セクション onward and
					' compared with the two-character prefix.
					comboboxCtl.ItemsSource = _lstKomokumei.Where(Function(p) p.A001_セクション.Substring(3) = sec).ToList
					comboboxCtl.ContentPath = "A010_リストデータ"
					DirectCast(gc(e.Row, e.Column), SpreadElement).CellType = comboboxCtl 'コンボボックス設定
				End If
			End If

			If gc.Columns(e.Column).Name = "項目計算式" OrElse gc.Columns(e.Column).Name = "出力条件" Then
				Dim koumoku_Section As String  '項目名取得用
				Dim keisanshiCbo As System.Collections.Generic.List(Of AtaiProperty)
				Dim cmb As ComboBoxCellType

				' Builds a category name from the section. For example, a 明細 row in the 出力条件
				' column gives 出力条件_明細, and the combo then lists T400 entries whose A000_名称_区分
				' contains 印刷関数_出力条件_明細.
				Select Case gc(e.Row, "セクション").Value.Substring(0, 2)
					Case "表題"
						koumoku_Section = "項目計算式_表題"
					Case "明細"
						koumoku_Section = "項目計算式_明細"
					Case "表末"
						koumoku_Section = "項目計算式_表末"
					Case Else
						koumoku_Section = ""
				End Select

				'出力条件の場合は書き換え
				If gc.Columns(e.Column).Name = "出力条件" Then
					Select Case gc(e.Row, "セクション").Value.Substring(0, 2)
						Case "表題"
							koumoku_Section = "出力条件_表題"
						Case "明細"
							koumoku_Section = "出力条件_明細"
						Case "表末"
							koumoku_Section = "出力条件_表末"
						Case Else
							' With an unknown section the name is empty, so every T400 entry
							' containing 印刷関数_ matches.
							koumoku_Section = ""
					End Select
				End If

				'コンボボックスに追加する項目を取得
				keisanshiCbo = New Generic.List(Of AtaiProperty)
				For i = 0 To _lstT400.Count - 1
					If _lstT400(i).A000_名称_区分.Contains("印刷関数_" & koumoku_Section) Then
						keisanshiCbo.Add(New AtaiProperty(3, _lstT400(i).A010_リストデータ))
					End If
				Next

				cmb = New ComboBoxCellType
				' Every choice is created with index 3, and the list is sorted by 値.
				cmb.ItemsSource = keisanshiCbo.OrderBy(Function(a) a.値).ToList
				cmb.IsEditable = True
				cmb.ContentPath = "値"
				' Narrow columns get a drop-down 300 wide so long formulas can be read; wider
				' columns keep the default.
				If gc.GetColumnWidth(e.Column) < 300 Then cmb.DropDownWidth = 300

				DirectCast(gc(e.Row, e.Column), SpreadElement).CellType = cmb 'コンボボックス設定

			End If

			'セルが選択された際に、雛形上の当該項目（表題、明細、表末)内容を反転させる処理
			If gc(e.Row, "座標").Value <> "" Then
				Dim target_Row As Integer
				Dim target_Col As Integer

				Dim vm As New H2_Insatu_ViewModelSettei
				Dim cellPos As String = gc(e.Row, "座標").Value
				Dim target_Copy_Row As Integer = -1  '汎用
				Dim target_Copy_Col As Integer = -1  '汎用
				vm.Cell_GetPosition(cellPos, target_Row, target_Col, target_Copy_Row, target_Copy_Col)

				' A 座標 that falls outside the template grid stops the highlight and leaves
				' _TemplateActiveCell unchanged.
				If Not CellIsInRangeOf(GcSSImage_01, target_Col - 1, target_Row - 1) Then Exit Sub

				' Scrolls the template so the target cell is at the top left, records it as the
				' active template cell and highlights it.
				GcSSImage_01.ShowCell(target_Col - 1, target_Row - 1, VerticalPosition.Top, HorizontalPosition.Left)
				_TemplateActiveCell = GcSSImage_01.Cells(target_Col - 1, target_Row - 1)
				Call Cell_HighlightOn(gc)
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
		End Try
	End Sub

	Private Sub GcSS_CellLeave(sender As Object, e As SpreadCellLeaveEventArgs)
		Console.WriteLine("GcSS_CellLeave")
		Try
			If Not _InitFlg = 1 Then
				If Not _IsKomokuExist Then Exit Sub
			Else
				Exit Sub
			End If

			Dim gc As GcSpreadGrid = DirectCast(sender, GcSpreadGrid)
			' A leave with no active row, or with a row that has no 座標, does not update the
			' template.
			Dim activeRow As Integer = gc.ActiveRowIndex
			If activeRow = -1 Then
				Exit Sub
			Else
				If gc(activeRow, "座標").Value = "" Then
					Exit Sub
				End If
			End If

			Call set_ValuesToTemplate()
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
		End Try
	End Sub

	''' <summary>雛形のセルをクリックした場合のイベントハンドラ(フィールド項目・雛形項目のセルを更新)</summary>
	Private Sub GcSSImage_01_CellEnter(sender As Object, e As SpreadCellEnterEventArgs)
		Console.WriteLine("GcSSImage_01_CellEnter")
		Try
			If Not _InitFlg = 1 Then
				If Me._IsCellDragging Then Exit Sub
			Else
				Exit Sub
			End If

			' Stored before the lookup and set back to Nothing when no list row matches, which
			' makes GcSSImage_01_CellLeave skip its update.
			Me._TemplateActiveCell = GcSSImage_01.ActiveCell

			'雛形項目から該当セルを取得し、選択した状態にする
			If Me.get_CellPosition(GcSSNiniKomoku, GcSSImage_01.ActiveCellPosition.Column, GcSSImage_01.ActiveCellPosition.Row, _EditingRowIdx) Then
				' Detached while the active cell is moved from code, so GcSS_CellEnter and
				' GcSS_CellLeave do not run for this move.
				RemoveHandler GcSSNiniKomoku.CellEnter, AddressOf GcSS_CellEnter
				RemoveHandler GcSSNiniKomoku.CellLeave, AddressOf GcSS_CellLeave

				' Item rows are opened at 項目値, but field rows at 項目名; both are scrolled with
				' column index 4.
				GcSSNiniKomoku.ActiveCellPosition = New CellPosition(_EditingRowIdx, "項目値")
				GcSSNiniKomoku.ShowCell(_EditingRowIdx, 4, VerticalPosition.Top, HorizontalPosition.Left)
				Call Cell_HighlightOn(GcSSNiniKomoku)

				AddHandler GcSSNiniKomoku.CellEnter, AddressOf GcSS_CellEnter
				AddHandler GcSSNiniKomoku.CellLeave, AddressOf GcSS_CellLeave

				'フィールド項目から該当セルを取得し、選択した状態にする
			ElseIf Me.get_CellPosition(GcSSFiledKomoku, GcSSImage_01.ActiveCellPosition.Column, GcSSImage_01.ActiveCellPosition.Row, _EditingRowIdx) Then
				' The field list is searched only when the item list has no match for the template
				' cell.
				RemoveHandler GcSSFiledKomoku.CellEnter, AddressOf GcSS_CellEnter
				RemoveHandler GcSSFiledKomoku.CellLeave, AddressOf GcSS_CellLeave

				GcSSFiledKomoku.ActiveCellPosition = New CellPosition(_EditingRowIdx, "項目名")
				GcSSFiledKomoku.ShowCell(_EditingRowIdx, 4, VerticalPosition.Top, HorizontalPosition.Left)
				Call Cell_HighlightOn(GcSSFiledKomoku)

				AddHandler GcSSFiledKomoku.CellEnter, AddressOf GcSS_CellEnter
				AddHandler GcSSFiledKomoku.CellLeave, AddressOf GcSS_CellLeave
			Else
				_TemplateActiveCell = Nothing
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
		End Try
	End Sub

	''' <summary>雛形のセルからフォーカスが外れた場合のイベントハンドラ</summary>
	Private Sub GcSSImage_01_CellLeave(sender As Object, e As SpreadCellLeaveEventArgs)
		Console.WriteLine("GcSSImage_01_CellLeave")
		Try
			If Not _InitFlg = 1 Then
				' Pushes values only when the cell being left was mapped to a list row.
				If Not _TemplateActiveCell Is Nothing Then
					Call set_ValuesToTemplate()
				End If
			Else
				Exit Sub
			End If
		Catch ex As Exception
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
		End Try
	End Sub

	Private Sub GcSSFiledKomoku_EditElementShowing(sender As Object, e As EditElementShowingEventArgs)
		Dim row As Integer = GcSSFiledKomoku.ActiveRowIndex
		Dim column As Integer = GcSSFiledKomoku.ActiveColumnIndex
		Dim cell As Cell = GcSSFiledKomoku(row, column)

		' For combo-box cells in the セルタイプ column, GcSpread_SelectionChanged is attached to the
		' editor each time the editor is shown.
		If TypeOf cell.InheritedCellType Is ComboBoxCellType Then
			Dim editElement = TryCast(GcSSFiledKomoku.EditElement, GcComboBox)
			If editElement IsNot Nothing Then
				If CType(sender, GcSpreadGrid).Columns(column).Name = "セルタイプ" Then
					AddHandler editElement.SelectionChanged, AddressOf GcSpread_SelectionChanged
				End If
			End If
		End If
	End Sub

	Private Sub GcSSNiniKomoku_EditElementShowing(sender As Object, e As EditElementShowingEventArgs)
		Dim row As Integer = GcSSNiniKomoku.ActiveRowIndex
		Dim column As Integer = GcSSNiniKomoku.ActiveColumnIndex
		Dim cell As Cell = GcSSNiniKomoku(row, column)

		If TypeOf cell.InheritedCellType Is ComboBoxCellType Then
			Dim editElement = TryCast(GcSSNiniKomoku.EditElement, GcComboBox)
			If editElement IsNot Nothing Then
				' Works like the field-list version, but for the コントロール column and with
				' GcSSNiniKomoku_SelectionChanged.
				If CType(sender, GcSpreadGrid).Columns(column).Name = "コントロール" Then
					AddHandler editElement.SelectionChanged, AddressOf GcSSNiniKomoku_SelectionChanged
				End If
			End If
		End If
	End Sub

End Class
