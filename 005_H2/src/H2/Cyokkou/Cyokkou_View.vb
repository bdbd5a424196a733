Option Strict Off
Imports System.Windows
Imports System.Windows.Controls

Namespace H2.Cyokkou
    ''' <summary>
    ''' The direct-cost (直接工事費) window of the larger program, which no file of the first commit holds:
    ''' plainest working form. Sekisan_ViewModel.Sekisan_Open opens it modeless on the dataset slot it loaded
    ''' (Application.Current.Properties "dataset_sekkeisyo" &amp; N); it shows that design document's title (T030
    ''' 工事名1 in the window title) and its 積算 (T030 積算1-4 titles of the estimates in use) and raises 開く
    ''' (open another document) and 閉じる (after it closed; the program ends when no window named "Cyokkou_View"
    ''' is left).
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
            Dim t030 As H2Classes.Model.DataSet_Sekkeisyo.T030Row = 設計書表題(dataset_index)
            If t030 IsNot Nothing AndAlso Not t030.IsA021_工事名1Null Then Title = "直接工事費 - " & t030.A021_工事名1
            For Each line As String In 設計書情報(t030)
                list.Items.Add(line)
            Next
            root.Children.Add(list)
            Content = root
        End Sub

        ''' <summary>The title row (T030) of the design document loaded into the dataset slot; Nothing when none.</summary>
        Private Shared Function 設計書表題(ByVal dataset_index As Integer) As H2Classes.Model.DataSet_Sekkeisyo.T030Row
            Dim ds = TryCast(Application.Current.Properties("dataset_sekkeisyo" & dataset_index.ToString), H2Classes.Model.DataSet_Sekkeisyo)
            If ds Is Nothing OrElse ds.T030.Count = 0 Then Return Nothing
            Return ds.T030(0)
        End Function

        ''' <summary>The document's title and the titles of the 積算 it uses (積算1-4 whose flag is set), as lines to show.</summary>
        Private Shared Function 設計書情報(ByVal t030 As H2Classes.Model.DataSet_Sekkeisyo.T030Row) As List(Of String)
            Dim lines As New List(Of String)
            If t030 Is Nothing Then Return lines
            If Not t030.IsA021_工事名1Null Then lines.Add("工事名: " & t030.A021_工事名1)
            For i As Integer = 0 To 3
                Dim flag = t030("Y01" & i.ToString & "_積算" & (i + 1).ToString)
                If IsDBNull(flag) OrElse Not CBool(flag) Then Continue For
                Dim title = t030("A01" & i.ToString & "_積算" & (i + 1).ToString & "_タイトル")
                lines.Add("積算" & (i + 1).ToString & ": " & If(IsDBNull(title), "", CStr(title)))
            Next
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
