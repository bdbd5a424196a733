Imports System.Globalization
Imports SkClasses.Common.SkStringMath

Namespace SkClasses.WPF.Calculator

    ''' <summary>
    ''' A dialog to enter a number, with + - * / ( ) worked out. The settings string says what is asked:
    ''' 説明, 単位, 最小値 / 最大値 with their conditions (最小値条件 "≧" or "&gt;", 最大値条件 "≦" or "&lt;") and messages,
    ''' and 小数点桁数 (decimals kept, rounded half away from zero). OK accepts only a value within the limits;
    ''' LastValue is the value accepted, str元に戻す the value the dialog started with (元に戻す restores it).
    ''' </summary>
    Public Class CalculatorWindow
        Inherits System.Windows.Window
        Implements IDisposable

        ''' <summary>
        ''' Every text the dialog shows or checks (説明, 単位, the limits with their conditions and
        ''' messages, 小数点桁数) is read through _sd.PrmGet from _settings by its key name.
        ''' </summary>
        Private ReadOnly _sd As New SkStringData
        ''' <summary>
        ''' Nothing becomes "" so the lookups always get a string. It is read-only, so OK checks the
        ''' same limits the dialog was opened with.
        ''' </summary>
        Private ReadOnly _settings As String
        Private ReadOnly _input As New TextBox With {.FontSize = 16, .HorizontalContentAlignment = HorizontalAlignment.Right, .Margin = New Thickness(4)}
        ''' <summary>
        ''' Shows why OK was refused; Ok_Click overwrites it on each refused attempt and never
        ''' clears it.
        ''' </summary>
        Private ReadOnly _message As New TextBlock With {.Foreground = Brushes.Red, .Margin = New Thickness(4), .TextWrapping = TextWrapping.Wrap}

        ''' <summary>
        ''' Set only in Ok_Click, after rounding and the limit check, just before DialogResult =
        ''' True. A caller should read it only when ShowDialog returned True.
        ''' </summary>
        Public Property LastValue As Decimal
        ''' <summary>
        ''' The text 元に戻す writes back into the box. It starts as the value passed to New, and
        ''' 元に戻すボタン表示 may replace it later.
        ''' </summary>
        Public Property str元に戻す As String = ""

        Public Sub New(ByVal value As Object, ByVal strSettings As String)
            _settings = If(strSettings, "")
            ' Formatted with the invariant culture so the decimal point is "." whatever the user's
            ' culture; Evaluate's character check accepts only ".".
            str元に戻す = If(value Is Nothing, "", Convert.ToString(value, CultureInfo.InvariantCulture))
            Title = "電卓"
            SizeToContent = SizeToContent.WidthAndHeight
            WindowStartupLocation = WindowStartupLocation.CenterOwner
            ResizeMode = ResizeMode.NoResize

            Dim panel As New StackPanel With {.Margin = New Thickness(8), .MinWidth = 280}
            panel.Children.Add(New TextBlock With {.Text = _sd.PrmGet(_settings, "説明"), .TextWrapping = TextWrapping.Wrap, .Margin = New Thickness(4)})
            Dim row As New DockPanel
            Dim unit As New TextBlock With {.Text = _sd.PrmGet(_settings, "単位"), .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(4)}
            DockPanel.SetDock(unit, Dock.Right)
            row.Children.Add(unit)
            _input.Text = str元に戻す
            row.Children.Add(_input)
            panel.Children.Add(row)
            panel.Children.Add(_message)
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right}
            ' IsDefault makes Enter press OK. The IsCancel button closes the dialog with
            ' DialogResult False, leaving LastValue unset.
            Dim ok As New Button With {.Content = "OK", .IsDefault = True, .MinWidth = 70, .Margin = New Thickness(4)}
            Dim undo As New Button With {.Content = "元に戻す", .MinWidth = 70, .Margin = New Thickness(4)}
            Dim cancel As New Button With {.Content = "キャンセル", .IsCancel = True, .MinWidth = 70, .Margin = New Thickness(4)}
            AddHandler ok.Click, AddressOf Ok_Click
            ' The lambda reads str元に戻す at click time, so a value set later by 元に戻すボタン表示 is the one
            ' restored.
            AddHandler undo.Click, Sub() _input.Text = str元に戻す
            buttons.Children.Add(ok)
            buttons.Children.Add(undo)
            buttons.Children.Add(cancel)
            panel.Children.Add(buttons)
            Content = panel
            ' The whole text is selected on load so that typing replaces the shown value instead
            ' of appending to it.
            AddHandler Loaded, Sub()
                                   _input.Focus()
                                   _input.SelectAll()
                               End Sub
        End Sub

        ''' <summary>The value of the entered expression; Nothing when it is no number.</summary>
        Public Function Evaluate(ByVal expression As String) As Decimal?
            ' Narrow turns full-width digits and signs into half-width, commas are dropped as
            ' thousands separators, and × ÷ become * /. For example "１，２００×２" becomes "1200*2",
            ' which gives 2400.
            Dim text As String = StrConv(If(expression, ""), VbStrConv.Narrow).Replace(",", "").Replace("×", "*").Replace("÷", "/").Trim
            If text = "" Then Return Nothing
            ' Only digits, + - * / ( ) . and space get through, so DataTable.Compute never sees
            ' column names, functions or comparisons; "1=1" or "abc" gives Nothing.
            If Not Text_IsArithmetic(text) Then Return Nothing
            Try
                Using dt As New DataTable
                    ' Compute with an empty filter just evaluates the arithmetic, e.g. "(1+2)*4"
                    ' gives 12, and the result is converted to Decimal.
                    Return Convert.ToDecimal(dt.Compute(text, ""), CultureInfo.InvariantCulture)
                End Using
            Catch ex As Exception When TypeOf ex Is EvaluateException OrElse TypeOf ex Is SyntaxErrorException OrElse
                                       TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is DivideByZeroException
                ' An incomplete expression such as "1+", or a result that does not fit a Decimal,
                ' ends here, so Ok_Click shows its "enter a number" message.
                Return Nothing
            End Try
        End Function

        Private Shared Function Text_IsArithmetic(ByVal text As String) As Boolean
            For Each c As Char In text
                If Not (Char.IsDigit(c) OrElse "+-*/(). ".IndexOf(c) >= 0) Then Return False
            Next
            Return True
        End Function

        ''' <summary>"" when the value keeps the limits of the settings, else the message for the limit it breaks.</summary>
        Public Function CheckLimits(ByVal value As Decimal) As String
            Dim d As Decimal
            Dim min As String = _sd.PrmGet(_settings, "最小値")
            ' When 最小値 does not parse (absent or not a number), there is no lower limit. 最小値条件 ">"
            ' requires value > min; any other condition text means value ≥ min. With min 0, the
            ' value 0 is refused under ">" and accepted under "≧".
            If Decimal.TryParse(min, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then
                Dim cond As String = _sd.PrmGet(_settings, "最小値条件")
                If (cond = ">" AndAlso Not value > d) OrElse (cond <> ">" AndAlso value < d) Then
                    Return If(_sd.PrmGet(_settings, "最小値条件メッセージ"), "").ToString
                End If
            End If
            Dim max As String = _sd.PrmGet(_settings, "最大値")
            ' Same rule for the upper limit: "<" means strictly below, any other text allows
            ' equality. The lower limit is checked first, so its message wins.
            If Decimal.TryParse(max, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then
                Dim cond As String = _sd.PrmGet(_settings, "最大値条件")
                If (cond = "<" AndAlso Not value < d) OrElse (cond <> "<" AndAlso value > d) Then
                    Return _sd.PrmGet(_settings, "最大値条件メッセージ")
                End If
            End If
            Return ""
        End Function

        Private Sub Ok_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Dim v = Evaluate(_input.Text)
            If Not v.HasValue Then
                _message.Text = "数値を入力してください。"
                Return
            End If
            Dim value As Decimal = v.Value
            Dim digits As Integer
            ' Rounding happens before CheckLimits, so the value checked is the value kept. With 1
            ' digit, 2.45 becomes 2.5 (half away from zero). Digits are capped at 28, the most
            ' Math.Round accepts for Decimal. A negative or non-numeric setting means no rounding.
            If Integer.TryParse(_sd.PrmGet(_settings, "小数点桁数"), digits) AndAlso digits >= 0 Then
                value = Math.Round(value, Math.Min(digits, 28), MidpointRounding.AwayFromZero)
            End If
            Dim msg As String = CheckLimits(value)
            If msg <> "" Then
                _message.Text = msg
                Return
            End If
            LastValue = value
            ' Setting DialogResult on a window shown with ShowDialog closes it and makes
            ' ShowDialog return True.
            DialogResult = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' After ShowDialog has returned, the window is no longer visible, so Dispose then does
            ' nothing.
            If IsVisible Then Close()
        End Sub

    End Class

End Namespace
