' Dialog window that edits the direct-work and common temporary cost hierarchy levels of the
' view-model passed to its constructor. Loaded copies both values into column 1 of a two-row grid.
' OK sets a flag and closes, and the Closing handler then parses each cell and writes it back.
' Cancel closes with the flag unset, so nothing is written.
Option Explicit On
Option Strict Off

Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid


Public Class Kihon_View_KeisanSettei_UtiwakeLevel

    ''' <summary>
    ''' Must be set through the second constructor, since Loaded and Closing read it.
    ''' </summary>
    Private _vmKeisanSettei As Kihon_ViewModel_KeisanSettei
    Private _OKClose As Boolean

    Public Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _OKClose = False
    End Sub

    Public Sub New(ByRef vmKeisanSettei As Kihon_ViewModel_KeisanSettei)
        Me.New()
        _vmKeisanSettei = vmKeisanSettei
    End Sub

    Private Sub Kihon_View_KeisanSettei_UtiwakeLevel_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The flag is cleared at once, so only the close started by OK runs the write-back. A cell
        ' that is not an integer shows a message and cancels the close, and each valid cell sets
        ' DialogResult to True.
        If _OKClose Then
            _OKClose = False
            Dim tmp1 As Integer
            If Integer.TryParse(Me.GcSpreadGrid_内訳レベル設定.Cells(0, 1).Text, tmp1) Then
                _vmKeisanSettei.直工階層レベル = tmp1
                DialogResult = True
            Else
                MessageBox.Show("整数を入力してください。")
                e.Cancel = True
            End If
            If Integer.TryParse(Me.GcSpreadGrid_内訳レベル設定.Cells(1, 1).Text, tmp1) Then
                _vmKeisanSettei.共通仮設費階層レベル = tmp1
                DialogResult = True
            Else
                MessageBox.Show("整数を入力してください。")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub Kihon_View_KeisanSettei_UtiwakeLevel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.GcSpreadGrid_内訳レベル設定.Cells(0, 0).Value = "直工"
        Me.GcSpreadGrid_内訳レベル設定.Cells(1, 0).Value = "共通仮設費"
        Me.GcSpreadGrid_内訳レベル設定.Cells(0, 1).Value = _vmKeisanSettei.直工階層レベル
        Me.GcSpreadGrid_内訳レベル設定.Cells(1, 1).Value = _vmKeisanSettei.共通仮設費階層レベル
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        _OKClose = True
        Me.Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
End Class
