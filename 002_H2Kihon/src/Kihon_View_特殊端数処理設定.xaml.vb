' Lets the user edit a conditional rounding setting kept as a function string in a
' Kihon_ViewModel_明細種類別端数処理 instance. Assigning 端数処理設定Value fills the check boxes and combo box
' from the string, then loads the per-condition grid and the formula and guide text boxes. Button1
' rebuilds a string from the check boxes. On close, the view model's 特殊端数処理関数 is checked,
' confirmed and copied back into 端数処理設定Value. Set Is詳細設定ReadOnly before 端数処理設定Value, because grid
' loading reads the read-only flag.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid

''' <summary>
''' kihon_view_特殊端数処理設定.xaml の相互作用ロジック
''' </summary>
Public Class Kihon_View_特殊端数処理設定
    ''' <summary>
    ''' Holds the grid rows and the current function string, which Closing reads as the edited
    ''' result.
    ''' </summary>
    Dim newMeisai As New Kihon_ViewModel_明細種類別端数処理
    Private _Is詳細設定ReadOnly As Boolean
    Private _端数処理設定Value As String

    ''' <summary>
    ''' Set by the OK and Cancel buttons just before Close, so Closing can tell which path started
    ''' it.
    ''' </summary>
    Private _OkClose As Boolean
    Private _CancelClose As Boolean


    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        ' The three-state IsChecked values and the combo text are all passed through, so the view
        ' model decides what counts as a valid combination.
        Dim 特殊端数処理関数System As String = newMeisai.Get特殊端数処理関数(CheckBox1.IsChecked, CheckBox2.IsChecked, CheckBox3.IsChecked, CheckBox4.IsChecked, CheckBox5.IsChecked, CheckBox6.IsChecked, ComboBox1.Text)
        ' A blank result only shows a warning; the stored value keeps its previous content.
        If String.IsNullOrWhiteSpace(特殊端数処理関数System) Then
            TextBox1.Text = "設定が適切ではありません。"
        Else
            TextBox1.Text = 特殊端数処理関数System
            _端数処理設定Value = 特殊端数処理関数System

        End If
    End Sub


    Public Property Is詳細設定ReadOnly As Boolean
        Get
            Return _Is詳細設定ReadOnly
        End Get
        Set
            _Is詳細設定ReadOnly = Value
            If _Is詳細設定ReadOnly Then
                GcSpreadGrid_特殊端数設定.Locked = True
                Me.Title = "条件付端数処理設定(閲覧のみ)"
            Else
                GcSpreadGrid_特殊端数設定.Locked = False
                Me.Title = "条件付端数処理設定"
            End If
        End Set
    End Property


    Public Property 端数処理設定Value As String
        Get
            Return _端数処理設定Value
        End Get
        Set
            _端数処理設定Value = Value
            ' Check boxes are filled first, then the grid, which also reads _Is詳細設定ReadOnly.
            Set特殊(Value)
            Set特殊SS(Value)

        End Set
    End Property

    Private Sub Set特殊(端数処理 As String)
        Dim 除外, 四捨五入位置, 四捨五入, 税込入力, 内税, 内外税あり As Boolean
        Dim 消費税率トリガー As String = ""
        ' Controls change only when the string parses, so an unparsable value leaves them as they
        ' were.
        If newMeisai.GetParaFrom特殊端数処理関数(除外, 四捨五入位置, 四捨五入, 税込入力, 内税, 内外税あり, 消費税率トリガー, 端数処理) Then
            CheckBox1.IsChecked = 除外
            CheckBox2.IsChecked = 四捨五入位置
            CheckBox3.IsChecked = 四捨五入
            CheckBox4.IsChecked = 税込入力
            CheckBox5.IsChecked = 内税
            CheckBox6.IsChecked = 内外税あり
            ComboBox1.Text = 消費税率トリガー

        End If
    End Sub

    Private Sub Set特殊SS(端数処理 As String)
        Try
            newMeisai.Get条件別端数処理一覧From特殊端数処理関数(端数処理)
            GcSpreadGrid_特殊端数設定.ItemsSource = newMeisai.条件別端数処理Collection
            Dim cb = New ComboBoxCellType
            cb.ItemsSource = newMeisai.Get端数処理関数一覧()
            cb.SelectedValuePath = "Key"
            cb.ContentPath = "Value"
            ' Column 1 stores the Key and displays the Value of each entry in Get端数処理関数一覧.
            GcSpreadGrid_特殊端数設定.Columns(1).CellType = cb

            If _Is詳細設定ReadOnly Then
                Dim b = TryCast(Me.FindResource("ReadOnlyCellBackGroudColor"), SolidColorBrush)
                cb.SpinButtonVisibility = CellButtonVisibility.Never
                cb.DropDownButtonVisibility = CellButtonVisibility.Never
                GcSpreadGrid_特殊端数設定.Columns(1).Background = b
            Else
                GcSpreadGrid_特殊端数設定.Columns(1).Background = Nothing
            End If

            Dim myBinding As New Binding
            myBinding.Source = newMeisai
            myBinding.Mode = BindingMode.OneWay
            myBinding.Path = New PropertyPath("特殊端数処理関数")
            ' A OneWay binding, so the text box shows the view model's function string but cannot
            ' write back to it.
            TextBox_関数式.SetBinding(TextBox.TextProperty, myBinding)
            If _Is詳細設定ReadOnly Then
                TextBox_Guid特殊設定.Text = newMeisai.Get説明文ReadOnly関数
            Else
                TextBox_Guid特殊設定.Text = newMeisai.Get説明文
            End If

        Catch ex As Exception
            ' Any loading error is only reported, so the grid may be left partly set up.
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button_OK.Click
        _OkClose = True
        Me.Close()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancel skips every check, so 端数処理設定Value keeps its last value and DialogResult is not
        ' set.
        If _CancelClose Then Exit Sub
        Dim 端数処理設定Value2 As String = newMeisai.特殊端数処理関数
        ' VB's string <> treats Nothing and "" as equal, so switching between these two does not
        ' trigger the prompt.
        If _OkClose = False AndAlso 端数処理設定Value2 <> _端数処理設定Value Then
            Select Case MessageBox.Show(
                "端数処理の設定が変更されています。更新しますか。" & vbCrLf &
                "　はい ⇒更新して閉じる。" & vbCrLf & "　いいえ ⇒更新して閉じる。" & vbCrLf &
                 "　キャンセル ⇒設定画面に戻る。", "確認", MessageBoxButton.YesNoCancel)
                ' Yes and No both fall through to validation and storing, as the message text
                ' describes.
                Case MessageBoxResult.[Yes]

                Case MessageBoxResult.No

                Case MessageBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' Nothing is tested first, because VB's = would also match Nothing against "".
        If _OkClose AndAlso 端数処理設定Value2 Is Nothing Then
            MessageBox.Show("端数処理の設定が適切ではないため、端数処理の計算式が作成できません。設定しなおしてください。")
            e.Cancel = True
            ' Reset so that a later close through the title bar is not treated as an OK.
            _OkClose = False
        ElseIf _OkClose AndAlso 端数処理設定Value2 = "" Then
            MessageBox.Show("条件別の端数処理が設定されていません。設定しなおしてください。")
            e.Cancel = True
            _OkClose = False

        Else
            ' Also reached on a close without OK, so the edited string is stored even though
            ' DialogResult stays unset.
            _端数処理設定Value = 端数処理設定Value2
        End If

        If _OkClose Then
            Me.DialogResult = True
        End If
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Button_Cancel.Click
        _CancelClose = True
        Me.Close()
    End Sub
End Class
