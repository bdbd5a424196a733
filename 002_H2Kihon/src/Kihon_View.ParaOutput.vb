Imports H2.master
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF.Windows
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Markup.XamlReader
Imports System.Windows.Threading


Partial Public Class Kihon_View

    Inherits System.Windows.Window

    'パラメータデータ書出しコマンド
    Private Shared _cmndParaOutputCommand As RoutedCommand
    ''' <summary>
    ''' Settings-list view model kept across export runs; it is created on first use and reloaded
    ''' with every level on each export, while the per-level view models in the export method are
    ''' rebuilt each time.
    ''' </summary>
    Private _vm設定Base As ViewModel_パラメータセンタ設定一覧


    ''' <summary>
    ''' Passes the design document's current parameter-center setting string to the settings dialog,
    ''' then writes back the dialog's NewValue unless the dialog was cancelled.
    ''' </summary>
    Private Sub RibbonButton_機能設定_Click(sender As Object, e As RoutedEventArgs)
        Dim str旧設定 = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定
        Dim args As New H2.Master.ParameterCenterSetteiEventArgs(str旧設定)
        Me.ShowParameterCenterSettei("", args)

        ' Returning here keeps the stored setting untouched, so a cancelled dialog never replaces
        ' it with an empty or partial NewValue.
        If args.Cancel = True Then Return

        '機能設定の設定項目を変更
        _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定 = args.NewValue

        ' The work-rate date view model may not exist yet; when it does, it re-checks work rates
        ' by construction type against the setting just stored and the selected unit-price date.
        If _Kihon_ViewModel_歩掛年月日 IsNot Nothing Then
            _Kihon_ViewModel_歩掛年月日.CheckKosyuBetuBukakari(
                _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定, _Kihon_ViewModel.Selected_単価適用日)
        End If
    End Sub

    ''' <summary>
    ''' Writes a timing entry only while speed-check logging is enabled; milliseconds are appended
    ''' after the seconds field because the format string stops at seconds.
    ''' </summary>
    Private Sub Kihon_View_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If bln速度チェックログ書出し Then
            myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_IsVisibleChanged 開始 ", EventLogEntryType.Warning, 1)
        End If
    End Sub

    ''' <summary>
    ''' Same timing log as the visibility handler, written on each size change.
    ''' </summary>
    Private Sub Kihon_View_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        If bln速度チェックログ書出し Then
            myFilelog.Append(vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss:") & Now.Millisecond & "  Kihon_View_SizeChanged 開始 ", EventLogEntryType.Warning, 1)
        End If
    End Sub


    ''' <summary>
    ''' Intentionally empty: layout updates need no handling here.
    ''' </summary>
    Private Sub Kihon_View_LayoutUpdated(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Switches the main tab control to the construction-information tab.
    ''' </summary>
    Private Sub Button_工事情報へ_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Button_工事情報へ.Click
        TabControl_Kihon.SelectedItem = TabItem_KoujiJyouhou
    End Sub

    ''' <summary>
    ''' Only changes reported for cost number 0 re-filter and select the calculation-setting combo
    ''' box; changes for other cost numbers are ignored.
    ''' </summary>
    Private Sub Kihon_View_工事費1_計算設定の変更(int工事費番号 As Integer, selected計算設定 As Row_KeisanSetteiMaster) Handles Kihon_View_工事費1.計算設定の変更
        If int工事費番号 = 0 Then
            Call ComboBox_計算設定_filter_and_Select(Nothing, selected計算設定, False)
        End If
    End Sub

    ''' <summary>
    ''' パラメータデータ書出しコマンドの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ParaOutputCommandExecute(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)

        ' Per-level view models are created at most once per export and reused for every row, so
        ' each level's setting string is parsed only on its first use.
        Dim vm_システム As ViewModel_パラメータセンタ設定一覧
        Dim vm_発注者 As ViewModel_パラメータセンタ設定一覧
        Dim vm_積算 As ViewModel_パラメータセンタ設定一覧
        Dim vm_設定 As ViewModel_パラメータセンタ設定一覧

        Dim list As List(Of Row_パラメータセンタ設定一覧)

        ' The spread grid is never shown; it serves as an in-memory worksheet that is saved to an
        ' .xlsx file at the end.
        Dim usingGCsprade As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
        Dim irow出力行 As Integer = 0

        Dim dlgSave As Microsoft.Win32.FileDialog

        ' Reused as a scratch value for each column in turn: display level, priority text, then
        ' the value found at each level.
        Dim str設定レベル As String
        Dim str旧設計書データ As String

        ' Empty until a level supplies a value to adopt; while it stays empty, later levels in
        ' priority order may still be adopted.
        Dim str設定値 As String
        Dim str採用設定値 As String
        Dim str設定値Ver As String

        ' Target column for the level being processed: 11 to 14 for the four known levels, 0
        ' meaning nothing is written.
        Dim i出力位置設定 As Integer = 0

        Try
            '共通、個別の設定値を取得
            Dim filelog As SkClasses.Common.SkLog.SKFileLog
            ' Failure to read the log object from the application properties is ignored so the
            ' export still runs.
            Try
                filelog = Application.Current.Properties("filelog")
            Catch ex As Exception

            End Try


            'ViewModel生成
            If _vm設定Base Is Nothing Then _vm設定Base = New ViewModel_パラメータセンタ設定一覧
            ' Loading with "全て" makes every group and template available, so the export covers all
            ' settings regardless of level.
            Call _vm設定Base.Loadパラメータセンタ設定_設定レベル別("", "全て")

            list = New List(Of Row_パラメータセンタ設定一覧)

            irow出力行 = 0

            'セルに値を入れる
            usingGCsprade.ColumnCount = 18
            ' Row 0 is the header; column 0 merges runs of equal adjacent group names into one
            ' cell.
            usingGCsprade.Cells(irow出力行, 0).Text = "グループ名"
            usingGCsprade.Columns(0).MergePolicy = GrapeCity.Windows.SpreadGrid.MergePolicy.Always

            usingGCsprade.Cells(irow出力行, 1).Text = "名称_ID"
            usingGCsprade.Cells(irow出力行, 2).Text = "名称"
            usingGCsprade.Cells(irow出力行, 3).Text = "設定Type"
            usingGCsprade.Cells(irow出力行, 4).Text = "初期値"
            usingGCsprade.Cells(irow出力行, 5).Text = "設定値Item"
            usingGCsprade.Cells(irow出力行, 6).Text = "設定レベル"
            usingGCsprade.Cells(irow出力行, 7).Text = "表示プログラム区分"
            usingGCsprade.Cells(irow出力行, 8).Text = "表示区分"
            usingGCsprade.Cells(irow出力行, 9).Text = "優先順"
            usingGCsprade.Cells(irow出力行, 10).Text = "採用設定値"
            usingGCsprade.Cells(irow出力行, 11).Text = "システム(環境設定)"
            usingGCsprade.Cells(irow出力行, 12).Text = "発注者"
            usingGCsprade.Cells(irow出力行, 13).Text = "積算(計算設定)"
            usingGCsprade.Cells(irow出力行, 14).Text = "明細"
            usingGCsprade.Cells(irow出力行, 15).Text = "設定の説明"
            usingGCsprade.Cells(irow出力行, 16).Text = "初期値Ver"
            usingGCsprade.Cells(irow出力行, 17).Text = "設定値Ver"
            ' Styles all 18 header cells, columns 0 to 17.
            For i = 0 To 17
                With usingGCsprade.Cells(irow出力行, i)
                    .Background = System.Windows.Media.Brushes.LightGray
                    .FontWeight = System.Windows.FontWeights.Bold
                End With
            Next

            ' Data rows start directly under the header.
            irow出力行 = 1

            ' Outer loop over every setting group; each template inside a group becomes one output
            ' row.
            For Each str設定グループ名 As String In _vm設定Base.設定グループ名一覧_ALL

                'ViewModelから施工パッケージテンプレートの一覧取得
                Dim 施工パッケージ設定テンプレートCollection = _vm設定Base.GetViewModel_施工パッケージ設定("", str設定グループ名).施工パッケージ設定テンプレートCollection

                ' The three result strings are reset per template so values from the previous row
                ' cannot carry over.
                For Each 設定Template In 施工パッケージ設定テンプレートCollection


                    str設定値 = ""
                    str採用設定値 = ""
                    str設定値Ver = ""

                    ' Copies the template's defining fields into a new list row tagged with its
                    ' group name.
                    Dim new設定 = New Row_パラメータセンタ設定一覧
                    new設定.Based設定テンプレート = 設定Template
                    new設定.ユーザー編集不可 = 設定Template.ユーザー編集不可
                    new設定.初期値 = 設定Template.初期値
                    new設定.設定Type = 設定Template.設定Type
                    new設定.設定レベル = 設定Template.設定レベル
                    new設定.設定値Item = 設定Template.設定値Item
                    new設定.名称 = 設定Template.名称
                    new設定.名称_ID = 設定Template.名称_ID
                    new設定.パラメータセンタ設定グループ名 = str設定グループ名
                    new設定.DataVersion = 設定Template.DataVersion

                    list.Add(new設定)

                    ' Rows are added on demand: writing row index 5 needs RowCount 6.
                    If usingGCsprade.RowCount < irow出力行 + 1 Then
                        usingGCsprade.RowCount = irow出力行 + 1
                    End If

                    usingGCsprade.Cells(irow出力行, 0).Text = str設定グループ名
                    usingGCsprade.Cells(irow出力行, 0).VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Top
                    usingGCsprade.Cells(irow出力行, 1).Text = 設定Template.名称_ID
                    usingGCsprade.Cells(irow出力行, 2).Text = 設定Template.名称
                    usingGCsprade.Cells(irow出力行, 3).Text = 設定Template.設定Type
                    usingGCsprade.Cells(irow出力行, 4).Text = 設定Template.初期値
                    usingGCsprade.Cells(irow出力行, 5).Text = 設定Template.設定値Item
                    usingGCsprade.Cells(irow出力行, 16).Text = 設定Template.DataVersion

                    '設定Template.設定レベル
                    str設定レベル = _vm設定Base.Get設定表示レベル_設定グループ別(設定Template.ToString設定レベル, str設定グループ名)
                    ' Column 6 shows the level resolved for this group, not the raw template
                    ' level.
                    usingGCsprade.Cells(irow出力行, 6).Text = str設定レベル
                    usingGCsprade.Cells(irow出力行, 7).Text = 設定Template.表示プログラム区分

                    '設定Template.表示区分
                    usingGCsprade.Cells(irow出力行, 8).Text = 設定Template.ToString表示区分

                    '設定Template.設定レベル優先順
                    str設定レベル = _vm設定Base.Get設定レベル優先順ToString(str設定グループ名, 設定Template.名称_ID)
                    ' Column 9 holds the priority order as text; the same order drives the loop
                    ' below.
                    usingGCsprade.Cells(irow出力行, 9).Text = str設定レベル

                    ' Visits each level in this setting's priority order, choosing the source
                    ' string and view model for that level, reading its value and tracking which
                    ' value is adopted.
                    For Each 設定レベル優先順 In _vm設定Base.Get設定レベル優先順(str設定グループ名, 設定Template.名称_ID)
                        Select Case 設定レベル優先順
                            Case "設定_システム"
                                ' The system level comes from the environment-settings view model;
                                ' without it the source is empty and the column shows "-".
                                If _Kihon_ViewModel IsNot Nothing AndAlso _Kihon_ViewModel._ViewModel_環境設定 IsNot Nothing Then
                                    str旧設計書データ = _Kihon_ViewModel._ViewModel_環境設定.パラメータセンタ設定
                                Else
                                    str旧設計書データ = ""
                                    str設定レベル = "-"
                                End If

                                ' Loaded only on first use; later rows reuse it even if the source
                                ' string has changed since.
                                If vm_システム Is Nothing Then
                                    vm_システム = New ViewModel_パラメータセンタ設定一覧
                                    vm_システム.Loadパラメータセンタ設定_設定レベル別(str旧設計書データ, "")
                                End If
                                vm_設定 = vm_システム


                            ' The orderer level reads the parameter-center setting stored on the
                            ' design document.
                            Case "設定_発注者"
                                If _Kihon_ViewModel Is Nothing OrElse
                                    _Kihon_ViewModel.T030_設計書インスタンス Is Nothing Then
                                    str旧設計書データ = ""
                                    str設定レベル = "-"
                                Else
                                    str旧設計書データ = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_パラメータセンタ設定
                                End If

                                If vm_発注者 Is Nothing Then
                                    vm_発注者 = New ViewModel_パラメータセンタ設定一覧
                                    vm_発注者.Loadパラメータセンタ設定_設定レベル別(str旧設計書データ, "")
                                End If

                                vm_設定 = vm_発注者

                            Case "設定_積算"

                                ' A block local without an initializer keeps its value across loop
                                ' iterations in VB, so the helper is created only on the first
                                ' pass.
                                Dim objSS_Utility As SkClasses.Common.SkStringMath.SkStringData
                                If objSS_Utility Is Nothing Then objSS_Utility = New SkClasses.Common.SkStringMath.SkStringData

                                ' Any missing link down to the active estimate record gives an
                                ' empty source and "-".
                                If _Kihon_ViewModel Is Nothing OrElse
                                    _Kihon_ViewModel.T030_設計書インスタンス Is Nothing OrElse
                                    _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算 Is Nothing OrElse
                                    _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算 Is Nothing Then
                                    str旧設計書データ = ""
                                    str設定レベル = "-"
                                Else
                                    ' Extracts the "パラメータセンタ設定" parameter from the estimate
                                    ' record's spare field.
                                    str旧設計書データ =
                                        objSS_Utility.PrmGet(_Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_M_予備8, "パラメータセンタ設定")
                                End If

                                If vm_積算 Is Nothing Then
                                    vm_積算 = New ViewModel_パラメータセンタ設定一覧
                                    ' The estimate level uses the plain load method, not the
                                    ' level-specific one used for system and orderer.
                                    vm_積算.Loadパラメータセンタ設定(str旧設計書データ)
                                End If

                                vm_設定 = vm_積算

                            ' Detail-level settings have no source here, so their column always
                            ' shows "-".
                            Case "設定_明細"
                                str旧設計書データ = ""
                                str設定レベル = "-"
                                vm_設定 = Nothing
                            Case Else
                                str旧設計書データ = ""
                                str設定レベル = "-"
                                vm_設定 = Nothing
                        End Select


                        ' A setting is looked up only when the level's source string is non-blank;
                        ' otherwise the column shows "-".
                        If String.IsNullOrWhiteSpace(str旧設計書データ) = False Then

                            If vm_設定 Is Nothing Then
                                str設定レベル = "-"
                            Else
                                Dim string設定レベル = vm_設定.Get設定レベル

                                '施工パッケージ設定から、該当する項目を探す()
                                Dim objSettei = vm_設定.Get各ViewModel施工パッケージ設定(str設定グループ名).Get設定(設定Template.名称_ID)

                                If objSettei Is Nothing Then
                                    '該当する設定がない場合
                                    str設定レベル = "-"

                                Else
                                    str設定レベル = objSettei.設定値
                                    '採用設定値
                                    str設定レベル = 設定Template.GetDataVersionChecked設定値(objSettei.設定値, objSettei.DataVersion)

                                    '最後に採用できた設定値
                                    If String.IsNullOrWhiteSpace(str設定値) Then
                                        '採用された設定値があれば記録する
                                        If 設定Template.設定Type = "ParameterStringBuilder" Then

                                            ' For ParameterStringBuilder a value equal to the
                                            ' non-blank initial value is only remembered as a
                                            ' fallback. Example: system "A" equals initial "A" and
                                            ' orderer gives "B": the fallback becomes "A", then
                                            ' "B" is adopted and replaces it.
                                            If String.IsNullOrWhiteSpace(str設定レベル) = False AndAlso
                                               String.IsNullOrWhiteSpace(設定Template.初期値) = False AndAlso
                                               str設定レベル = 設定Template.初期値 Then
                                                '初期値なので、採用は排除

                                                If String.IsNullOrWhiteSpace(str採用設定値) Then
                                                    ' Only the first initial-equal value is kept as
                                                    ' fallback; later equal ones do not overwrite it.
                                                    str採用設定値 = str設定レベル

                                                End If
                                            Else
                                                '初期値じゃ無いので、採用する
                                                str設定値 = str設定レベル
                                                ' A blank value leaves the adopted value empty, so a
                                                ' later level can still supply one.
                                                If String.IsNullOrWhiteSpace(str設定レベル) = False Then
                                                    str採用設定値 = str設定レベル


                                                End If
                                            End If

                                            ' Records the version of each level reached while
                                            ' nothing is adopted yet, so it ends with the adopting
                                            ' level's version.
                                            str設定値Ver = objSettei.DataVersion
                                        Else
                                            'グループの場合最初が採用される
                                            str設定値 = 設定Template.GetDataVersionChecked設定値(objSettei.設定値, objSettei.DataVersion)
                                            str設定値Ver = objSettei.DataVersion
                                        End If
                                    End If

                                End If
                            End If
                        Else
                            str設定レベル = "-"
                        End If

                        ' Maps the level name to its output column; unknown level names write
                        ' nothing.
                        Select Case 設定レベル優先順
                            Case "設定_システム"
                                i出力位置設定 = 11
                            Case "設定_発注者"
                                i出力位置設定 = 12
                            Case "設定_積算"
                                i出力位置設定 = 13
                            Case "設定_明細"
                                i出力位置設定 = 14
                            Case Else
                                i出力位置設定 = 0
                        End Select

                        If i出力位置設定 > 0 Then
                            ' Each level's result is highlighted so level columns stand out from
                            ' the template columns.
                            usingGCsprade.Cells(irow出力行, i出力位置設定).Text = str設定レベル
                            usingGCsprade.Cells(irow出力行, i出力位置設定).Background = System.Windows.Media.Brushes.LightYellow
                        End If


                    Next

                    '採用設定値
                    If String.IsNullOrWhiteSpace(str採用設定値) = False Then
                        ' Column 10 prefers the value tracked for ParameterStringBuilder; other
                        ' types leave it empty and fall back to the adopted value.
                        usingGCsprade.Cells(irow出力行, 10).Text = str採用設定値
                    Else
                        usingGCsprade.Cells(irow出力行, 10).Text = str設定値
                    End If
                    usingGCsprade.Cells(irow出力行, 10).Background = System.Windows.Media.Brushes.LightPink


                    '設定の説明
                    usingGCsprade.Cells(irow出力行, 15).Text = 設定Template.説明

                    '設定Type別の特殊な内容
                    Select Case 設定Template.設定Type
                        ' Group-type templates turn the row into a heading: column 1 shows the
                        ' classification and spans 14 columns, covering columns 1 to 14 including
                        ' the level cells.
                        Case "group"
                            Dim cell As GrapeCity.Windows.SpreadGrid.Cell
                            cell = usingGCsprade.Cells(irow出力行, 1)
                            cell.Text = 設定Template.分類１
                            cell.ColumnSpan = 14
                            cell.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FF4271B5")
                            cell.Foreground = System.Windows.Media.Brushes.White
                            cell.FontWeight = System.Windows.FontWeights.Bold

                    End Select
                    ' Version of the level that supplied the adopted value, or empty when none
                    ' did.
                    usingGCsprade.Cells(irow出力行, 17).Text = str設定値Ver

                    ' Advanced once per template, group headings included.
                    irow出力行 += 1


                Next

            Next

            Try
                ' Only .xlsx is offered; a missing extension is added before saving.
                dlgSave = New Microsoft.Win32.SaveFileDialog
                dlgSave.Filter = "(*.xlsx)|*.xlsx"
                dlgSave.Title = "書き出しファイルの保存"
                Dim FileName As String
                Dim dialogResult = dlgSave.ShowDialog
                If dialogResult Then
                    '複数選択不可
                    If dlgSave.FileNames.Length > 1 Then
                        ' Throws to the outer handler, which shows the message; nothing is saved.
                        Throw New ArgumentException("設計書ファイルは1つだけ選択してください。")
                    End If
                    FileName = dlgSave.FileName
                Else
                    ' A cancelled dialog exits without saving; the Finally blocks still clear the
                    ' grid.
                    Exit Sub
                End If

                '拡張子が無ければセット
                If String.IsNullOrEmpty(IO.Path.GetExtension(FileName)) Then FileName += ".xlsx"
                ' The grid is unlocked and unprotected before saving.
                usingGCsprade.Locked = False
                usingGCsprade.Protected = False
                usingGCsprade.SaveExcel(FileName, Nothing)
                MessageBox.Show(Me, "パラメータセンタ設定の書き出しが完了しました。")
                Dim IsExisting As Boolean = System.IO.File.Exists(FileName)
            Catch ex As Exception
                ' Rethrown so the outer handler shows the message in one place.
                Throw
            Finally
                dlgSave = Nothing
            End Try

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)

        Finally
            ' Empties the grid and drops the per-level view models so the next export reloads
            ' every level from current data.
            If usingGCsprade IsNot Nothing Then
                usingGCsprade.RowCount = 0
                usingGCsprade.ColumnCount = 0
                usingGCsprade = Nothing
            End If

            vm_システム = Nothing
            vm_積算 = Nothing
            vm_発注者 = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' パラメータデータ書出しコマンドの表示制御
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CanParaOutputCommandExecute(ByVal sender As Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)

        ' Only maintainer (Syanai) mode enables the export; a missing global-variable object
        ' disables it.
        If Me.Global_Variable IsNot Nothing AndAlso Me.Global_Variable.Program_Mode = H2Classes.Model.Global_Variable.Program_Mode_enum.Syanai Then
            '保守者モード

            e.CanExecute = True
        Else
            e.CanExecute = False
        End If

    End Sub

    ''' <summary>
    ''' Ctrl+F12 starts the export in maintainer mode; Modifiers must equal Control exactly, so
    ''' Ctrl+Shift+F12 does not match.
    ''' </summary>
    Private Sub Kihon_View_PreviewKeyUp(sender As Object, e As KeyEventArgs)
        Try
            If Me.Global_Variable IsNot Nothing AndAlso
               Me.Global_Variable.Program_Mode = H2Classes.Model.Global_Variable.Program_Mode_enum.Syanai AndAlso
                   e.Key = Key.F12 AndAlso
                   e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
                '保守者モード

                'パラメータデータ書出しコマンドの呼び出し

                If _cmndParaOutputCommand IsNot Nothing Then
                    ' Runs the shared routed command with this window as target, so its bound
                    ' handlers and enable check apply; nothing happens while the command is unset.
                    _cmndParaOutputCommand.Execute(Nothing, Me)
                End If
            End If
        Catch ex As Exception
            ' Errors from the key handler are shown in a message box instead of propagating.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
