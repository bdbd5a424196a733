''' <summary>
''' 計算設定詳細一覧: the detail list of every calculation setting (Get全計算設定マスタ一覧データ)
''' as item / content rows. 更新 writes the edited contents back into the list and closes with
''' True, so the caller stores them (Update計算設定マスタ一覧).
''' </summary>
Partial Public Class Master_View_KeisanSettei_SyosaiItiran
    Inherits Window

    ''' <summary>One entry of the list: its key and its content as text.</summary>
    Public Class ItiranItem
        Public Property Key As String
        Public Property Value As String
    End Class

    Private _list As Dictionary(Of String, Object)
    Private ReadOnly _items As New List(Of ItiranItem)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Shows the entries of list; False when there is nothing to show.</summary>
    Public Function ShowItiran(ByVal list As Dictionary(Of String, Object)) As Boolean
        _list = list
        _items.Clear()
        If list Is Nothing OrElse list.Count = 0 Then Return False
        For Each kv In list
            _items.Add(New ItiranItem With {.Key = kv.Key, .Value = If(kv.Value Is Nothing, "", kv.Value.ToString)})
        Next
        DataGrid_Itiran.ItemsSource = _items
        Return True
    End Function

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        DataGrid_Itiran.CommitEdit(DataGridEditingUnit.Row, True)
        For Each item In _items
            Dim old As Object = _list(item.Key)
            If If(old Is Nothing, "", old.ToString) <> item.Value Then _list(item.Key) = item.Value
        Next
        DialogResult = True
    End Sub
End Class
