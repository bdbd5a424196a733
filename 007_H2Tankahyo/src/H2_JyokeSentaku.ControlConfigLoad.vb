' Restores this window's saved layout settings and handles context-menu font-size changes for its
' grids and PDF condition text boxes. ControlConfigLoad builds a default set of control settings,
' keeps it for the reset button, loads the saved settings and applies them to the window and its
' first Grid. It then adjusts a few named columns in dgrMeisai and dgrTikanMeisai from the stored
' data version and the 明細コード列初期幅 setting. The click handlers walk up from the clicked menu item to
' its ContextMenu and PlacementTarget. They rewrite the font-size parameter string in _dic設定,
' record it in the 更新パラメータ entry, apply it through H2_ViewModelClass.setフォントサイズ, and reassign
' ItemsSource so the grid redraws with the new size.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Windows.Controls
Imports System.Drawing.Printing
Imports System.Windows.Documents

Imports SkClasses
Imports skClasses.WPF
Imports skClasses.WPF.Gakusyu
Imports SkClasses.Common
Imports SkClasses.WPF.Calculator
Imports SkClasses.WPF.Windows.Controls
Imports SkProtection.SkProtection
Imports GrapeCity.Windows.SpreadGrid

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports System.Windows
Imports System.Windows.Media
Imports SkClasses_WPF_Design
Imports System.Data
Imports System.IO
Imports skClasses.WPF.Gakusyu.DataGridHyojiHabaKanri

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window

