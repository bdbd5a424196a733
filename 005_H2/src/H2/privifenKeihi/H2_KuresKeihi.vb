Imports System.Windows.Forms

Namespace H2.privifenKeihi
    ''' <summary>
    ''' The Kure city water works expense (呉市水道経費) dialog of the larger program, opened by
    ''' VB6_Innsatu.Show_Innsatu (mode 呉市水道経費) with the values handed over by the caller; plainest working
    ''' form: it shows the design document, its 積算, the fiscal year, the estimator and the original summary
    ''' sheet, lets the sheet be chosen, and closes with OK (DialogResult.OK) or Cancel.
    ''' </summary>
    Public Class H2_KuresKeihi
        Inherits Form

        Public _Mode As String = ""
        Public _strオリジナル集計シートパス As String = ""
        Public _str事業年度 As String = ""
        Public _str積算担当者 As String = ""
        Public _str積算番号 As String = ""
        Public _str設計書番号 As String = ""
        Public _設計書mdbパス As String = ""

        Private ReadOnly _grid As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True}
        Private ReadOnly _textSheet As New TextBox With {.Width = 360}

        Public Sub New()
            Text = "呉市水道経費"
            StartPosition = FormStartPosition.CenterScreen
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel}
            Dim browse As New Button With {.Text = "参照..."}
            AddHandler browse.Click, AddressOf Browse_Click
            buttons.Controls.AddRange(New Control() {cancel, ok, browse})
            AcceptButton = ok
            CancelButton = cancel
            Controls.Add(_grid)
            Controls.Add(buttons)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            For Each item In {({"モード", _Mode}), ({"設計書番号", _str設計書番号}), ({"積算番号", _str積算番号}),
                              ({"事業年度", _str事業年度}), ({"積算担当者", _str積算担当者}), ({"設計書", _設計書mdbパス})}
                _grid.Controls.Add(New Label With {.Text = item(0), .AutoSize = True})
                _grid.Controls.Add(New Label With {.Text = item(1), .AutoSize = True})
            Next
            _grid.Controls.Add(New Label With {.Text = "オリジナル集計シート", .AutoSize = True})
            _textSheet.Text = _strオリジナル集計シートパス
            _grid.Controls.Add(_textSheet)
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            _strオリジナル集計シートパス = _textSheet.Text
            MyBase.OnFormClosing(e)
        End Sub

        Private Sub Browse_Click(sender As Object, e As EventArgs)
            Using dlg As New OpenFileDialog With {.Filter = "Excel (*.xls;*.xlsx)|*.xls;*.xlsx|すべて (*.*)|*.*"}
                If dlg.ShowDialog(Me) = DialogResult.OK Then _textSheet.Text = dlg.FileName
            End Using
        End Sub
    End Class
End Namespace
