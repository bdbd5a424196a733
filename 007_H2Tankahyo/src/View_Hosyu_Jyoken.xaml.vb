' A condition-editing window that keeps a bracketed parameter string in step with a set of check
' boxes and text boxes. Editing any condition field rebuilds the string through set_補正_TextBox,
' which shows it in TextBlock_編集 and writes it to the "パラメータ" cell of the active row of
' GcSpreadGrid_CsvPlus. Going the other way, set_補正 reads such a string and sets each check box
' and text box from it. Both directions change controls whose own TextChanged handlers call back
' into this code, so every handler shares the _bln編集F flag to stop the calls from feeding back
' into each other. Exceptions are logged as warnings to the event log and the file log instead of
' being thrown.
Imports SkClasses.Common.SkStringMath
Imports SkClasses.Database.SkDatabaseClass

Imports SkClasses.WPF.Windows

Imports System.Windows.Markup

Imports GrapeCity.Windows
Imports GrapeCity.Windows.SpreadGrid.Print


Partial Public Class View_Hosyu_Jyoken
    Inherits System.Windows.Window




    ''' <summary>
    ''' Each field handler below follows the same pattern: return at once if an update is already
    ''' running, set the shared flag, rebuild the parameter string from the current control values,
    ''' then clear the flag.
    ''' </summary>
    Private Sub TextBox_厚み補正_都_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            ' The flag is set while set_補正_TextBox or set_補正 is changing controls, so text changes
            ' made by the code itself end here instead of starting another rebuild.
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            ' The whole string is rebuilt from every check box and text box, not only from this
            ' field, so the order of the brackets in the output never depends on which field
            ' changed.
            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            ' Exceptions are only logged, with the same message going to both the event log and
            ' the file log, so a bad entry does not close the window.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' Same guard-and-rebuild pattern as above; a 変数 density value of zero is shown blank when it
    ''' is read back by set_補正.
    ''' </summary>
    Private Sub TextBox_変数_締固め密度_国_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; the 国 and 都 values are written into a single bracket, so editing either one
    ''' rebuilds both.
    ''' </summary>
    Private Sub TextBox_変数_締固め密度_都_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-and-rebuild pattern as the other field handlers.
    ''' </summary>
    Private Sub TextBox_変数_厚み補正_国_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-and-rebuild pattern as the other field handlers.
    ''' </summary>
    Private Sub TextBox_変数_厚み補正_都_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; this value is copied into its bracket exactly as typed.
    ''' </summary>
    Private Sub TextBox_散布量補正_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; the text is written after "乳剤補正 " without checking it.
    ''' </summary>
    Private Sub TextBox_乳剤補正_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-and-rebuild pattern as the other field handlers.
    ''' </summary>
    Private Sub TextBox_全明細補正_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-and-rebuild pattern as the other field handlers.
    ''' </summary>
    Private Sub TextBox_単価係数_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; set_補正_TextBox also removes "&gt;" and "=" from this box, and the flag stops
    ''' that change from running this handler again.
    ''' </summary>
    Private Sub TextBox_下限_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; "&lt;" and "=" typed here are removed before the bracket is built.
    ''' </summary>
    Private Sub TextBox_上限_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; a value that is not numeric leaves the 使用量 bracket out of the string.
    ''' </summary>
    Private Sub TextBox_ブロック数_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' The reverse direction: the string held in TextBlock_編集 is parsed back into the check boxes
    ''' and text boxes, instead of the string being rebuilt from them.
    ''' </summary>
    Private Sub TextBox_編集_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            ' set_補正 sets and clears the flag itself as well, and the line after this call clears
            ' it again, so the flag is left cleared even when set_補正 fails and returns early.
            set_補正(TextBlock_編集.Text)

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-and-rebuild pattern as the other field handlers; the display name is written into
    ''' the last bracket.
    ''' </summary>
    Private Sub TextBox_表示_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs)
        Try
            If _bln編集F Then
                Exit Sub
            End If
            _bln編集F = True

            set_補正_TextBox()

            _bln編集F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Parses a parameter string and sets the check boxes and text boxes from it. For each
    ''' parameter the pattern is the same: a non-blank value checks the box and fills its text, and
    ''' a blank value clears both. It returns True on success and False after logging an exception.
    ''' </summary>
    Private Function set_補正(ByVal str対象文字列 As String) As Boolean
        Try
            Dim sPara締固め密度 As String = ""
            Dim s締固め密度国 As String = ""
            Dim s締固め密度都 As String = ""
            Dim s変数_締固め密度国 As String = ""
            Dim s変数_締固め密度都 As String = ""

            Dim s厚み補正国 As String = ""
            Dim s厚み補正都 As String = ""
            Dim s変数_厚み補正国 As String = ""
            Dim s変数_厚み補正都 As String = ""
            Dim sPara厚み補正 As String = ""

            Dim s散布量補正 As String = ""
            Dim sPara散布量補正 As String = ""

            Dim s乳剤補正 As String = ""
            Dim sPara乳剤補正 As String = ""

            Dim s全明細補正 As String = ""
            Dim sPara全明細補正 As String = ""

            Dim s単価係数 As String = ""
            Dim sPara単価係数 As String = ""

            Dim sPara削除 As String = ""
            Dim s削除 As String = ""

            Dim s下限 As String = ""
            Dim sPara下限 As String = ""

            Dim s上限 As String = ""
            Dim sPara上限 As String = ""

            Dim sPara表示 As String = ""
            Dim s表示 As String = "" '社内表示名

            Dim s使用量 As String = ""

            Dim cls作表用 As New H2_SP_Keisan
            Dim clsView As New H2_ViewModelClass

            Dim decPara締固め密度国 As Decimal = 0
            Dim decPara締固め密度都 As Decimal = 0

            Dim dec締固め密度国 As Decimal = 0
            Dim dec締固め密度都 As Decimal = 0

            Dim dec厚み補正国 As Decimal = 0
            Dim dec厚み補正都 As Decimal = 0

            Dim decV厚み補正国 As Decimal = 0
            Dim decV厚み補正都 As Decimal = 0

            Dim sPara使用量 As String = ""

            Dim s補正対象全部 As String = ""

            Dim decPara表示 As Decimal = 0
            Dim s表示_Temp As String = ""

            Dim decPara使用量 As Decimal = 0

            ' The flag is raised before any control is changed, because every text box assignment
            ' below raises a TextChanged event.
            _bln編集F = True

            'パラメータ取得(固有パラメータ)
            'パラメータから得る(今回削除は無いものとする)
            sPara締固め密度 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            ' Blank means null, empty or whitespace only; any of these unchecks the box and clears
            ' both the 国 and 都 fields.
            If Not String.IsNullOrWhiteSpace(sPara締固め密度) Then
                ' The two decimals passed to this call are the ones then shown in the 国 and 都
                ' boxes.
                clsView.締固め密度補正計算(sPara締固め密度, decPara締固め密度国, decPara締固め密度都)
                CheckBox_締固め密度.IsChecked = True
                TextBox_締固め密度_国.Text = decPara締固め密度国.ToString
                TextBox_締固め密度_都.Text = decPara締固め密度都.ToString
            Else
                CheckBox_締固め密度.IsChecked = False
                TextBox_締固め密度_国.Text = ""
                TextBox_締固め密度_都.Text = ""
            End If

            sPara締固め密度 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara締固め密度) Then
                clsView.締固め密度補正計算(sPara締固め密度, decPara締固め密度国, decPara締固め密度都)
                CheckBox_変数_締固め密度.IsChecked = True
                ' A zero in the 変数 rows is shown as an empty box instead of "0"; for example, a 国
                ' value of 0 with a 都 value of 1.2 leaves 国 blank and shows 1.2 in 都.
                If decPara締固め密度国 = 0 Then
                    TextBox_変数_締固め密度_国.Text = ""
                Else
                    TextBox_変数_締固め密度_国.Text = decPara締固め密度国.ToString
                End If
                If decPara締固め密度都 = 0 Then
                    TextBox_変数_締固め密度_都.Text = ""
                Else
                    TextBox_変数_締固め密度_都.Text = decPara締固め密度都.ToString
                End If
            Else
                CheckBox_変数_締固め密度.IsChecked = False
                TextBox_変数_締固め密度_国.Text = ""
                TextBox_変数_締固め密度_都.Text = ""
            End If

            sPara厚み補正 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara厚み補正) Then
                ' The same calculation as for density fills the 厚み補正 国 and 都 boxes, again showing
                ' zero as blank.
                clsView.締固め密度補正計算(sPara厚み補正, decPara締固め密度国, decPara締固め密度都)
                CheckBox_変数_厚み補正.IsChecked = True
                If decPara締固め密度国 = 0 Then
                    TextBox_変数_厚み補正_国.Text = ""
                Else
                    TextBox_変数_厚み補正_国.Text = decPara締固め密度国.ToString
                End If
                If decPara締固め密度都 = 0 Then
                    TextBox_変数_厚み補正_都.Text = ""
                Else
                    TextBox_変数_厚み補正_都.Text = decPara締固め密度都.ToString
                End If
            Else
                CheckBox_変数_厚み補正.IsChecked = False
                TextBox_変数_厚み補正_国.Text = ""
                TextBox_変数_厚み補正_都.Text = ""
            End If

            ' The value is copied into the text box without being converted to a number.
            sPara散布量補正 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara散布量補正) Then
                CheckBox_散布量補正.IsChecked = True
                TextBox_散布量補正.Text = sPara散布量補正
            Else
                CheckBox_散布量補正.IsChecked = False
                TextBox_散布量補正.Text = ""
            End If

            sPara乳剤補正 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara乳剤補正) Then
                CheckBox_乳剤補正.IsChecked = True
                TextBox_乳剤補正.Text = sPara乳剤補正
            Else
                CheckBox_乳剤補正.IsChecked = False
                TextBox_乳剤補正.Text = ""
            End If

            sPara全明細補正 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara全明細補正) Then
                CheckBox_全明細補正.IsChecked = True
                TextBox_全明細補正.Text = sPara全明細補正
            Else
                CheckBox_全明細補正.IsChecked = False
                TextBox_全明細補正.Text = ""
            End If

            sPara単価係数 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            If Not String.IsNullOrWhiteSpace(sPara単価係数) Then
                CheckBox_単価係数.IsChecked = True
                TextBox_単価係数.Text = sPara単価係数
            Else
                CheckBox_単価係数.IsChecked = False
                TextBox_単価係数.Text = ""
            End If

            sPara削除 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            ' Only the presence of the literal "[削除]" in the whole string decides this check box;
            ' the value read just above does not change it.
            If str対象文字列.Contains("[削除]") Then
                CheckBox_削除.IsChecked = True
            Else
                CheckBox_削除.IsChecked = False
            End If

            sPara下限 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            ' The "[下限" prefix in the full string decides whether a lower bound exists, while the
            ' value that was read decides whether the bound is inclusive.
            If str対象文字列.Contains("[下限") Then
                CheckBox_下限.IsChecked = True

                ' For example, a value containing ">=" checks 下限_含, while one containing only ">"
                ' leaves it unchecked.
                If sPara下限.Contains(">=") Then
                    CheckBox_下限_含.IsChecked = True
                Else
                    CheckBox_下限_含.IsChecked = False
                End If

                ' Both comparison characters are removed so that the text box shows only the
                ' bound, in the same form set_補正_TextBox expects when it adds the operator back.
                sPara下限 = skData.skReplace(sPara下限, ">", "")
                sPara下限 = skData.skReplace(sPara下限, "=", "")
                ' A Nothing result from skReplace is turned into an empty string before the text
                ' box is assigned.
                If IsNothing(sPara下限) Then
                    sPara下限 = ""
                End If

                TextBox_下限.Text = sPara下限
            Else
                CheckBox_下限.IsChecked = False
                TextBox_下限.Text = ""
            End If

            sPara上限 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            ' Mirrors the lower bound: "[上限" marks the bound as present and "<=" in the value
            ' marks it inclusive.
            If str対象文字列.Contains("[上限") Then
                CheckBox_上限.IsChecked = True

                If sPara上限.Contains("<=") Then
                    CheckBox_上限_含.IsChecked = True
                Else
                    CheckBox_上限_含.IsChecked = False
                End If

                sPara上限 = skData.skReplace(sPara上限, "<", "")
                sPara上限 = skData.skReplace(sPara上限, "=", "")
                If IsNothing(sPara上限) Then
                    sPara上限 = ""
                End If

                TextBox_上限.Text = sPara上限
            Else
                CheckBox_上限.IsChecked = False
                TextBox_上限.Text = ""
            End If

            sPara使用量 = cls作表用.get_選択項目パラメータ("", str対象文字列)
            ' The 使用量 parameter is shown in the ブロック数 controls.
            If str対象文字列.Contains("[使用量") Then
                CheckBox_ブロック数.IsChecked = True

                ' After "=" is removed and the text trimmed, a value that is not numeric is shown
                ' as an empty box instead of being kept.
                sPara使用量 = skData.skReplace(sPara使用量, "=", "").Trim
                If Not IsNumeric(sPara使用量) Then
                    sPara使用量 = ""
                End If

                TextBox_ブロック数.Text = sPara使用量
            Else
                CheckBox_ブロック数.IsChecked = False
                TextBox_ブロック数.Text = ""
            End If

            'パラメータ取得(汎用パラメータ)
            sPara表示 = cls作表用.get_選択項目パラメータ("", str対象文字列) 'TextBox_表示
            ' The general display parameter is handled last and goes into TextBox_表示 unchanged.
            If Not String.IsNullOrWhiteSpace(sPara表示) Then
                CheckBox_表示.IsChecked = True
                TextBox_表示.Text = sPara表示
            Else
                CheckBox_表示.IsChecked = False
                TextBox_表示.Text = ""
            End If

            ' The flag is cleared only on the success path; on an exception the caller clears it.
            _bln編集F = False

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function
    ''' <summary>
    ''' Builds the parameter string from the checked controls in a fixed order, shows it in
    ''' TextBlock_編集 and stores it in the active grid row. It returns True on success and False
    ''' after logging an exception.
    ''' </summary>
    Private Function set_補正_TextBox() As Boolean
        Try

            Dim strWk As String = "" 'そのフィールドの修正された名称
            Dim strWk1 As String = ""

            Dim s補正対象全部 As String = ""

            Dim cls作表用 As New H2_SP_Keisan
            Dim clsView As New H2_ViewModelClass

            ' The string starts empty and each checked item appends one bracket, so with no boxes
            ' checked an empty string is written.
            strWk = ""

            '固有パラメータ
            If CheckBox_締固め密度.IsChecked Then
                ' For example, 国 1.5 and 都 2 give "[締固め密度国_1.5:都_2]"; empty boxes still produce
                ' the bracket with nothing after the underscores.
                strWk = strWk & "[締固め密度国_" & TextBox_締固め密度_国.Text & ":都_" & TextBox_締固め密度_都.Text & "]"
            End If

            If CheckBox_変数_締固め密度.IsChecked Then
                strWk = strWk & "[変数_締固め密度国_" & TextBox_変数_締固め密度_国.Text & ":都_" & TextBox_変数_締固め密度_都.Text & "]"
            End If

            If CheckBox_厚み補正.IsChecked Then
                strWk = strWk & "[厚み補正国_" & TextBox_厚み補正_国.Text & ":都_" & TextBox_厚み補正_都.Text & "]"
            End If

            If CheckBox_変数_厚み補正.IsChecked Then
                strWk = strWk & "[変数_厚み補正国_" & TextBox_変数_厚み補正_国.Text & ":都_" & TextBox_変数_厚み補正_都.Text & "]"
            End If

            If CheckBox_散布量補正.IsChecked Then
                ' These single-value items use a space between the name and the value, not an
                ' underscore.
                strWk = strWk & "[散布量補正 " & TextBox_散布量補正.Text & "]"
            End If

            If CheckBox_乳剤補正.IsChecked Then
                strWk = strWk & "[乳剤補正 " & TextBox_乳剤補正.Text & "]"
            End If

            If CheckBox_全明細補正.IsChecked Then
                strWk = strWk & "[全明細補正 " & TextBox_全明細補正.Text & "]"
            End If

            If CheckBox_単価係数.IsChecked Then
                strWk = strWk & "[単価係数 " & TextBox_単価係数.Text & "]"
            End If

            If CheckBox_削除.IsChecked Then
                ' The delete marker has no value, only the bracket itself.
                strWk = strWk & "[削除]"
            End If

            'パラメータ取得(汎用パラメータ)
            'TextBox_下限
            '抽出条件
            If CheckBox_下限.IsChecked Then
                ' Writing the cleaned value back into the box raises its TextChanged event, which
                ' the flag already set by the calling handler suppresses.
                TextBox_下限.Text = skData.skReplace(TextBox_下限.Text, ">", "")
                TextBox_下限.Text = skData.skReplace(TextBox_下限.Text, "=", "")
                If IsNothing(TextBox_下限.Text) Then
                    TextBox_下限.Text = ""
                End If

                ' The operator comes from the check box, not from the typed text; for example, 10
                ' with 下限_含 checked gives "[下限 >= 10]", otherwise "[下限 > 10]".
                If CheckBox_下限_含.IsChecked Then
                    strWk = strWk & "[下限 >= " & TextBox_下限.Text & "]"
                Else
                    strWk = strWk & "[下限 > " & TextBox_下限.Text & "]"
                End If
            End If

            'TextBox_上限
            '抽出条件
            If CheckBox_上限.IsChecked Then
                TextBox_上限.Text = skData.skReplace(TextBox_上限.Text, "<", "")
                TextBox_上限.Text = skData.skReplace(TextBox_上限.Text, "=", "")
                If IsNothing(TextBox_上限.Text) Then
                    TextBox_上限.Text = ""
                End If

                If CheckBox_上限_含.IsChecked Then
                    ' Unlike the lower bound, no space follows the operator; for example, 20 gives
                    ' "[上限 <=20]" or "[上限 <20]".
                    strWk = strWk & "[上限 <=" & TextBox_上限.Text & "]"
                Else
                    strWk = strWk & "[上限 <" & TextBox_上限.Text & "]"
                End If
            End If

            If CheckBox_ブロック数.IsChecked Then
                ' A value that is not numeric leaves the bracket out entirely, even when the box
                ' is checked.
                If IsNumeric(TextBox_ブロック数.Text) Then
                    strWk = strWk & "[使用量 " & TextBox_ブロック数.Text & "]"
                End If
            End If

            If CheckBox_表示.IsChecked Then
                strWk = strWk & "[表示 " & TextBox_表示.Text & "]"
            End If

            ' TextBlock_編集 holds the latest generated string, which set_補正 can later parse back
            ' into the controls.
            TextBlock_編集.Text = strWk '修正指示文字列作成 一番下でパラメータ修正用に移行

            ' ActiveRowIndex is -1 when no row is selected, and then the string is only shown and
            ' not stored in the grid.
            If GcSpreadGrid_CsvPlus.ActiveRowIndex > -1 Then
                GcSpreadGrid_CsvPlus.Cells(GcSpreadGrid_CsvPlus.ActiveRowIndex, "パラメータ").Value = strWk
            End If

            ' True is returned whether or not a grid row was updated.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False

        End Try
    End Function

End Class
