' Holds a setting string for the caller and lets the user edit it through an embedded user control
' bound to a ViewModel_施工パッケージ設定. Each constructor first runs the parameterless one, then gives
' the control a view model and a starting string. The OK and Cancel buttons only set a flag and
' close. The Closing handler then compares the view model's current save value with _strPrm to
' decide whether to keep the edit, ask the user, or discard it.
Imports System.ComponentModel
Imports System.Windows
Imports H2Classes.ViewModel

Public Class Kihon_View_SekoPackageSettei
    Public Property 施工パッケージ設定 As String
        Get
            Return _strPrm
        End Get
        Set(value As String)
            _strPrm = value
        End Set
    End Property

    Private _OkClose As Boolean
    Private _CancelClose As Boolean

    ''' <summary>
    ''' Starts as the caller's string; a confirmed close overwrites it with the edited value, which
    ''' the caller reads back through 施工パッケージ設定.
    ''' </summary>
    Private _strPrm As String

    Public Sub New()

        ' この呼び出しは、Windows Form デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _strPrm = ""
    End Sub

    Public Sub New(strPrm As String)
        Me.New

        _strPrm = strPrm

        Dim ViewModel_self = New ViewModel_施工パッケージ設定
        Kihon_View_SekoPackageSettei_UC1.str施工P設定 = strPrm
        Kihon_View_SekoPackageSettei_UC1.DataContext = ViewModel_self
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' The control gets the view model's save value after loading, not strPrm itself, so if the two
    ''' differ, closing treats the setting as changed.
    ''' </summary>
    Public Sub New(strPrm As String, blnタイヤ損耗費引継ぎ As Boolean)
        Me.New()
        _strPrm = strPrm

        Dim ViewModel_self = New ViewModel_施工パッケージ設定
        ViewModel_self.Creat施工パッケージ設定テンプレートCollection()
        ViewModel_self.Load施工パッケージ設定(strPrm)
        ViewModel_self.Setタイヤ損耗費引継ぎ(blnタイヤ損耗費引継ぎ)
        Kihon_View_SekoPackageSettei_UC1.str施工P設定 = ViewModel_self.Get施工パッケージ設定値SaveValue
        Kihon_View_SekoPackageSettei_UC1.DataContext = ViewModel_self
    End Sub

    ''' <summary>
    ''' Both _strPrm and the control take the supplied view model's current save value, so closing
    ''' without edits counts as unchanged.
    ''' </summary>
    Public Sub New(ViewModel_設定 As ViewModel_施工パッケージ設定)
        Me.New

        Kihon_View_SekoPackageSettei_UC1.DataContext = ViewModel_設定
        _strPrm = ViewModel_設定.Get施工パッケージ設定値SaveValue
        Kihon_View_SekoPackageSettei_UC1.str施工P設定 = ViewModel_設定.Get施工パッケージ設定値SaveValue()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        _OkClose = True
        Close()
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        _CancelClose = True
        Close()
    End Sub

    Private Sub Kihon_View_SekoPackageSettei_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim vm = TryCast(Kihon_View_SekoPackageSettei_UC1.DataContext, ViewModel_施工パッケージ設定)
        Try
            If vm Is Nothing Then Exit Sub
            If _CancelClose Then Exit Sub

            Dim curVal As String = vm.Get施工パッケージ設定値SaveValue()

            If Not String.Equals(curVal, _strPrm) Then
                If _OkClose Then
                    _strPrm = curVal
                Else
                    Dim result As MessageBoxResult =
                        MessageBox.Show("設定が変更されています。更新しますか？" & vbCrLf &
                                        "　「はい」　⇒　更新して閉じる。" & vbCrLf &
                                        "　「いいえ」　⇒　更新しないで閉じる。", "確認", MessageBoxButton.YesNo)
                    If result = MessageBoxResult.Yes Then
                        _strPrm = curVal
                    End If
                End If
            Else
                Exit Sub
            End If
            ' Reached when the value differed and Cancel was not pressed, even if the user
            ' answered No, so a True result alone does not mean _strPrm changed.
            Me.DialogResult = True
        Catch ex As Exception
            ' An error blocks the close only after OK; any other close goes ahead without a
            ' message.
            If _OkClose Then
                MessageBox.Show(ex.Message, "確認")
                e.Cancel = True
            End If
        Finally
            ' Clearing both flags means a close cancelled here starts fresh on the next attempt.
            _OkClose = False
            _CancelClose = False
        End Try
    End Sub

    Private Sub Kihon_View_SekoPackageSettei_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    End Sub

End Class
