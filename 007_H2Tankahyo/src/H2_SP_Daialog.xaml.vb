' A WPF dialog for editing an item's name, spec, unit and code, showing each next to its original
' value. The caller sets the public string properties before showing it, and the Loaded handler
' copies them into the text boxes. OK writes the edited text back into the properties and fills
' the M900 edit properties according to whether each field differs from its original. Cancel
' closes with DialogResult False, and the restore button copies the original boxes back into the
' editable ones.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports SkClasses.common_Module

Public Class H2_SP_Daialog
    Implements IDisposable
    ''' <summary>
    ''' Window_Initialized reads ProKihon from this, so the "protect" application property must hold
    ''' this type before the dialog is created.
    ''' </summary>
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)

    ''' <summary>
    ''' Set by btnOk_Click: an empty string means unchanged, a full-width space means the field was
    ''' blanked, and anything else is the new text.
    ''' </summary>
    Public Property _strM900名称編集 As String = ""
    Public Property _strM900規格編集 As String = ""
    Public Property _strM900単位編集 As String = ""
    Public Property _strM900コード編集 As String = ""

    ''' <summary>
    ''' Shown in the editable boxes on load and replaced with the edited text when OK is pressed.
    ''' </summary>
    Public Property _strA011名称 As String = ""
    Public Property _strA012規格 As String = ""
    Public Property _strA014単位 As String = ""
    Public Property _strコード編集 As String = ""

    ''' <summary>
    ''' Baseline values for change detection in btnOk_Click and for the restore button.
    ''' </summary>
    Public Property _strA011名称org As String = ""
    Public Property _strA012規格org As String = ""
    Public Property _strA014単位org As String = ""
    Public Property _strコードorg As String = ""

    ''' <summary>
    ''' Set by the caller; Loaded applies the title and the explanation text.
    ''' </summary>
    Public Property _strタイトル As String = ""
    Public Property _str説明 As String = ""
    Public Property _str備考 As String = ""


    Private Sub Window_Initialized(sender As Object, e As EventArgs)

        ' ProKihon = 1 gives a gray explanation grid; otherwise the buttons and the grid share one
        ' brush parsed from a hex string.
        If Global_Protect.ProKihon = 1 Then
            Grid_説明.Background = New SolidColorBrush(Colors.Gray)
        Else
            btnOk.Background = DirectCast(New BrushConverter().ConvertFromString("#FFDDDDDD"), Brush)
            btnCancel.Background = DirectCast(New BrushConverter().ConvertFromString("#FFDDDDDD"), Brush)
            Grid_説明.Background = DirectCast(New BrushConverter().ConvertFromString("#FFDDDDDD"), Brush)
        End If

        ' Topmost simply mirrors the shared flag from H2_SP_Yobidashi.
        If H2_SP_Yobidashi.gblnTopMost = False Then
            Me.Topmost = False
        Else
            Me.Topmost = True
        End If

    End Sub

    ''' <summary>
    ''' Both constructors route through here, so InitializeComponent runs once whichever constructor
    ''' is used.
    ''' </summary>
    Private Sub Initialize(ByVal lstKisoTanka As List(Of KisoTanka), ByVal strMessage As String)
        '************************************************************************************
        ' 機能　　 : ダイアログの初期設定
        '
        ' 返り値　 : なし
        '
        ' 機能説明 : ダイアログの初期設定を行う
        '
        ' 備考     : なし
        '
        '************************************************************************************

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The parameterless constructor passes an empty list and a fixed message.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、デザイナーで必要です。
        Dim lstKisoTanka As New List(Of KisoTanka)
        Initialize(lstKisoTanka, "デバッグモード")

    End Sub

    Public Sub New(ByVal lstKisoTanka As List(Of KisoTanka), ByVal strMessage As String)

        ' この呼び出しは、デザイナーで必要です。

        Initialize(lstKisoTanka, strMessage)

    End Sub


    ''' <summary>
    ''' Runs when the window is shown, so the properties set after construction are already in
    ''' place.
    ''' </summary>
    Private Sub H2_SP_Daialog_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Title = _strタイトル
        TextBlock_説明.Text = _str説明

        TextBox_名称.Text = _strA011名称
        TextBox_規格.Text = _strA012規格
        TextBox_単位.Text = _strA014単位
        TextBox_コード.Text = _strコード編集

        TextBox_名称org.Text = _strA011名称org
        TextBox_規格org.Text = _strA012規格org
        TextBox_単位org.Text = _strA014単位org
        TextBox_コードorg.Text = _strコードorg

        '========================================================
        ' コードのソートは戻さないこと

        If H2_SP_Yobidashi.gblnEH公土研 = True Then
            ' With the flag on, both code rows collapse to zero height and the window shrinks to
            ' 260 so that only name, spec and unit remain visible.
            RowDefinition_元のコード.Height = New GridLength(0)
            RowDefinition_コード.Height = New GridLength(0)
            Me.Height = 260
        End If

        '========================================================

    End Sub

    Private Sub TextBox_名称_TextChanged(sender As Object, e As TextChangedEventArgs)

        Dim strMemo As String = ""

        ' For example, "ABC" produces "名称文字数=3"; Length counts UTF-16 characters.
        strMemo = "名称文字数=" & TextBox_名称.Text.Length
        TextBlock_名称_文字数.Text = strMemo

    End Sub

    Private Sub TextBox_規格_TextChanged(sender As Object, e As TextChangedEventArgs)

        Dim strMemo As String = ""

        strMemo = "規格文字数=" & TextBox_規格.Text.Length
        TextBlock_規格_文字数.Text = strMemo

    End Sub

    ''' <summary>
    ''' Each field is compared with TrimEnd on both sides, so trailing spaces alone don't count as
    ''' an edit: "ABC " against "ABC" still leaves the M900 value empty.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs)

        '==========================================================================
        ' 名称

        If TextBox_名称.Text.TrimEnd = TextBox_名称org.Text.TrimEnd Then
            _strA011名称 = TextBox_名称.Text
            _strM900名称編集 = ""
        Else
            _strA011名称 = TextBox_名称.Text
            If TextBox_名称.Text.Trim = "" Then
                ' A changed field that is all whitespace becomes a full-width space, so the caller
                ' can tell "cleared" from the empty "unchanged" marker.
                _strM900名称編集 = "　"
            Else
                _strM900名称編集 = TextBox_名称.Text
            End If
        End If

        '==========================================================================
        ' 規格

        If TextBox_規格.Text.TrimEnd = TextBox_規格org.Text.TrimEnd Then
            _strA012規格 = TextBox_規格.Text
            _strM900規格編集 = ""
        Else
            _strA012規格 = TextBox_規格.Text
            If TextBox_規格.Text.Trim = "" Then
                _strM900規格編集 = "　"
            Else
                _strM900規格編集 = TextBox_規格.Text
            End If
        End If

        '==========================================================================
        ' 単位

        If TextBox_単位.Text.TrimEnd = TextBox_単位org.Text.TrimEnd Then
            _strA014単位 = TextBox_単位.Text
            _strM900単位編集 = ""
        Else
            _strA014単位 = TextBox_単位.Text

            If TextBox_単位.Text.Trim = "" Then
                _strM900単位編集 = "　"
            Else
                _strM900単位編集 = TextBox_単位.Text
            End If
        End If

        '==========================================================================
        ' コード

        If TextBox_コード.Text.TrimEnd = TextBox_コードorg.Text.TrimEnd Then
            _strコード編集 = TextBox_コード.Text
            _strM900コード編集 = ""
        Else
            ' For the code, a change updates only _strコード編集; _strM900コード編集 keeps whatever value it
            ' already had.
            _strコード編集 = TextBox_コード.Text
        End If

        '==========================================================================

        DialogResult = True
        ' DialogResult is set before Close so that ShowDialog returns True to the caller.
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)

        '==========================================================================

        DialogResult = False
        Me.Close()

    End Sub

    Private Sub btnModosu_Click(sender As Object, e As RoutedEventArgs)

        ' Restores only the boxes; the properties stay as they are until OK is pressed.
        TextBox_名称.Text = TextBox_名称org.Text
        TextBox_規格.Text = TextBox_規格org.Text
        TextBox_単位.Text = TextBox_単位org.Text
        TextBox_コード.Text = TextBox_コードorg.Text

    End Sub

    Private Sub TextBox_コード_TextChanged(sender As Object, e As TextChangedEventArgs)

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No resources are held, so disposing only sets the flag that makes repeated calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region


End Class