#Region "Config機能関連"
    ''' <summary>
    ''' The completion flag is cleared first and set again only on the last line of the Try, so any
    ''' exception leaves it False.
    ''' </summary>
    Private Sub ControlConfigLoad()
        _ControlConfigLoadComplete = False
        Try
            Dim BaseKey As String = ""
            Dim viewmodel_path As New H2Classes.ViewModel.ViewModel_Path
            ' The same directory is passed to both GetDefaultConfig and Load, so defaults and
            ' saved values are read from one folder.
            _GakusyuSaveDirectoryPath = System.IO.Path.Combine(viewmodel_path.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2Tankahyo")
            Dim ccm As New skClasses.WPF.Gakusyu.ControlConfigManager
            ' This name is the key for every ControlConfigManager call, so a change to the
            ' window's Name points it at different saved settings.
            Dim windowName As String = If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
            Dim lst As IEnumerable(Of ControlPropertyConfig) = ccm.GetDefaultConfig(windowName, BaseKey, _GakusyuSaveDirectoryPath, "")
            ' When no stored defaults exist, defaults are built from the current state of the
            ' window and the four grids, and Union merges the lists.
            If lst.Count = 0 Then
                '初期設定がない場合個別に設定値を作成
                lst = ccm.GetEnumControlPropertyConfig(windowName, BaseKey, Me)
                'データグリッドが初めて表示される時のみ値が有効
                'グリッドにバインドされるViewModelの内容は変わっても値は反映されない
                '任意のタイミングを探す必要有り
                lst = lst.Union(ccm.GetEnumControlPropertyConfig(windowName, BaseKey, Me.dgrHyodai))
                lst = lst.Union(ccm.GetEnumControlPropertyConfig(windowName, BaseKey, Me.dgrMeisai))
                lst = lst.Union(ccm.GetEnumControlPropertyConfig(windowName, BaseKey, Me.dgrKeisanMeisai))
                lst = lst.Union(ccm.GetEnumControlPropertyConfig(windowName, BaseKey, Me.dgrTikanMeisai))
                'グリッドに値が設定される前も考慮する場合はデータをXMLかスナップショットで事前に作成しておく必要有り 2023.01.16
            End If
            'リセットボタンにバインドする基本値を保持 2023.01.13
            _defultConfigSource = lst.ToArray

            ' Load runs after _defultConfigSource has been captured, so the reset source holds the
            ' state from before saved values are applied.
            ccm.Load(windowName, BaseKey, _GakusyuSaveDirectoryPath, "")

            'Windowのプロパティ設定
            ccm.WindowPropertySet(windowName, BaseKey, Me)

            'ウィンドウ内の値の設定プロパティはGridリソース内に作成されている場合が多い
            Dim firstgrid As Grid
            ' Only the first logical child is examined; if the window's content is not a Grid,
            ' PropertySet is skipped.
            If LogicalTreeHelper.GetChildren(Me) IsNot Nothing AndAlso TypeOf LogicalTreeHelper.GetChildren(Me).Cast(Of Object)()(0) Is Grid Then
                firstgrid = DirectCast(LogicalTreeHelper.GetChildren(Me).Cast(Of Object)()(0), Grid)
                ccm.PropertySet(windowName, BaseKey, firstgrid)
            End If

            ' A missing value reads as 0, so a Nothing or 0 version takes the branch that shows
            ' the 基準構成比 columns.
            Dim version As Integer? = ccm.GetConfigDataValue(windowName, BaseKey, "バージョン情報", "学習データ", 0)
            If version Is Nothing OrElse version < 1 Then
                'データグリッドに設定されている学習データのバージョンが 1つ前の場合以下の設定列を表示 2023.02.17
                For Each col As DataGridColumn In dgrMeisai.Columns
                    ' Only a column whose ActualWidth is 0 is widened to 100; a column already
                    ' showing keeps its width. The loop stops at the first name match either way.
                    If DataGridColumnUI.GetColumnName(col) = "Meisai_基準構成比" Then
                        If col.ActualWidth <> 0 Then
                            Exit For
                        Else
                            col.Width = New DataGridLength(100)
                            Exit For
                        End If
                    End If
                Next

                For Each col As DataGridColumn In dgrTikanMeisai.Columns
                    If DataGridColumnUI.GetColumnName(col) = "TikanMeisai_基準構成比" Then
                        If col.ActualWidth <> 0 Then
                            Exit For
                        Else
                            col.Width = New DataGridLength(100)
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Unlike the version check, this runs every time: a collapsed 処分費他 column is made
            ' visible.
            For Each col As DataGridColumn In dgrMeisai.Columns
                If DataGridColumnUI.GetColumnName(col) = "Meisai_処分費他" Then
                    If col.Visibility <> Visibility.Collapsed Then
                        Exit For
                    Else
                        col.Visibility = Visibility.Visible
                        Exit For
                    End If
                End If
            Next
            ' A positive value widens the code column only when it is at width 0, for example "80"
            ' gives width 80. A value of 0 shrinks a showing column to width 0, and a negative
            ' value changes nothing.
            If _dic設定 IsNot Nothing AndAlso _dic設定.ContainsKey("明細コード列初期幅") Then
                Dim dblWidth As Decimal
                If Decimal.TryParse(_dic設定("明細コード列初期幅"), dblWidth) Then
                    ' A failure while adjusting the code columns is only logged here, so the
                    ' completion flag can still be set.
                    Try
                        Dim col明細コード As DataGridColumn = Nothing
                        For Each col As DataGridColumn In dgrMeisai.Columns
                            If DataGridColumnUI.GetColumnName(col) = "Meisai_コード" Then
                                col明細コード = col
                                Exit For
                            End If
                        Next
                        If dblWidth > 0 Then
                            If col明細コード IsNot Nothing AndAlso col明細コード.ActualWidth = 0 Then
                                col明細コード.Width = New DataGridLength(dblWidth)
                            End If
                        ElseIf dblWidth = 0 Then
                            If col明細コード IsNot Nothing AndAlso col明細コード.ActualWidth > 0 Then
                                col明細コード.Width = New DataGridLength(0)
                            Else
                                '列を表示している場合は非表示に
                            End If
                        Else
                            '例えばマイナスの場合
                        End If
                        ' The same width rule is applied to the code column of dgrTikanMeisai,
                        ' with the same parsed value.
                        Dim colTikan明細コード As DataGridColumn = Nothing
                        For Each col As DataGridColumn In dgrTikanMeisai.Columns
                            If DataGridColumnUI.GetColumnName(col) = "TikanMeisai_コード" Then
                                colTikan明細コード = col
                                Exit For
                            End If
                        Next

                        If dblWidth > 0 Then
                            If colTikan明細コード IsNot Nothing AndAlso colTikan明細コード.ActualWidth = 0 Then
                                colTikan明細コード.Width = New DataGridLength(dblWidth)
                            End If
                        ElseIf dblWidth = 0 Then
                            If colTikan明細コード IsNot Nothing AndAlso colTikan明細コード.ActualWidth > 0 Then
                                colTikan明細コード.Width = New DataGridLength(0)
                            Else
                                '列を表示している場合は非表示に
                            End If
                        Else
                            '例えばマイナスの場合
                        End If
                    Catch ex As Exception
                        App_Properties.myFileLog.Append(ex.Message, EventLogEntryType.Warning, 2)
                    End Try
                End If
            End If
            _ControlConfigLoadComplete = True
        Catch ex As Exception
            ' Failures outside the inner Try go to both the event log and the file log, and the
            ' completion flag stays False.
            App_Properties.myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            App_Properties.myFileLog.Append(ex.ToString, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' フォント設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextBox_pdf条件FontSize_Click(sender As Object, e As RoutedEventArgs)
        Dim dicom As New Common.Dictionary
        Dim windowName As String = If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
        '全ての指定フォント
        'pdf出力条件選択
        'pdf出力項目選択
        'pdf明細対象
        Dim obj As DependencyObject = e.OriginalSource
        ' The clicked element's parent menu item is read here; its Header is not used further in
        ' this handler.
        Dim mnuitem As MenuItem = TryCast(LogicalTreeHelper.GetParent(obj), MenuItem)
        Dim hd = mnuitem.Header
        'ContextMenuを入れる変数
        While obj IsNot Nothing AndAlso (Not TypeOf obj Is ContextMenu)
            'VisualTreeHelper.GetParent or LogicalTreeHelper.GetParent
            obj = LogicalTreeHelper.GetParent(obj)
        End While
        ' The handler stops when the click did not come from inside a ContextMenu.
        If obj Is Nothing Then Exit Sub

        'ContextMenu = obj するとOriginalSource が返る。
        'ContextMenu.PlacementTarget を取得する
        Dim target As UIElement = DirectCast(obj, ContextMenu).PlacementTarget
        ' Starting from the element the menu was opened on, the visual tree is walked upward to
        ' the nearest TextBox.
        While target IsNot Nothing AndAlso (Not TypeOf target Is System.Windows.Controls.TextBox)
            target = VisualTreeHelper.GetParent(DirectCast(target, DependencyObject))
        End While
        If target Is Nothing OrElse TypeOf target IsNot System.Windows.Controls.TextBox Then Exit Sub

        Dim txtbox As System.Windows.Controls.TextBox = target

        ' Only the two PDF condition text boxes are handled; any other TextBox ends the handler.
        If txtbox IsNot TextBox_pdf条件 AndAlso txtbox IsNot TextBox_pdf条件_明細 Then Exit Sub

        ' This indexer read needs the フォントサイズ変更機能使用フラグ key to be present in _dic設定.
        Dim parameter As String = _dic設定("フォントサイズ変更機能使用フラグ")
        Dim arry = skData.ParameterCenter属性名配列(parameter)
        Dim vmb As New H2_ViewModelClass
        Dim int発注者条件 As Integer = 14
        ' A header such as " 18 " gives 18, and a non-numeric header keeps the default of 14.
        If IsNumeric(e.OriginalSource.header.trim) Then int発注者条件 = e.OriginalSource.header.trim
        parameter = StringBuildr_設定値変更(parameter, arry, "発注者条件", "フォントサイズ", int発注者条件)

        _dic設定("フォントサイズ変更機能使用フラグ") = parameter
        ' The changed value is queued in 更新パラメータ at the システム level.
        StringBuildr_設定値更新("フォントサイズ変更機能使用フラグ", parameter, "システム")
        vmb.setフォントサイズ(_dic設定, Me.dgrJyoken)

        Dim fs = New FontSizeConverter()
        ' Only TextBox_pdf条件 is resized here, and only when the stored size is positive; for
        ' example, 12 becomes "12pt", which FontSizeConverter turns into 16 device-independent
        ' units.
        If H2_SP_Yobidashi.gint発注者条件_フォントサイズ > 0 Then
            Me.TextBox_pdf条件.FontSize = fs.ConvertFromString(CStr(H2_SP_Yobidashi.gint発注者条件_フォントサイズ) & "pt")
        End If

    End Sub

    ''' <summary>
    ''' 更新パラメータ holds entries joined by "[改行]", each of the form name=value;設定レベル=level. Every entry
    ''' whose text before the first "=" equals str機能名 is rewritten. When none matches, a new entry
    ''' is appended, and the result is stored back into _dic設定.
    ''' </summary>
    Private Function StringBuildr_設定値更新(ByVal str機能名 As String, ByVal str変更文字列 As String, ByVal str設定レベル As String) As Boolean
        Dim dicom As New Common.Dictionary
        Dim str更新パラメータ As String = dicom.ValueGet(_dic設定, "更新パラメータ", "")
        Dim arr更新パラメータ() As String = Split(str更新パラメータ, "[改行]")
        Dim bl追加 As Boolean = False
        For i As Integer = 0 To arr更新パラメータ.Count - 1
            If Not String.IsNullOrWhiteSpace(arr更新パラメータ(i)) Then
                ' Only entries that split on "=" into at least two parts are compared by name. All
                ' others are left as they are.
                If Split(arr更新パラメータ(i), "=").Count >= 2 Then
                    ' Only the text before the first "=" is compared, so value text after later
                    ' "=" signs does not affect the match.
                    If Split(arr更新パラメータ(i), "=")(0) = str機能名 Then
                        arr更新パラメータ(i) = str機能名 & "=" & str変更文字列 & ";設定レベル=" & str設定レベル
                        bl追加 = True
                    End If
                End If
            End If
        Next
        ' The separator is added only when earlier text exists, so an empty parameter does not
        ' start with "[改行]".
        If Not bl追加 Then
            If Not String.IsNullOrWhiteSpace(str更新パラメータ) Then
                str更新パラメータ = str更新パラメータ & "[改行]"
            End If
            str更新パラメータ = str更新パラメータ & str機能名 & "=" & str変更文字列 & ";設定レベル=" & str設定レベル
        Else
            ' Rebuilding with Join keeps the original order and any blank entries.
            str更新パラメータ = Join(arr更新パラメータ, "[改行]")
        End If
        dicom.ValueSet(_dic設定, "更新パラメータ", str更新パラメータ)

    End Function

    ''' <summary>
    ''' ポップアップ選択時フォント変更イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridFontSize_Click(sender As Object, e As RoutedEventArgs)
        Dim dicom As New Common.Dictionary
        Dim windowName As String = If(String.IsNullOrEmpty(Me.Name), Me.GetType.Name, Me.Name)
        Dim obj As DependencyObject = e.OriginalSource
        Dim mnuitem As MenuItem = TryCast(LogicalTreeHelper.GetParent(obj), MenuItem)
        ' The parent menu item's Header selects, in the dgrJyoken branch, whether the grid title
        ' or the combo list is resized.
        Dim hd = mnuitem.Header
        'ContextMenuを入れる変数
        While obj IsNot Nothing AndAlso (Not TypeOf obj Is ContextMenu)
            'VisualTreeHelper.GetParent or LogicalTreeHelper.GetParent
            obj = LogicalTreeHelper.GetParent(obj)
        End While
        If obj Is Nothing Then Exit Sub

        'ContextMenu = obj するとOriginalSource が返る。
        'ContextMenu.PlacementTarget を取得する
        Dim target As UIElement = DirectCast(obj, ContextMenu).PlacementTarget
        ' The element the menu was opened on is walked upward to its enclosing DataGrid, so a
        ' click over a cell still resolves to the grid.
        While target IsNot Nothing AndAlso (Not TypeOf target Is System.Windows.Controls.DataGrid)
            target = VisualTreeHelper.GetParent(DirectCast(target, DependencyObject))
        End While
        If target Is Nothing OrElse TypeOf target IsNot System.Windows.Controls.DataGrid Then Exit Sub

        Dim datgrid As System.Windows.Controls.DataGrid = target
        Dim dgh As New skClasses.WPF.Gakusyu.DataGridHyojiHabaKanri
        '★列の設定が後に変わっても反映されない問題
        '後から表示設定した場合は列を生成しないと反映されない 2023.01.13
        '現状では手動列設定しない場合反映されない
        Dim parameter As String = _dic設定("フォントサイズ変更機能使用フラグ")
        Dim arry = skData.ParameterCenter属性名配列(parameter)
        Dim vmb As New H2_ViewModelClass
        ' The menu style setting decides whether the grid and the combo list are sized separately
        ' (one per click) or together.
        Dim fontselectmnu As String = vmb.get_フォントサイズ選択メニュー(_dic設定)
        Dim int行数 As Integer = 14

        If Not Me.dgrJyoken Is Nothing AndAlso datgrid Is Me.dgrJyoken Then
            'データグリッドごとに高さを指定
            If StrConv(fontselectmnu, vbWide) = StrConv("グリッド＋コンボリスト", vbWide) Then
                If IsNumeric(e.OriginalSource.header.trim) Then int行数 = e.OriginalSource.header.trim
                Select Case hd
                    Case "条件タイトル"
                        parameter = StringBuildr_設定値変更(parameter, arry, "条件グリッド", "フォントサイズ", int行数)
                        ' CInt(True) is -1 in VB, so the last term adds 2 when the size is above
                        ' 20. For example, 14 gives a row height of 30 and 22 gives 40.
                        parameter = StringBuildr_設定値変更(parameter, arry, "条件グリッド", "行の高さ", int行数 + 16 + CInt(int行数 > 20) * -2)
                    Case "条件選択リスト"
                        parameter = StringBuildr_設定値変更(parameter, arry, "条件コンボリスト", "フォントサイズ", int行数)
                        ' The combo list uses an offset of 11, so 14 gives 25 and 22 gives 35.
                        parameter = StringBuildr_設定値変更(parameter, arry, "条件コンボリスト", "行の高さ", int行数 + 11 + CInt(int行数 > 20) * -2)
                End Select
            ElseIf StrConv(fontselectmnu, vbWide) = StrConv("グリッド", vbWide) Then
                If IsNumeric(e.OriginalSource.header.trim) Then int行数 = e.OriginalSource.header.trim
                parameter = StringBuildr_設定値変更(parameter, arry, "条件グリッド", "フォントサイズ", int行数)
                ' In the combined mode the grid offset is 14 instead of 16, so 14 gives 28.
                parameter = StringBuildr_設定値変更(parameter, arry, "条件グリッド", "行の高さ", int行数 + 14 + CInt(int行数 > 20) * -2)
                parameter = StringBuildr_設定値変更(parameter, arry, "条件コンボリスト", "フォントサイズ", int行数)
                parameter = StringBuildr_設定値変更(parameter, arry, "条件コンボリスト", "行の高さ", int行数 + 11 + CInt(int行数 > 20) * -2)
            End If
            _dic設定("フォントサイズ変更機能使用フラグ") = parameter
            更新パラメータ(_dic設定, "フォントサイズ変更機能使用フラグ", parameter)
            vmb.setフォントサイズ(_dic設定, Me.dgrJyoken)
            ' Clearing and then restoring the same list makes the grid rebuild its rows with the
            ' new size; this only happens when the source is a List(Of Jyoken_Meisai).
            Dim lstJyoken As List(Of Jyoken_Meisai) = TryCast(Me.dgrJyoken.ItemsSource, List(Of Jyoken_Meisai))
            If lstJyoken IsNot Nothing Then
                Me.dgrJyoken.ItemsSource = New Object() {}
                Me.dgrJyoken.ItemsSource = lstJyoken
            End If
            条件DataGrid_リサイズ(0)
            ' The dgrJyoken case ends here, so the branches for the other grids are never reached
            ' for it.
            Exit Sub
        End If

        If datgrid Is Me.dgrHyodai Then
            If IsNumeric(e.OriginalSource.header.trim) Then int行数 = e.OriginalSource.header.trim
            ' Title font size and row height use the same formula as the condition grid; for
            ' example, 14 gives a height of 28.
            parameter = StringBuildr_設定値変更(parameter, arry, "単価表_表題", "フォントサイズ", int行数)
            parameter = StringBuildr_設定値変更(parameter, arry, "単価表_表題", "行の高さ", int行数 + 14 + CInt(int行数 > 20) * -2)
            _dic設定("フォントサイズ変更機能使用フラグ") = parameter
            更新パラメータ(_dic設定, "フォントサイズ変更機能使用フラグ", parameter)
            vmb.setフォントサイズ(_dic設定, Me.dgrJyoken)

            'データグリットを変更するたびに同じ表題・表題値が追加されるバグ
            Me.dgrHyodai.ItemsSource = ""
            ' The title grid is refilled from _lstTankahyoHyodai, not from its current
            ' ItemsSource.
            Me.dgrHyodai.ItemsSource = _lstTankahyoHyodai

        ElseIf datgrid Is Me.dgrMeisai Then
            If IsNumeric(e.OriginalSource.header.trim) Then int行数 = e.OriginalSource.header.trim
            parameter = StringBuildr_設定値変更(parameter, arry, "単価表_明細", "フォントサイズ", int行数)
            _dic設定("フォントサイズ変更機能使用フラグ") = parameter
            更新パラメータ(_dic設定, "フォントサイズ変更機能使用フラグ", parameter)
            vmb.setフォントサイズ(_dic設定, Me.dgrJyoken)

            ' Row height is four times the chosen size, for example 14 gives 56, and not the
            ' offset formula used for the other grids.
            Me.dgrMeisai.RowHeight = int行数 * 4
            Dim lstTankahyoMeisai As List(Of Tankahyou_Meisai) = _
                TryCast(Me.dgrMeisai.ItemsSource, List(Of Tankahyou_Meisai))

            'データグリットを変更するたびに行の数が追加されるバグ
            Me.dgrMeisai.ItemsSource = New Object() {}

            ' The grid's current list is put back when it is a List(Of Tankahyou_Meisai);
            ' otherwise the stored _lstTankahyoMeisai is used.
            If lstTankahyoMeisai IsNot Nothing Then
                Me.dgrMeisai.ItemsSource = lstTankahyoMeisai
            Else
                Me.dgrMeisai.ItemsSource = _lstTankahyoMeisai
            End If
        ElseIf datgrid Is Me.dgr登録単価 Then
            If IsNumeric(e.OriginalSource.header.trim) Then int行数 = e.OriginalSource.header.trim
            parameter = StringBuildr_設定値変更(parameter, arry, "単価表_登録単価", "フォントサイズ", int行数)
            _dic設定("フォントサイズ変更機能使用フラグ") = parameter
            更新パラメータ(_dic設定, "フォントサイズ変更機能使用フラグ", parameter)
            vmb.setフォントサイズ(_dic設定, Me.dgrJyoken)

            ' Whatever source the grid had is kept in u and reassigned after clearing, whatever
            ' its type, so the rows are rebuilt at the new height.
            Dim u = Me.dgr登録単価.ItemsSource
            Me.dgr登録単価.RowHeight = int行数 * 4
            Me.dgr登録単価.ItemsSource = ""
            Me.dgr登録単価.ItemsSource = u

        End If
    End Sub

End Class
