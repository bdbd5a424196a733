Namespace H2Classes.View

    ''' <summary>
    ''' The unit-price document conversion window (単価資料変換) that part 007's mode 基礎単価改訂 opens modally
    ''' (H2_SP_Yobidashi.__________.vb: New, ShowDialog, result not read). No file held it and its callers use no
    ''' control of it, so it stands in its plainest working form: a closable window with its title.
    ''' </summary>
    Public Class View_単価資料変換
        Inherits System.Windows.Window

        Public Sub New()
            Title = "単価資料変換"
            Width = 480
            Height = 320
            WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen
        End Sub

    End Class

End Namespace
