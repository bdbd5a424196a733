' Shows a dialog that collects one string from the user, through either a text box or a combo box.
' The caller sets the title, description, item title, control kind and, for the combo box, the
' item list and starting text, all before the window loads. Loaded reads these settings to fill
' the window and show one of the two controls. OK, or Enter in the text box, stores the trimmed
' input in _str入力文字列 and sets DialogResult to True. Cancel empties the input and sets DialogResult
' to False.
Imports System.Windows
Imports System.Windows.Media
Imports SkProtection.SkProtection

Public Class View_SP_Nyuryoku
    Implements IDisposable

    '使用する場合は事前にインスタンスを作成する
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    ''' <summary>
    ''' Holds the result after OK. In combo box mode it also supplies the starting text.
    ''' </summary>
    Public Property _str入力文字列 As String = ""
    Public Property _strタイトル As String = ""
    Public Property _str説明 As String = ""
    ''' <summary>
    ''' Compared without regard to case against "TextBox" and "ComboBox". Any other value shows an
    ''' error when the window loads, and OK then closes with True but stores nothing.
    ''' </summary>
    Public Property _strコントロール As String = ""
    Public Property _str項目タイトル As Object
    Public Property _lst As New List(Of ListClass)
    Dim _lst基礎単価 As New List(Of KisoTanka)

    Sub New()

        ' Initialize ignores its argument, so both constructors build the same window.
        Initialize("デバッグモード")

    End Sub

    Sub New(strMessage As String)

        Initialize(strMessage)

    End Sub

    Private Sub Window_Initialized(sender As Object, e As EventArgs)

        ' チェックえらー！
        If Global_Protect.ProKihon = 1 Then
            Me.Grid_説明.Background = New SolidColorBrush(Colors.Gray)
        Else
            Me.btnOk.Background = New BrushConverter().ConvertFromString("#FFDDDDDD")
            Me.btnCancel.Background = New BrushConverter().ConvertFromString("#FFDDDDDD")
            Me.Grid_説明.Background = New BrushConverter().ConvertFromString("#FFDDDDDD")
        End If

        ' The shared flag decides whether the dialog stays above other windows.
        If H2_SP_Yobidashi.gblnTopMost = False Then
            Me.Topmost = False
            Exit Sub
        End If

        Me.Topmost = True

    End Sub

    Private Sub Initialize(strMessage As String)

        InitializeComponent()

    End Sub

    Private Sub H2_SP_Daialog_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Me.Title = _strタイトル
        Me.TextBlock_説明.Text = _str説明


        Select Case LCase(_strコントロール)
            Case LCase("TextBox")
                Me.ComboBox_1.Visibility = Visibility.Hidden
                Me.TextBox_1.Visibility = Visibility.Visible
                Me.TextBox_1.Focus()
            Case LCase("ComboBox")
                Me.TextBox_1.Visibility = Visibility.Hidden
                Me.ComboBox_1.Visibility = Visibility.Visible
                Me.ComboBox_1.Focus()
                ' The combo box gets its items before its text is set, and then its list is
                ' opened.
                Me.ComboBox_1.ItemsSource = _lst
                Me.ComboBox_1.Text = _str入力文字列
                Me.ComboBox_1.IsDropDownOpen = True
            Case Else
                MessageBox.Show("コントロールの指定が正しくありません⇒" & LCase(_strコントロール))
        End Select

        Me.TextBloc_Title.Text = _str項目タイトル
    End Sub

    Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs)

        btnOkClick()

    End Sub

    Private Sub btnOkClick()

        Select Case LCase(_strコントロール)
            Case LCase("TextBox")
                ' Blank or whitespace-only input is rejected, and the dialog stays open.
                If String.IsNullOrWhiteSpace(Me.TextBox_1.Text) Then
                    MessageBox.Show("何も入力されていません。")
                    Exit Sub
                Else
                    _str入力文字列 = Trim(Me.TextBox_1.Text)
                End If
            Case LCase("ComboBox")
                ' Combo box text is accepted even when it is empty.
                _str入力文字列 = Trim(Me.ComboBox_1.Text)
        End Select

        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)

        _str入力文字列 = ""
        Me.DialogResult = False
        Me.Close()

    End Sub

    Private Sub TextBox_1_KeyDown(sender As Object, e As Input.KeyEventArgs)

        ' Enter runs the same check and close as the OK button.
        If e.Key = Input.Key.Enter Then
            btnOkClick()
        End If

    End Sub


    Private disposedValue As Boolean
    ''' <summary>
    ''' No resources are released here; the method only sets the disposed flag.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic によって追加された、破棄可能なパターンを正しく実装できるようにするコード
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
