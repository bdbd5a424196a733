Namespace H2Classes.View

    ''' <summary>
    ''' The unit-price document conversion window (単価資料変換) that part 007's mode 基礎単価改訂 opens modally
    ''' (H2_SP_Yobidashi.HikitugiHantei.vb) before the run goes on into the normal unit-price table. It is handed the
    ''' caller's data (dic設定: Renkei's dicNet) and revises in it the base prices the run then reads back: the T010
    ''' records ("T010_…", tab-separated "A001=code", "C014=current price"). The user names a unit-price document,
    ''' text with one price a line in the layout the program writes its unit prices in (Data_AI用単価情報: コード,
    ''' 名称, 規格, 単位, 単価, tab-separated; a line whose last field is no number, such as the header, is skipped),
    ''' and 変換 sets C014 of every T010 record whose A001 is a code of the document.
    ''' </summary>
    Public Class View_単価資料変換
        Inherits System.Windows.Window

        ''' <summary>The caller's data; its T010 records are revised in place.</summary>
        Public Property dic設定 As Dictionary(Of String, Object)

        Private ReadOnly _txtFile As New System.Windows.Controls.TextBox With {.Margin = New System.Windows.Thickness(4)}
        Private ReadOnly _lblResult As New System.Windows.Controls.TextBlock With {.Margin = New System.Windows.Thickness(4)}

        Public Sub New()
            Title = "単価資料変換"
            Width = 480
            Height = 200
            WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen
            Dim btnFile As New System.Windows.Controls.Button With {.Content = "参照", .Margin = New System.Windows.Thickness(4)}
            Dim btnRun As New System.Windows.Controls.Button With {.Content = "変換", .Margin = New System.Windows.Thickness(4), .Width = 80}
            Dim btnClose As New System.Windows.Controls.Button With {.Content = "閉じる", .Margin = New System.Windows.Thickness(4), .Width = 80}
            AddHandler btnFile.Click, Sub() 参照()
            AddHandler btnRun.Click, Sub() 変換()
            AddHandler btnClose.Click, Sub() Close()
            Dim buttons As New System.Windows.Controls.StackPanel With {.Orientation = System.Windows.Controls.Orientation.Horizontal}
            buttons.Children.Add(btnRun)
            buttons.Children.Add(btnClose)
            Dim panel As New System.Windows.Controls.StackPanel
            panel.Children.Add(New System.Windows.Controls.TextBlock With {.Text = "単価資料 (コード・名称・規格・単位・単価、タブ区切り)", .Margin = New System.Windows.Thickness(4)})
            panel.Children.Add(_txtFile)
            panel.Children.Add(btnFile)
            panel.Children.Add(buttons)
            panel.Children.Add(_lblResult)
            Content = panel
        End Sub

        Private Sub 参照()
            Dim dlg As New Microsoft.Win32.OpenFileDialog With {.Filter = "単価資料|*.txt;*.csv|すべて|*.*"}
            If dlg.ShowDialog(Me) = True Then _txtFile.Text = dlg.FileName
        End Sub

        Private Sub 変換()
            Dim strText As String = ""
            If Not New SkClasses.Common.SkFile.SkFile().Textfile_Input(_txtFile.Text.Trim, strText) Then
                _lblResult.Text = "単価資料を読めません。"
                Exit Sub
            End If
            _lblResult.Text = 基礎単価改訂(dic設定, strText) & "件の基礎単価を改訂しました。"
        End Sub

        ''' <summary>Sets C014 of the T010 records of dic whose A001 the document lists; the number of records revised.</summary>
        Public Shared Function 基礎単価改訂(ByVal dic As Dictionary(Of String, Object), ByVal str単価資料 As String) As Integer
            If dic Is Nothing OrElse String.IsNullOrEmpty(str単価資料) Then Return 0
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic単価 As New Dictionary(Of String, String)
            For Each strLine As String In Split(Replace(str単価資料, vbCrLf, vbLf), vbLf)
                Dim f() As String = Split(strLine, vbTab)
                If f.Length < 2 OrElse String.IsNullOrWhiteSpace(f(0)) OrElse Not IsNumeric(f(f.Length - 1)) Then Continue For
                dic単価(f(0).Trim) = f(f.Length - 1).Trim
            Next
            Dim n As Integer = 0
            For Each strKey As String In dic.Keys.ToList
                If Not Split(strKey, "_")(0).Trim.Equals("T010", StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim strCode As String = sd.PrmGet(dic(strKey), "A001", vbTab).Trim
                If Not dic単価.ContainsKey(strCode) Then Continue For
                dic(strKey) = sd.PrmSet(dic(strKey), "C014=" & dic単価(strCode), vbTab)
                n += 1
            Next
            Return n
        End Function

    End Class

End Namespace
