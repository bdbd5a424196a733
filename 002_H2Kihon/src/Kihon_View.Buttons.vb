' Handles the Kihon_View window's button, ribbon, expander and mouse events, and most of the work
' is reshaping the layout and restyling controls. Grid row and column sizes are changed to switch
' or collapse panels, and the window is resized and re-centred. The Content strings of some
' buttons act as toggle state, so each click reads the current caption to decide which way to
' switch. Two summary spread grids are tied to TabControl_Kihon: clicking a column pair selects a
' tab, and hovering lights that pair in both grids. TabControl_Kihon_Selected_Background_Change
' restores the tab-based shading before any hover highlight is applied. Other handlers open modal
' dialogs against _Kihon_ViewModel's current design document and write the results back to it.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Input
Imports H2.Innsatu
Imports H2.ViewModel
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Microsoft.Web.WebView2.Wpf
Imports SkClasses
Imports SkClasses.Common
Partial Public Class Kihon_View
    Inherits Window

    ''' <summary>
    ''' Row 1 of Grid_工事情報 takes all remaining space and row 3 drops to zero height. The item-list
    ''' handler below does the opposite, so after either click only one of the two rows shows.
    ''' </summary>
    Private Sub Button_印刷プレビュー入力_Click(sender As Object, e As RoutedEventArgs)
        Grid_工事情報.RowDefinitions(3).Height = New GridLength(0)
        Grid_工事情報.RowDefinitions(1).Height = New GridLength(1, GridUnitType.Star)

        'プログラム区分別色設定
        If Global_Variable IsNot Nothing AndAlso Global_Variable.Isプログラム区分別色設定有り Then
            ' For Program_Kubu 17 or 19 the themed branch is skipped and the fixed blue and white
            ' colours below apply. The item-list handler skips the same values.
            If Global_Variable.Program_Kubu = 17 OrElse Global_Variable.Program_Kubu = 19 Then

            Else
                ' If a key is missing, TryFindResource returns Nothing and the button gets a null
                ' brush in place of a themed one.
                Dim LabelForegroundSolidBorderBrush As System.Windows.Media.SolidColorBrush = TryFindResource("LabelForegroundSolidBorderBrush")
                Dim CustomTabItemSelectedBackground As System.Windows.Media.SolidColorBrush = TryFindResource("CustomTabItemSelectedBackground")
                Dim CustomTabItemUnSelectedBackground As System.Windows.Media.SolidColorBrush = TryFindResource("CustomTabItemUnSelectedBackground")
                ' In the themed branch the item-list button gets the selected-tab background and
                ' the preview button gets the unselected one; the item-list handler swaps these
                ' two.
                Me.Button_項目一覧入力.Foreground = LabelForegroundSolidBorderBrush
                Me.Button_項目一覧入力.Background = CustomTabItemSelectedBackground
                Me.Button_印刷プレビュー入力.Foreground = New System.Windows.Media.SolidColorBrush(Colors.Black)
                Me.Button_印刷プレビュー入力.Background = CustomTabItemUnSelectedBackground
                ' Leaving here keeps the fixed brushes below from overwriting the themed ones.
                ' Only a themed, non-17/19 program kind skips the fallback.
                Exit Sub
            End If
        End If

        ' This fallback runs when Global_Variable is Nothing, when no per-program colour setting
        ' exists, or when Program_Kubu is 17 or 19. BrushConverter turns the hex string into a
        ' brush.
        Me.Button_項目一覧入力.Foreground = New System.Windows.Media.SolidColorBrush(Colors.White)
        Me.Button_項目一覧入力.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FF4271B5")
        Me.Button_印刷プレビュー入力.Foreground = New System.Windows.Media.SolidColorBrush(Colors.Black)
        Me.Button_印刷プレビュー入力.Background = New System.Windows.Media.SolidColorBrush(Colors.White)
    End Sub

    ''' <summary>
    ''' Mirror of the preview handler: row 1 collapses and row 3 fills the space, and the button
    ''' colours are swapped.
    ''' </summary>
    Private Sub Button_項目一覧入力_Click(sender As Object, e As RoutedEventArgs)
        Grid_工事情報.RowDefinitions(1).Height = New GridLength(0)
        Grid_工事情報.RowDefinitions(3).Height = New GridLength(1, GridUnitType.Star)

        'プログラム区分別色設定
        If Global_Variable IsNot Nothing AndAlso Global_Variable.Isプログラム区分別色設定有り Then
            If Global_Variable.Program_Kubu = 17 OrElse Global_Variable.Program_Kubu = 19 Then

            Else
                Dim LabelForegroundSolidBorderBrush As System.Windows.Media.SolidColorBrush = TryFindResource("LabelForegroundSolidBorderBrush")
                Dim CustomTabItemSelectedBackground As System.Windows.Media.SolidColorBrush = TryFindResource("CustomTabItemSelectedBackground")
                Dim CustomTabItemUnSelectedBackground As System.Windows.Media.SolidColorBrush = TryFindResource("CustomTabItemUnSelectedBackground")
                Me.Button_項目一覧入力.Foreground = LabelForegroundSolidBorderBrush
                ' The item-list button now gets the unselected background and the preview button
                ' the selected one. Both foregrounds come from the same resource brush.
                Me.Button_項目一覧入力.Background = CustomTabItemUnSelectedBackground
                Me.Button_印刷プレビュー入力.Foreground = LabelForegroundSolidBorderBrush
                Me.Button_印刷プレビュー入力.Background = CustomTabItemSelectedBackground
                Exit Sub
            End If
        End If

        Me.Button_項目一覧入力.Foreground = New System.Windows.Media.SolidColorBrush(Colors.Black)
        Me.Button_項目一覧入力.Background = New System.Windows.Media.SolidColorBrush(Colors.White)
        Me.Button_印刷プレビュー入力.Foreground = New System.Windows.Media.SolidColorBrush(Colors.White)
        Me.Button_印刷プレビュー入力.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FF4271B5")
    End Sub

    ''' <summary>
    ''' The button's Content is the panel state. "×" means the detail area is open, so a click
    ''' narrows the window to 630 and gives column 0 all the width while column 2 collapses. The
    ''' button then moves into column 0 as a 60×60 labelled button. Any other Content widens the
    ''' window back to 900, fixes column 0 at 360 and restores the small close mark in column 2.
    ''' Setting Content anywhere else changes which branch the next click takes.
    ''' </summary>
    Private Sub Button_Grid_単価詳細設定閉じる_Click(sender As Object, e As RoutedEventArgs)
        If Button_Grid_単価詳細設定閉じる.Content = "×" Then
            '拡大セット
            Me.Width = 630
            ' Centring must follow the width change because CenterWindowOnScreen reads Me.Width.
            ' For example, on a 1920-wide primary screen, a 630-wide window gets Left = 960 − 315
            ' = 645.
            Me.CenterWindowOnScreen()

            Grid_総括情報.ColumnDefinitions(0).Width = New GridLength(1.0, GridUnitType.Star)
            Grid_総括情報.ColumnDefinitions(2).Width = New GridLength(0.0)
            Grid.SetColumn(Button_Grid_単価詳細設定閉じる, 0)
            Button_Grid_単価詳細設定閉じる.Content = "単価" & vbCrLf & "詳細"
            Button_Grid_単価詳細設定閉じる.FontSize = 15
            Button_Grid_単価詳細設定閉じる.Width = 60
            Button_Grid_単価詳細設定閉じる.Height = 60
            Button_Grid_単価詳細設定閉じる.Margin = New Thickness(0, 0, 0, 0)
            Button_Grid_単価詳細設定閉じる.Background = New System.Windows.Media.SolidColorBrush(Colors.Snow)
            Button_Grid_単価詳細設定閉じる.BorderThickness = New Thickness(1)

            ' The image follows the button into column 0 and is right-aligned there, so it is not
            ' left in the collapsed column 2.
            Image_単価詳細設定.HorizontalAlignment = HorizontalAlignment.Right
            Image_単価詳細設定.Margin = New Thickness(0, 2, 125, 0)
            Grid.SetColumn(Image_単価詳細設定, 0)
        Else
            'サイズ戻し
            Me.Width = 900
            Me.CenterWindowOnScreen()

            ' Column 0 returns to a fixed 360 units while column 2 takes the rest of the 900-wide
            ' window.
            Grid_総括情報.ColumnDefinitions(0).Width = New GridLength(360)
            Grid_総括情報.ColumnDefinitions(2).Width = New GridLength(1.0, GridUnitType.Star)
            Grid.SetColumn(Button_Grid_単価詳細設定閉じる, 2)
            Button_Grid_単価詳細設定閉じる.Content = "×"
            Button_Grid_単価詳細設定閉じる.FontSize = 18
            Button_Grid_単価詳細設定閉じる.FontWeight = FontWeights.Bold
            Button_Grid_単価詳細設定閉じる.Width = 30
            Button_Grid_単価詳細設定閉じる.Height = 26
            Button_Grid_単価詳細設定閉じる.Margin = New Thickness(0, -4, 12, 0)
            Button_Grid_単価詳細設定閉じる.Background = New System.Windows.Media.SolidColorBrush(Colors.Transparent)
            Button_Grid_単価詳細設定閉じる.BorderThickness = New Thickness(0)

            ' The image moves back to column 2 together with the button, left-aligned beside it.
            Grid.SetColumn(Image_単価詳細設定, 2)

            Image_単価詳細設定.HorizontalAlignment = HorizontalAlignment.Left
            Image_単価詳細設定.Margin = New Thickness(5, 2, 0, 0)
        End If
    End Sub

    Private Sub Image_単価地区_MouseUp(sender As Object, e As MouseButtonEventArgs)

    End Sub

    ''' <summary>
    ''' Shows the explanation browser and its close button and collapses row 6 of the left summary
    ''' grid. The close handler below reverses both steps and returns row 6 to 20 units.
    ''' </summary>
    Private Sub Button_発注者の説明_Click(sender As Object, e As RoutedEventArgs) Handles Button_発注者の説明.Click
        Me.Button_発注者の説明閉じる.Visibility = Visibility.Visible
        Me.WebBrowser_説明.Visibility = Visibility.Visible

        Me.Grid_総括情報_左.RowDefinitions(6).Height = New GridLength(0)
    End Sub

    Private Sub Button_発注者の説明閉じる_Click(sender As Object, e As RoutedEventArgs) Handles Button_発注者の説明閉じる.Click
        Me.Button_発注者の説明閉じる.Visibility = Visibility.Collapsed
        Me.WebBrowser_説明.Visibility = Visibility.Collapsed

        Me.Grid_総括情報_左.RowDefinitions(6).Height = New GridLength(20)
    End Sub

    Private Sub Button_設定内容表示_閉じる_Click(sender As Object, e As RoutedEventArgs) Handles Button_設定内容表示_閉じる.Click
        ' Shrinks the settings-display area to a 15-unit strip in row 1 and hides row 2
        ' completely.
        Me.Grid_root.RowDefinitions(1).Height = New GridLength(15)
        Me.Grid_root.RowDefinitions(2).Height = New GridLength(0)
    End Sub

    ''' <summary>
    ''' Both summary grids share this handler, and sender picks which grid's active column is read.
    ''' Columns 0–1 select tab index 1, columns 2–3 select tab index 3, and any other column leaves
    ''' the selection as it is.
    ''' </summary>
    Private Sub GCSpreadGrid_設定内容表示_MouseUp(sender As Object, e As MouseButtonEventArgs)
        If sender Is GCSpreadGrid_設定内容表示2 Then
            Select Case GCSpreadGrid_設定内容表示2.ActiveColumnIndex
                Case 0, 1
                    TabControl_Kihon.SelectedIndex = 1
                Case 2, 3
                    TabControl_Kihon.SelectedIndex = 3
                Case Else
            End Select
        Else
            Select Case GCSpreadGrid_設定内容表示.ActiveColumnIndex
                Case 0, 1
                    TabControl_Kihon.SelectedIndex = 1
                Case 2, 3
                    TabControl_Kihon.SelectedIndex = 3
                Case Else
            End Select
        End If
    End Sub

    ''' <summary> ウィンドウを画面の中央の配置する </summary>
    Private Sub CenterWindowOnScreen()
        ' SystemParameters reports the primary screen in device-independent units, so the window
        ' is always centred on the primary monitor whatever screen it was on. Each offset is half
        ' the screen size minus half the window size.
        Dim screenWidth As Double = System.Windows.SystemParameters.PrimaryScreenWidth
        Dim screenHeight As Double = System.Windows.SystemParameters.PrimaryScreenHeight
        Dim windowWidth As Double = Me.Width
        Dim windowHeight As Double = Me.Height
        Me.Left = screenWidth / 2 - windowWidth / 2
        Me.Top = screenHeight / 2 - windowHeight / 2
    End Sub

    Private Sub Expander_単価詳細設定_Expanded(sender As Object, e As RoutedEventArgs)
        ' Expanded can fire while the window is still loading; the IsLoaded check keeps the filter
        ' button hidden in that case.
        If Me.IsLoaded Then
            Me.Button_地区で絞る.Visibility = Visibility.Visible
        End If

        Expander_単価詳細設定.VerticalAlignment = VerticalAlignment.Stretch
        ' A Height of NaN means Auto in WPF, so together with Stretch the expander fills its cell
        ' and no longer keeps a fixed height.
        Expander_単価詳細設定.Height = Double.NaN
    End Sub

    Private Sub Expander_単価詳細設定_Collapsed(sender As Object, e As RoutedEventArgs)
        ' Setting IsExpanded back to True undoes any collapse at once. That raises Expanded again,
        ' which reapplies the stretch layout above.
        Expander_単価詳細設定.IsExpanded = True
    End Sub

    Private Sub GCSpreadGrid_設定内容表示_MouseMove(sender As Object, e As MouseEventArgs)
        ' The hit test runs against the first grid, using the mouse position relative to it. The
        ' column index it finds is then applied to both grids.
        Dim test As HitTestInfo = Me.GCSpreadGrid_設定内容表示.HitTest(e.GetPosition(Me.GCSpreadGrid_設定内容表示))
        If TypeOf test Is CellHitTestInfo Then
            Dim CHTI As CellHitTestInfo = TryCast(test, CellHitTestInfo)
            ' Only cells and column headers react; row headers, corners and empty areas leave the
            ' shading as it is.
            If CHTI.Area = SpreadArea.Cells OrElse CHTI.Area = SpreadArea.ColumnHeader Then
                ' The tab-based shading is restored first so that only the hovered pair ends up
                ' highlighted. Without this, a pair lit by an earlier move would stay lit when the
                ' mouse moves to the other pair.
                Me.TabControl_Kihon_Selected_Background_Change()

                ' The pairs 0–1 and 2–3 are the same ones the MouseUp handler maps to tab indexes
                ' 1 and 3, so the highlight shows which tab a click will open.
                Select Case CHTI.ColumnIndex
                    Case 0, 1
                        Me.GCSpreadGrid_設定内容表示.Columns(0).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        Me.GCSpreadGrid_設定内容表示.Columns(1).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        With Me.GCSpreadGrid_設定内容表示2
                            .Columns(0).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                            .Columns(1).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        End With
                    Case 2, 3
                        Me.GCSpreadGrid_設定内容表示.Columns(2).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        Me.GCSpreadGrid_設定内容表示.Columns(3).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        With Me.GCSpreadGrid_設定内容表示2
                            .Columns(2).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                            .Columns(3).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFE2F7FF")
                        End With
                    Case Else
                End Select
            End If
        End If
    End Sub

    Private Sub GCSpreadGrid_設定内容表示_MouseLeave(sender As Object, e As MouseEventArgs)
        ' Leaving the grid drops the hover highlight by reapplying the tab-based shading.
        Me.TabControl_Kihon_Selected_Background_Change()
    End Sub

    ''' <summary>
    ''' Requires a selected tab, because Name is read late-bound from SelectedItem. For
    ''' TabItem_SoukatuJyouhou, columns 0–1 are cleared and 2–3 get the translucent brush; for
    ''' TabItem_KoujiJyouhou it is the other way round. For any other tab nothing matches, and the
    ''' column backgrounds keep whatever they had, hover colour included.
    ''' </summary>
    Private Sub TabControl_Kihon_Selected_Background_Change()
        Dim getName = Me.TabControl_Kihon.SelectedItem.Name
        Select Case getName
            Case Me.TabItem_SoukatuJyouhou.Name
                Me.GCSpreadGrid_設定内容表示.Columns(0).Background = Nothing
                Me.GCSpreadGrid_設定内容表示.Columns(1).Background = Nothing
                Me.GCSpreadGrid_設定内容表示.Columns(2).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                Me.GCSpreadGrid_設定内容表示.Columns(3).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                With Me.GCSpreadGrid_設定内容表示2
                    .Columns(0).Background = Nothing
                    .Columns(1).Background = Nothing
                    .Columns(2).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                    .Columns(3).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                End With
            Case Me.TabItem_KoujiJyouhou.Name
                Me.GCSpreadGrid_設定内容表示.Columns(0).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                Me.GCSpreadGrid_設定内容表示.Columns(1).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                Me.GCSpreadGrid_設定内容表示.Columns(2).Background = Nothing
                Me.GCSpreadGrid_設定内容表示.Columns(3).Background = Nothing
                With Me.GCSpreadGrid_設定内容表示2
                    .Columns(0).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                    .Columns(1).Background = New System.Windows.Media.BrushConverter().ConvertFromString("#34D0DAE8")
                    .Columns(2).Background = Nothing
                    .Columns(3).Background = Nothing
                End With
        End Select
    End Sub

    Private Sub Button_発注者設定に戻す_Click(sender As Object, e As RoutedEventArgs)
        ' No is the default button. On Yes the detail settings are rebuilt outside a 積算 switch,
        ' and then both manual-update flags are cleared, on the active T031 record and on the
        ' detail-settings view model.
        If MessageBox.Show(Me, "単価詳細を、発注者の設定に戻します。" & vbCrLf & "よろしいですか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
            単価詳細設定の更新(積算切り替え中:=False)
            _Kihon_ViewModel.T030_設計書インスタンス.childViewModel_T031_設計書_積算.activeT031_設計書_積算.T031_M900_単価詳細設定_手動更新 = False
            _Kihon_ViewModel._Kihon_ViewModel_単価詳細設定._bln手動更新 = False
        End If
    End Sub

    Private Sub RibbonButton_表示設定_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The dialog starts from the document's current comma-separated display-setting string
            ' and a code list taken from the orderer combo box entries.
            Dim win表示設定 As New Master.Master_View_表示設定

            win表示設定.ViewModel.設定文字列 = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定

            For Each kenin As Row_Select_Base In Select_View_ComboBox_Haccyuusya.lstMeisai
                Dim kencode As Integer
                ' The code is taken from the second and third characters of each ID, and only IDs
                ' longer than 3 characters that parse as an integer count. For example, "A0512"
                ' gives Substring(1,2) = "05", which is 5. The Contains check skips codes already
                ' added.
                If kenin.ID.Length > 3 AndAlso Integer.TryParse(kenin.ID.Substring(1, 2), kencode) Then
                    If win表示設定.ViewModel.lst県コード.Contains(kencode) = False Then
                        win表示設定.ViewModel.lst県コード.Add(kencode)
                    End If
                End If
            Next

            win表示設定.ShowDialog()

            ' DialogResult is a nullable Boolean, and a Nothing result counts as False here, so
            ' closing without a result changes nothing.
            If win表示設定.DialogResult Then
                Dim 元設定 As String() = _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定.Split(",")
                Dim 新設定 As String() = win表示設定.ViewModel.設定文字列.Split(",")

                ' Except compares the two lists as distinct sets in both directions, so reordering
                ' or repeating entries is not a change. For example, "A,B" against "B,A,A" gives
                ' two empty differences, and neither the string nor the manual flag is touched.
                Dim 元設定にしか無い設定 As IEnumerable(Of String) = 元設定.Except(新設定)
                Dim 新設定にしか無い設定 As IEnumerable(Of String) = 新設定.Except(元設定)

                If 元設定にしか無い設定.Count > 0 Or 新設定にしか無い設定.Count > 0 Then
                    'どちらかの設定にしかない「設定」がある場合
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定 = win表示設定.ViewModel.設定文字列
                    _Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_表示設定_手動更新 = True
                End If

                ' The package-standard text box is refreshed after every accepted dialog, even
                ' when the settings did not change. It is empty when no 歩掛年月日 is selected.
                If _Kihon_ViewModel.Selected_歩掛年月日 Is Nothing Then
                    Me.TextBox_施工パッケージ設定.Text = ""
                Else
                    Me.TextBox_施工パッケージ設定.Text = _Kihon_ViewModel.get施工パッケージ基準名(_Kihon_ViewModel.Selected_歩掛年月日.歩掛年月日)
                End If

            End If
        Catch ex As Exception
            ' Any exception is written as a warning with event ID 1 to both the event log and the
            ' file log and then swallowed, so the user sees no error.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#Region "複数設計書データ編集のためのTabItem"

    Private Sub RibbonButton_複数設計書_Click(sender As Object, e As RoutedEventArgs)
        ' Shows the multi-document tab and selects it.
        Me.updateTabItem_複数設計書(True)
    End Sub

    Private Sub updateTabItem_複数設計書(isSelect As Boolean)
        ' Visibility and the "④" caption are set whatever isSelect is, and ButtonCyokko_更新 runs
        ' after the caption is set. isSelect only decides whether the tab becomes selected.
        Me.TabItem_複数設計書.Visibility = Visibility.Visible
        Me.ButtonCyokko.Content = "④"
        ButtonCyokko_更新()
        Me.TabItem_複数設計書.IsSelected = isSelect
    End Sub
#End Region

    Private Sub RibbonButton_暗証番号_Click(sender As Object, e As RoutedEventArgs)


        ' The PIN dialog is opened modally on the current design document instance, and its result
        ' is not read here.
        Dim win As New Kihon_View_暗証番号(_Kihon_ViewModel.T030_設計書インスタンス)

        win.ShowDialog()


    End Sub

    ''' <summary>
    ''' Marks one of the four 積算 entries as current. It gets bold text, a black foreground and a
    ''' 2-unit black border, while the others get normal weight, dark gray text and a 1-unit gray
    ''' border. For IDs 1–3 the tab control background copies that button's background, and for 0 it
    ''' is white. An ID outside 0–3 matches no case and changes nothing.
    ''' </summary>
    Private Function update積算表現_背景色(積算ID As Integer) As Boolean
        Dim result As Boolean

        ' The brushes are created once per call and shared by every control styled in that call.
        Dim foreGroundBlack As System.Windows.Media.SolidColorBrush = New System.Windows.Media.SolidColorBrush(Colors.Black)
        Dim foreGroundGray As System.Windows.Media.SolidColorBrush = New System.Windows.Media.SolidColorBrush(Colors.DarkGray)
        Dim borderBrushGray As Brush = New System.Windows.Media.BrushConverter().ConvertFromString("#FF707070")

        Select Case 積算ID
            Case 0
                '背景色
                TabControl_Kihon.Background = New System.Windows.Media.SolidColorBrush(Colors.White)

                '文字列太字指定
                TextBlock_積算0.FontWeight = FontWeights.Bold
                TextBlock_積算1.FontWeight = FontWeights.Normal
                TextBlock_積算2.FontWeight = FontWeights.Normal
                TextBlock_積算3.FontWeight = FontWeights.Normal

                '文字色
                TextBlock_積算0.Foreground = foreGroundBlack
                TextBlock_積算1.Foreground = foreGroundGray
                TextBlock_積算2.Foreground = foreGroundGray
                TextBlock_積算3.Foreground = foreGroundGray

                'ボダー太さ
                Button_積算0.BorderThickness = New Thickness(2)
                Button_積算1.BorderThickness = New Thickness(1)
                Button_積算2.BorderThickness = New Thickness(1)
                Button_積算3.BorderThickness = New Thickness(1)

                'ボダー色
                Button_積算0.BorderBrush = foreGroundBlack
                Button_積算1.BorderBrush = borderBrushGray
                Button_積算2.BorderBrush = borderBrushGray
                Button_積算3.BorderBrush = borderBrushGray

            Case 1
                '背景色
                TabControl_Kihon.Background = Button_積算1.Background

                '文字列太字指定
                TextBlock_積算0.FontWeight = FontWeights.Normal
                TextBlock_積算1.FontWeight = FontWeights.Bold
                TextBlock_積算2.FontWeight = FontWeights.Normal
                TextBlock_積算3.FontWeight = FontWeights.Normal

                '文字色
                TextBlock_積算0.Foreground = foreGroundGray
                TextBlock_積算1.Foreground = foreGroundBlack
                TextBlock_積算2.Foreground = foreGroundGray
                TextBlock_積算3.Foreground = foreGroundGray

                'ボダー太さ
                Button_積算0.BorderThickness = New Thickness(1)
                Button_積算1.BorderThickness = New Thickness(2)
                Button_積算2.BorderThickness = New Thickness(1)
                Button_積算3.BorderThickness = New Thickness(1)

                'ボダー色
                Button_積算0.BorderBrush = borderBrushGray
                Button_積算1.BorderBrush = foreGroundBlack
                Button_積算2.BorderBrush = borderBrushGray
                Button_積算3.BorderBrush = borderBrushGray

            Case 2
                '背景色
                TabControl_Kihon.Background = Button_積算2.Background

                '文字列太字指定
                TextBlock_積算0.FontWeight = FontWeights.Normal
                TextBlock_積算1.FontWeight = FontWeights.Normal
                TextBlock_積算2.FontWeight = FontWeights.Bold
                TextBlock_積算3.FontWeight = FontWeights.Normal

                '文字色
                TextBlock_積算0.Foreground = foreGroundGray
                TextBlock_積算1.Foreground = foreGroundGray
                TextBlock_積算2.Foreground = foreGroundBlack
                TextBlock_積算3.Foreground = foreGroundGray

                'ボダー太さ
                Button_積算0.BorderThickness = New Thickness(1)
                Button_積算1.BorderThickness = New Thickness(1)
                Button_積算2.BorderThickness = New Thickness(2)
                Button_積算3.BorderThickness = New Thickness(1)

                'ボダー色
                Button_積算0.BorderBrush = borderBrushGray
                Button_積算1.BorderBrush = borderBrushGray
                Button_積算2.BorderBrush = foreGroundBlack
                Button_積算3.BorderBrush = borderBrushGray

            Case 3
                '背景色
                TabControl_Kihon.Background = Button_積算3.Background

                '文字列太字指定
                TextBlock_積算0.FontWeight = FontWeights.Normal
                TextBlock_積算1.FontWeight = FontWeights.Normal
                TextBlock_積算2.FontWeight = FontWeights.Normal
                TextBlock_積算3.FontWeight = FontWeights.Bold

                '文字色
                TextBlock_積算0.Foreground = foreGroundGray
                TextBlock_積算1.Foreground = foreGroundGray
                TextBlock_積算2.Foreground = foreGroundGray
                TextBlock_積算3.Foreground = foreGroundBlack

                'ボダー太さ
                Button_積算0.BorderThickness = New Thickness(1)
                Button_積算1.BorderThickness = New Thickness(1)
                Button_積算2.BorderThickness = New Thickness(1)
                Button_積算3.BorderThickness = New Thickness(2)

                'ボダー色
                Button_積算0.BorderBrush = borderBrushGray
                Button_積算1.BorderBrush = borderBrushGray
                Button_積算2.BorderBrush = borderBrushGray
                Button_積算3.BorderBrush = foreGroundBlack
        End Select

        Return result
    End Function

    Private Sub RibbonToggleButton_RibbonMini_Checked(sender As Object, e As RoutedEventArgs)

        Dim rm As New ResourceManager

        ' The state is read from IsChecked, so the same code serves both minimizing and restoring.
        ' The icon and tooltip then describe what the next click will do: when minimized, the
        ' tooltip offers to expand the ribbon.
        If RibbonToggleButton_RibbonMini.IsChecked = True Then
            Ribbon.IsMinimized = True

            Me.RibbonToggleButton_RibbonMini.SmallImageSource = rm.CreateBitmapSource("Ribbon_Saisyoka_16px_2")

            Me.RibbonToggleButton_RibbonMini.ToolTipTitle = "リボンの展開"
            Me.RibbonToggleButton_RibbonMini.ToolTipDescription = "コマンドをクリックした後も常に展開した状態になるようにリボンを表示します。"
        Else
            Ribbon.IsMinimized = False

            Me.RibbonToggleButton_RibbonMini.SmallImageSource = rm.CreateBitmapSource("Ribbon_Saisyoka_16px_1")

            Me.RibbonToggleButton_RibbonMini.ToolTipTitle = "リボンの最小化"
            Me.RibbonToggleButton_RibbonMini.ToolTipDescription = "リボンにタブ名のみを表示します。"
        End If
    End Sub

    Private Sub Image_CyouhyouPattern_MouseUp(sender As Object, e As MouseButtonEventArgs)
        ' Nothing happens when no orderer master is selected or its report pattern ID is null or
        ' empty.
        If _Kihon_ViewModel.Selected_発注者マスター IsNot Nothing Then
            If String.IsNullOrEmpty(CType(_Kihon_ViewModel.Selected_発注者マスター.get帳票パターン(), Row_Select_Base).ID) Then
                Exit Sub
            End If
            Dim strHaccyuusyaName As String = ""
            ' The confirmation shows the pattern's "パターン名" from _dic帳票 when the ID is a key there,
            ' and the raw ID otherwise.
            If _Kihon_ViewModel._dic帳票.ContainsKey(CType(_Kihon_ViewModel.Selected_発注者マスター.get帳票パターン(), Row_Select_Base).ID) Then
                strHaccyuusyaName = _Kihon_ViewModel._dic帳票(CType(_Kihon_ViewModel.Selected_発注者マスター.get帳票パターン(), Row_Select_Base).ID)("パターン名")
            Else
                strHaccyuusyaName = CType(_Kihon_ViewModel.Selected_発注者マスター.get帳票パターン(), Row_Select_Base).ID
            End If
            If MessageBox.Show(Me, "帳票パターンを、発注者に設定されている" & vbCrLf & "「" & strHaccyuusyaName & "」へ戻します。" & vbCrLf & vbCrLf & "よろしいですか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then

                ' On Yes the combo box returns to the orderer's own pattern and the reset icon is
                ' hidden again.
                Me.Select_View_ComboBox_CyouhyouPattern.SelectedItem = CType(_Kihon_ViewModel.Selected_発注者マスター.get帳票パターン(), Row_Select_Base)
                Me.Image_CyouhyouPattern.Visibility = Visibility.Collapsed
            End If
        End If


    End Sub
    ''' <summary>
    ''' ウィンドウが有効になったとき、
    ''' Topmostを解除する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Kihon_View_GotFocus(sender As Object, e As RoutedEventArgs)

        ' Topmost is cleared at the first focus, so a window shown topmost stays in front only
        ' until it is focused.
        If Topmost Then
            Topmost = False
        End If
    End Sub

    Private Sub Button_地区で絞る_Click(sender As Object, e As RoutedEventArgs)
        ' The caption is the filter state, and "解除" means the list is currently narrowed by area.
        ' A click while filtered sets "絞る" and a white background; otherwise it sets "解除" and
        ' NavajoWhite. The hint names the area field as ②－4 or ①－4, depending on IsLayout_IH.
        If Button_地区で絞る.Content = "解除" Then
            Button_地区で絞る.Content = "絞る"
            If IsLayout_IH() Then
                TextBlock_単価リスト絞る.Text = "選択されている②－4単価地区で、単価のリストを絞り込みます"
            Else
                TextBlock_単価リスト絞る.Text = "選択されている①－4単価地区で、単価のリストを絞り込みます"
            End If
            Button_地区で絞る.Background = New System.Windows.Media.SolidColorBrush(Colors.White)
        Else
            Button_地区で絞る.Content = "解除"
            If IsLayout_IH() Then
                TextBlock_単価リスト絞る.Text = "②－4単価地区による、単価リストの絞り込みを解除します"
            Else
                TextBlock_単価リスト絞る.Text = "①－4単価地区による、単価リストの絞り込みを解除します"
            End If
            Button_地区で絞る.Background = New System.Windows.Media.SolidColorBrush(Colors.NavajoWhite)
        End If

        ' The unit-price grid is rebuilt in both branches, after the caption has already been
        ' updated to the new state.
        ExGcSpreadGrid_TankaSyusaiSettei_SetItemsSource()
    End Sub

    Private Sub RibbonButton_設計書読込_Click(sender As Object, e As RoutedEventArgs)
        ' Runs the design-document load with False as its argument; the settings button below
        ' opens the load configuration instead.
        KihonJohoYomikomi(False)
    End Sub

    Private Sub RibbonButton_設計書読込設定_Click(sender As Object, e As RoutedEventArgs)
        KihonJohoYomikomiSettei()
    End Sub

    ''' <summary>
    ''' Plain wrapper over _bln自動積算権限 with no checks; 自動読込権限 below wraps _自動読込権限 the same way.
    ''' </summary>
    Public Property 自動積算権限 As Boolean
        Get
            Return _bln自動積算権限
        End Get
        Set(value As Boolean)
            _bln自動積算権限 = value
        End Set
    End Property

    Public Property 自動読込権限 As Boolean
        Get
            Return _自動読込権限
        End Get
        Set(value As Boolean)
            _自動読込権限 = value
        End Set
    End Property

End Class
