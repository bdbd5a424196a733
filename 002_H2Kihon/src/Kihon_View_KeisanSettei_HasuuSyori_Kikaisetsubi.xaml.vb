' Shows a dialog window that hosts an embedded base view and binds it to a shared view model. Each
' constructor fills `currentVM` first and assigns it as the base view's DataContext last. The
' three-argument constructor also sets the window and column layout from ProKubu. OK and Cancel
' record DialogResult and close the window.
Imports System.Windows
Imports H2Classes.Model

Public Class Kihon_View_KeisanSettei_HasuuSyori_Kikaisetsubi
#Region ""
    Implements IDisposable

    Private disposedValue As Boolean

    ''' <summary>
    ''' Created with the window, so every constructor can fill it before binding.
    ''' </summary>
    Public Property currentVM As New Kihon_ViewModel_KeisanSettei_HasuuSyori_Base

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub New(Row_KeisanSettei_Header As Row_KeisanSettei_Header)
        Me.New()
        Try
            Me.currentVM.Row_KeisanSettei_Header = Row_KeisanSettei_Header
            Kihon_View_KeisanSettei_HasuuSyori_Base1.DataContext = Me.currentVM
        Catch ex As Exception
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Delegates to the full constructor with the mode flag set to False.
    ''' </summary>
    Public Sub New(Row_KeisanSettei_Header As Row_KeisanSettei_Header, ProKubu As Integer)
        Me.New(Row_KeisanSettei_Header, ProKubu, False)
    End Sub


    Public Sub New(Row_KeisanSettei_Header As Row_KeisanSettei_Header, ProKubu As Integer, ModeHyodaiGokei As Boolean)

        '// この呼び出しは、Windows フォーム デザイナで必要です。
        Me.New()
        Try
            Me.currentVM.ProKubu = ProKubu
            Me.currentVM.Mode_EH表題合計金額 = ModeHyodaiGokei
            Me.currentVM.Row_KeisanSettei_Header = Row_KeisanSettei_Header

            ' For ProKubu 3, 9, 15 or 18, both category columns turn yellow, and the window widens
            ' only when the mode flag is set. Any other value always widens to 780 by 520. For
            ' example, ProKubu 3 with False keeps the default size.
            Select Case ProKubu
                Case 3, 9, 15, 18
                    Me.Kihon_View_KeisanSettei_HasuuSyori_Base1.分類１Column.Background = Media.Brushes.Yellow
                    Me.Kihon_View_KeisanSettei_HasuuSyori_Base1.分類２Column.Background = Media.Brushes.Yellow

                    If ModeHyodaiGokei Then
                        Me.Width = 780
                        Me.Kihon_View_KeisanSettei_HasuuSyori_Base1.分類２Column.Width = 200
                    End If
                Case Else
                    Me.Width = 780
                    Me.Height = 520
                    Me.Kihon_View_KeisanSettei_HasuuSyori_Base1.分類２Column.Width = 200
            End Select

            ' Binding comes after ProKubu, the mode flag and the header are set, so the view reads
            ' the completed model.
            Kihon_View_KeisanSettei_HasuuSyori_Base1.DataContext = Me.currentVM
        Catch ex As Exception
            Throw

        End Try

    End Sub
    ''' <summary>
    ''' With DialogResult set to True, the caller's ShowDialog returns True.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        Me.DialogResult = False
        Me.Close()
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
