' Code-behind for a window: one button closes it, another opens a document address in the default
' handler, and disposal only sets a flag.
Imports System.Windows
Imports System.Windows.Controls

Public Class H2_setumei
    Implements IDisposable

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Button_ＩＣＴ活用_Click(sender As Object, e As RoutedEventArgs)
        ' Passing an address lets the shell pick the default handler for it.
        System.Diagnostics.Process.Start("http://www.mlit.go.jp/common/001146585.pdf")
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        ' Skips finalization for this object.
        GC.SuppressFinalize(Me)
    End Sub
End Class
