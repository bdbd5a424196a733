Option Strict Off
Imports System.Windows
Imports System.Windows.Controls

Namespace H2.Cyokkou
    ''' <summary>
    ''' The direct-cost (直接工事費) window of the larger program, which no file of the first commit holds:
    ''' plainest working form. Sekisan_ViewModel.Sekisan_Open opens it modeless on the dataset slot it loaded
    ''' (Application.Current.Properties "dataset_sekkeisyo…" / "dic_sekkeisyo_…N"); it shows that design
    ''' document's title and 積算 and raises 開く (open another document) and 閉じる (after it closed; the
    ''' program ends when no window named "Cyokkou_View" is left).
    ''' </summary>
    Public Class Cyokkou_View
        Inherits Window

        Public Event 開く(ByVal sender As Object, ByVal e As EventArgs)
        Public Event 閉じる(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>The dataset slot (select_dataset_index) this window shows.</summary>
        Public ReadOnly Property DatasetIndex As Integer

        Public Sub New(ByVal dataset_index As Integer)
            DatasetIndex = dataset_index
            Name = "Cyokkou_View"
            Title = "直接工事費"
            Width = 640
            Height = 420
            WindowStartupLocation = WindowStartupLocation.CenterScreen

            Dim root As New DockPanel With {.Margin = New Thickness(8)}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            DockPanel.SetDock(buttons, Dock.Bottom)
            Dim buttonOpen As New Button With {.Content = "開く", .Width = 90, .Margin = New Thickness(4)}
            Dim buttonClose As New Button With {.Content = "閉じる", .Width = 90, .Margin = New Thickness(4)}
            AddHandler buttonOpen.Click, Sub() RaiseEvent 開く(Me, EventArgs.Empty)
            AddHandler buttonClose.Click, Sub() Me.Close()
            buttons.Children.Add(buttonOpen)
            buttons.Children.Add(buttonClose)
            root.Children.Add(buttons)

            Dim list As New ListBox
            For Each line As String In 設計書情報(dataset_index)
                list.Items.Add(line)
            Next
            root.Children.Add(list)
            Content = root
        End Sub

        ''' <summary>The loaded design document's 積算 numbers and the direct-cost slot, as lines to show.</summary>
        Private Shared Function 設計書情報(ByVal dataset_index As Integer) As List(Of String)
            Dim lines As New List(Of String)
            lines.Add("データセット: " & dataset_index.ToString)
            Dim props = Application.Current.Properties
            Dim dicL001 = TryCast(props("dic_sekkeisyo_index_t031_l001" & dataset_index.ToString), Dictionary(Of String, Integer))
            If dicL001 IsNot Nothing Then
                For Each kv In dicL001
                    lines.Add("積算No " & kv.Key)
                Next
            End If
            Return lines
        End Function

        Protected Overrides Sub OnClosed(ByVal e As EventArgs)
            MyBase.OnClosed(e)
            ' Name is cleared first so the handler no longer counts this window as open.
            Name = ""
            RaiseEvent 閉じる(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
