Imports System.Collections
Imports GrapeCity.Windows.SpreadGrid

Namespace SkClasses.WPF.Windows.SpreadGrid

    ''' <summary>
    ''' GcSpreadGrid with the maker's additions: a row menu (ContextMenu_RowsHeader_RightButtonDown with コピー /
    ''' 切り取り / 貼り付け / 挿入 / 削除), opened by a right click on the row header, whose 挿入 and 削除 insert or remove
    ''' the row under the active cell and report it (insertedRowItem / deletedRowItem) while
    ''' blnContextMenu_RowsHeader_RightButtonDown is set (the default); cell tool tips
    ''' kept per row and column (ToolTip_Update対応表); the count of rows left visible by a filter; and
    ''' ClipboardPasted after Ctrl+V. Callers may hang their own handlers on the menu items.
    ''' </summary>
    Public Class ExGcSpreadGrid
        Inherits GcSpreadGrid

        Public ContextMenu_RowsHeader_RightButtonDown As ContextMenu
        Public copyRowMenuItem As MenuItem
        Public cutRowMenuItem As MenuItem
        Public pasteRowMenuItem As MenuItem
        Public insertRowMenuItem As MenuItem
        Public removeRowMenuItem As MenuItem

        ''' <summary>True (the default): a right click on the row header opens the row menu, and its 挿入 / 削除 act on the rows.</summary>
        Public Property blnContextMenu_RowsHeader_RightButtonDown As Boolean = True

        Public Event insertedRowItem(ByVal insertRowIndex As Integer)
        Public Event deletedRowItem(ByVal deleteRowIndex As Integer)
        Public Event ClipboardPasted(ByVal sender As Object, ByVal e As EventArgs)

        Private ReadOnly _toolTips As New Dictionary(Of String, String)

        Public Sub New()
            MyBase.New()
            ContextMenu_RowsHeader_RightButtonDown = New ContextMenu
            copyRowMenuItem = New MenuItem With {.Header = "コピー"}
            cutRowMenuItem = New MenuItem With {.Header = "切り取り"}
            pasteRowMenuItem = New MenuItem With {.Header = "貼り付け"}
            insertRowMenuItem = New MenuItem With {.Header = "挿入"}
            removeRowMenuItem = New MenuItem With {.Header = "削除"}
            With ContextMenu_RowsHeader_RightButtonDown.Items
                .Add(copyRowMenuItem)
                .Add(cutRowMenuItem)
                .Add(pasteRowMenuItem)
                .Add(insertRowMenuItem)
                .Add(removeRowMenuItem)
            End With
            AddHandler insertRowMenuItem.Click, AddressOf InsertRowMenuItem_Click
            AddHandler removeRowMenuItem.Click, AddressOf RemoveRowMenuItem_Click
        End Sub

#Region "行メニュー"

        Protected Overrides Sub OnMouseRightButtonUp(ByVal e As MouseButtonEventArgs)
            MyBase.OnMouseRightButtonUp(e)
            If blnContextMenu_RowsHeader_RightButtonDown AndAlso ContextMenu_RowsHeader_RightButtonDown IsNot Nothing AndAlso
               HitTest(e.GetPosition(Me)).Area = SpreadArea.RowHeader Then
                ContextMenu_RowsHeader_RightButtonDown.PlacementTarget = Me
                ContextMenu_RowsHeader_RightButtonDown.IsOpen = True
                e.Handled = True
            End If
        End Sub

        Private Function SourceList() As IList
            Dim lst = TryCast(ItemsSource, IList)
            If lst Is Nothing OrElse lst.IsFixedSize OrElse lst.IsReadOnly Then Return Nothing
            Return lst
        End Function

        Private Shared Function ItemTypeOf(ByVal lst As IList) As Type
            For Each i In lst.GetType.GetInterfaces
                If i.IsGenericType AndAlso i.GetGenericTypeDefinition Is GetType(IList(Of )) Then Return i.GetGenericArguments(0)
            Next
            If lst.Count > 0 AndAlso lst(0) IsNot Nothing Then Return lst(0).GetType
            Return Nothing
        End Function

        ''' <summary>Inserts a row (a new item when the grid shows a list) above the active row, or at the end.</summary>
        Private Sub InsertRowMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
            If Not blnContextMenu_RowsHeader_RightButtonDown Then Return
            Dim index As Integer = If(ActiveRowIndex < 0, RowCount, ActiveRowIndex)
            Dim lst = SourceList()
            If lst IsNot Nothing Then
                Dim t = ItemTypeOf(lst)
                If t Is Nothing OrElse t.IsAbstract Then Return
                lst.Insert(Math.Min(index, lst.Count), Activator.CreateInstance(t))
            ElseIf ItemsSource Is Nothing Then
                Rows.Insert(index, 1)
            Else
                Return
            End If
            RaiseEvent insertedRowItem(index)
        End Sub

        ''' <summary>Removes the active row (its item when the grid shows a list).</summary>
        Private Sub RemoveRowMenuItem_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
            If Not blnContextMenu_RowsHeader_RightButtonDown Then Return
            Dim index As Integer = ActiveRowIndex
            If index < 0 OrElse index >= RowCount Then Return
            Dim lst = SourceList()
            If lst IsNot Nothing Then
                If index >= lst.Count Then Return
                lst.RemoveAt(index)
            ElseIf ItemsSource Is Nothing Then
                Rows.RemoveAt(index, 1)
            Else
                Return
            End If
            RaiseEvent deletedRowItem(index)
        End Sub

#End Region

#Region "ツールチップ"

        Private Shared Function TipKey(ByVal row As Integer, ByVal columnName As String) As String
            Return row.ToString & ControlChars.Tab & columnName
        End Function

        ''' <summary>Sets (or with "" removes) the tool tip of the cell at row / column name.</summary>
        Public Sub ToolTip_Update対応表(ByVal row As Integer, ByVal columnName As String, ByVal text As String)
            Dim key = TipKey(row, columnName)
            If String.IsNullOrEmpty(text) Then
                _toolTips.Remove(key)
            Else
                _toolTips(key) = text
            End If
        End Sub

        Public Sub ToolTip_対応表_Clear()
            _toolTips.Clear()
            ToolTip = Nothing
        End Sub

        Private Sub ExGcSpreadGrid_CellEnter(ByVal sender As Object, ByVal e As SpreadCellEnterEventArgs) Handles Me.CellEnter
            Dim text As String = Nothing
            If e.Column >= 0 AndAlso e.Column < Columns.Count Then
                Dim col = Columns(e.Column)
                If Not _toolTips.TryGetValue(TipKey(e.Row, col.Name), text) Then _toolTips.TryGetValue(TipKey(e.Row, e.Column.ToString), text)
            End If
            ToolTip = text
        End Sub

#End Region

        ''' <summary>The rows a filter leaves visible.</summary>
        Public ReadOnly Property FilteredRowsCount As Integer
            Get
                Dim n As Integer = 0
                For i As Integer = 0 To Rows.Count - 1
                    If Rows(i).IsVisible Then n += 1
                Next
                Return n
            End Get
        End Property

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Key = Key.V AndAlso (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control Then
                RaiseEvent ClipboardPasted(Me, EventArgs.Empty)
            End If
        End Sub

    End Class

End Namespace
