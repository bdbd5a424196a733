' Shows a dialog that lists the keys of a caller-supplied string-to-flag dictionary, with each
' item preselected from its flag. On OK it writes each item's selection back into the same
' dictionary; Cancel leaves the dictionary untouched.
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Select_View_ListBox.xaml の相互作用ロジック
''' </summary>
Partial Public Class Select_View_ListBox
    Public Property _dic() As Dictionary(Of String, Boolean)
    Public Property _strTitle() As String = ""
    Public Property _strSetumei() As String = ""
    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        InitializeComponent()

    End Sub
    Private Sub Select_View_KiniriKosyuShitei_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ListBox1.Items.Clear()
        TextBlock_Setumei.Text = _strSetumei
        TextBlock_Title.Text = _strTitle
        ' _dic must be set before the window loads. Text from the marker [非表示] onward is hidden:
        ' key "Item[非表示]x" shows as "Item", and a key without the marker shows in full.
        For Each kvp As KeyValuePair(Of String, Boolean) In _dic
            Dim item As New ListBoxItem
            item.IsSelected = kvp.Value
            item.Content = Split(kvp.Key, "[非表示]")(0)
            ListBox1.Items.Add(item)
        Next
    End Sub
    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        Dim _i As Integer = 0
        ' Item i is matched to the i-th key because the items were added in the dictionary's own
        ' order.
        For _i = 0 To _dic.Count - 1
            _dic(_dic.Keys(_i)) = CBool(ListBox1.Items(_i).Isselected)
        Next
        Me.DialogResult = True
        Me.Close()
    End Sub

End Class
