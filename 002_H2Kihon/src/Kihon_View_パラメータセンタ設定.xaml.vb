' Shows a tabbed settings dialog. It loads a parameter string into a ViewModel_パラメータセンタ設定一覧, gives
' each settings group its own embedded sub-view, and hides tabs that have nothing to show for the
' current Program_Mode and Program_Kubu. The constructor the caller picks decides which loader
' runs; each loading path stores the input in _strPrm, binds every wired sub-view to its group
' ViewModel and then sets tab visibility. On close, the Closing handler re-serializes the
' ViewModel and compares it with _strPrm and the load-time snapshot, so the OK and Cancel flags
' must be set before Close is called. Two routed commands are bound per window: a keyword search
' that jumps to the matching tab and row, and a Ctrl+F12 export of every settings template to an
' Excel file.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports Microsoft.Win32
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports System.ComponentModel

Public Class Kihon_View_パラメータセンタ設定
    ''' <summary>
    ''' The OK and Cancel handlers set these just before calling Close. The Closing handler reads
    ''' them to choose between adopting changed values silently, skipping the comparison, or asking
    ''' the user. It clears both in its Finally block, so a later close from the title bar starts
    ''' with neither set.
    ''' </summary>
    Private _OkClose As Boolean
    Private _CancelClose As Boolean

    ''' <summary>
    ''' Holds the parameter string passed in and, after an accepted close, the re-serialized
    ''' settings. It is exposed as パラメータセンタ設定値. Closing compares the current values against it to
    ''' decide whether anything changed.
    ''' </summary>
    Private _strPrm As String
    Private _Global_Variable As Global_Variable
    ''' <summary>
    ''' A snapshot of the ViewModel's serialized values taken right after loading. When _strPrm is
    ''' not empty, Closing treats a current string equal to it as unchanged.
    ''' Initializeパラメータセンタ設定_設計書 never sets it, so on that path it stays Nothing and can only match
    ''' a Nothing result.
    ''' </summary>
    Private _strPrmInitial As String

    Private _strType_設定 As String

    ''' <summary>
    ''' The per-window search command. It is created on first binding and attached both to
    ''' Button_Kensaku and to this window's CommandBindings, so the button and Enter in the search
    ''' box both reach KensakuCommandExecute through the same binding.
    ''' </summary>
    Private _commandKensaku As RoutedCommand
    ''' <summary>
    ''' Shared by all instances: it is created once and reused, while each window adds its own
    ''' CommandBinding for it. Execute(Nothing, Me) from a given window therefore routes to that
    ''' window's handlers.
    ''' </summary>
    Private Shared _cmndParaOutputCommand As RoutedCommand
    ''' <summary>
    ''' A separate ViewModel used only by the export, loaded with every level's templates. It is
    ''' created lazily on the first export and reloaded on each one, so the export never alters the
    ''' DataContext bound to the tabs.
    ''' </summary>
    Private _vm設定Base As ViewModel_パラメータセンタ設定一覧

    ''' <summary>
    ''' Marks the close as an OK, so Closing adopts changed values without asking.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        _OkClose = True

        Close()
    End Sub

    ''' <summary>
    ''' Marks the close as a cancel, so Closing leaves _strPrm as it was and sets no DialogResult.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        _CancelClose = True

        Close()
    End Sub

    ''' <summary>
    ''' Every other constructor chains here first, so DataContext always holds a fresh
    ''' ViewModel_パラメータセンタ設定一覧 before any loader casts and uses it.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.DataContext = New ViewModel_パラメータセンタ設定一覧
    End Sub

    ''' <summary>
    ''' Loads the full parameter set, wires each group sub-view, then sets tab visibility from
    ''' Program_Mode. In mode 1 a tab shows when its group has rows, and for several groups also
    ''' when Get表示設定CountFor設定レベル(99, 1) is positive. Otherwise most group tabs are collapsed and
    ''' the rest are checked against Program_Kubu. Styling, the icon and both command bindings
    ''' follow.
    ''' </summary>
    Public Sub New(strData As String)
        Me.New()

        Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

        '施工パッケージ表形式データから読込
        vm.Loadパラメータセンタ設定(strData)

        _strPrm = strData
        ' Taken right after loading and before any edit. Closing can then tell values still equal
        ' to the loaded state from edited ones, even when their serialization differs from
        ' strData.
        _strPrmInitial = vm.Get施工パッケージ設定値Only設定項目SaveValue(, True)

        ' Each sub-view gets its group's serialized values in str施工P設定 and the group ViewModel as
        ' its DataContext. The pairs below repeat this for every group this constructor shows.
        Kihon_View_SekoPackageSettei_施工P設定.str施工P設定 = vm.ViewModel_施工パッケージ設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_施工P設定.DataContext = vm.ViewModel_施工パッケージ設定

        Kihon_View_SekoPackageSettei_条件自動設定.str施工P設定 = vm.ViewModel_積み上げ条件自動設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_条件自動設定.DataContext = vm.ViewModel_積み上げ条件自動設定

        Kihon_View_SekoPackageSettei_自動計上設定.str施工P設定 = vm.ViewModel_自動計上設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_自動計上設定.DataContext = vm.ViewModel_自動計上設定


        Kihon_View_SekoPackageSettei_設計書明細自動判定.str施工P設定 = vm.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_設計書明細自動判定.DataContext = vm.ViewModel_設計書明細自動判定設定

        Kihon_View_SekoPackageSettei_基礎単価検索機能設定.str施工P設定 = vm.ViewModel_基礎単価検索設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基礎単価検索機能設定.DataContext = vm.ViewModel_基礎単価検索設定

        Kihon_View_SekoPackageSettei_設計書比較設定.str施工P設定 = vm.ViewModel_設計書比較設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_設計書比較設定.DataContext = vm.ViewModel_設計書比較設定

        Kihon_View_SekoPackageSettei_直工機能設定.str施工P設定 = vm.ViewModel_直工機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_直工機能設定.DataContext = vm.ViewModel_直工機能設定
        ' Only this group adjusts its grid columns on this path: 名称 becomes 200 wide and 設定値
        ' becomes 510.
        Kihon_View_SekoPackageSettei_直工機能設定.Setパラメータセンタ設定一覧列幅("名称", 200.0)
        Kihon_View_SekoPackageSettei_直工機能設定.Setパラメータセンタ設定一覧列幅("設定値", 510.0)

        Kihon_View_SekoPackageSettei_印刷等出力機能設定.str施工P設定 = vm.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_印刷等出力機能設定.DataContext = vm.ViewModel_印刷等出力機能設定

        Kihon_View_SekoPackageSettei_基本入力設定.str施工P設定 = vm.ViewModel_基本入力設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基本入力設定.DataContext = vm.ViewModel_基本入力設定

        Kihon_View_SekoPackageSettei_単価表機能設定.str施工P設定 = vm.ViewModel_単価表機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_単価表機能設定.DataContext = vm.ViewModel_単価表機能設定

        Kihon_View_SekoPackageSettei_損料単価機能設定.str施工P設定 = vm.ViewModel_損料単価機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_損料単価機能設定.DataContext = vm.ViewModel_損料単価機能設定

        Kihon_View_SekoPackageSettei_基礎単価機能設定.str施工P設定 = vm.ViewModel_基礎単価機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基礎単価機能設定.DataContext = vm.ViewModel_基礎単価機能設定

        Kihon_View_SekoPackageSettei_自動読込設定.str施工P設定 = vm.ViewModel_自動読込設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_自動読込設定.DataContext = vm.ViewModel_自動読込設定

        ' Global_Variable comes from Application.Current.Properties("variable"). When it is
        ' missing, TryCast leaves Nothing and the mode-1 branch is skipped.
        _Global_Variable =
            TryCast(Application.Current.Properties("variable"), Global_Variable)

        ' In mode 1 each tab needs its group ViewModel to be present. Most also need at least one
        ' row in 施工パッケージ設定Collection. 基本入力, 経費, 基礎単価, 損料単価 and 自動読込 need rows and a positive
        ' Get表示設定CountFor設定レベル(99, 1). 印刷等出力 uses only that count test.
        If _Global_Variable IsNot Nothing AndAlso _Global_Variable.Program_Mode = 1 Then
            If vm.ViewModel_積み上げ条件自動設定 IsNot Nothing AndAlso
               vm.ViewModel_積み上げ条件自動設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_条件自動設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_自動計上設定 IsNot Nothing AndAlso
               vm.ViewModel_自動計上設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_自動計上設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_設計書明細自動判定設定 IsNot Nothing AndAlso
               vm.ViewModel_設計書明細自動判定設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価検索設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_設計書比較設定 IsNot Nothing AndAlso
               vm.ViewModel_設計書比較設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_設計書比較設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_直工機能設定 IsNot Nothing AndAlso
               vm.ViewModel_直工機能設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_直工機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_印刷等出力機能設定 IsNot Nothing AndAlso
               vm.ViewModel_印刷等出力機能設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
               vm.ViewModel_基本入力設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_基本入力設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
            Else
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_経費機能設定 IsNot Nothing AndAlso
               vm.ViewModel_経費機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_経費機能設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                tabItem_経費機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基礎単価機能設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_基礎単価機能設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_損料単価機能設定 IsNot Nothing AndAlso
               vm.ViewModel_損料単価機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_損料単価機能設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
               vm.ViewModel_自動読込設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_自動読込設定.Get表示設定CountFor設定レベル(99, 1) > 0 Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            End If

            ' The panel and the 内訳表機能設定 tab are set here without looking at any group data.
            StackPanel1.Visibility = Windows.Visibility.Visible
            tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
        Else
            '明細
            tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            ' Outside mode 1, 自動計上, 設計書明細自動判定, 条件自動, 設計書比較, 直工 and 経費 are collapsed outright.
            ' 基礎単価検索 and 印刷等出力 show when the count for (Program_Kubu, Program_Mode) is positive.
            ' 基本入力, 単価表, 基礎単価, 損料単価 and 自動読込 need rows plus a positive count for (Program_Kubu,
            ' 2).
            tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価検索設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, _Global_Variable.Program_Mode) > 0 Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed

            tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed

            tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed

            tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_印刷等出力機能設定 IsNot Nothing AndAlso
               vm.ViewModel_印刷等出力機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, _Global_Variable.Program_Mode) > 0 Then
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_基本入力設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_基本入力設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
            Else
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_単価表機能設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_単価表機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_単価表機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_単価表機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基礎単価機能設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_基礎単価機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_基礎単価機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_損料単価機能設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_損料単価機能設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_損料単価機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_自動読込設定.施工パッケージ設定Collection.Count > 0 AndAlso
               vm.ViewModel_自動読込設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            End If

            tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
        End If


        '積算タブに設定する場合
        If _Global_Variable IsNot Nothing Then
            ' Only when Program_Kubu is Kubun.積算 is the selected-tab brush recoloured and
            ' TabStyleCustom applied to each TabItem. Any other kind keeps the styling defined in
            ' XAML.
            Select Case _Global_Variable.Program_Kubu
                Case Kubun.積算
                    Dim b As SolidColorBrush = TryCast(Me.TryFindResource("TabItemSelectedBackground"), SolidColorBrush)
                    If b IsNot Nothing AndAlso TypeOf (b) Is SolidColorBrush Then
                        Dim brush As SolidColorBrush = b
                        ' The brush found as a resource is changed in place, so every user of that
                        ' same brush instance picks up BackgroundColor_SelectedTabItem.
                        brush.Color = ColorConverter.ConvertFromString(_Global_Variable.BackgroundColor_SelectedTabItem)
                    End If

                    Dim TabStyle As Style = Me.TryFindResource("TabStyleCustom")

                    If TabStyle IsNot Nothing AndAlso TabControl1.Items IsNot Nothing Then
                        For Each obj In TabControl1.Items
                            If TypeOf obj Is TabItem Then
                                Dim tab As TabItem = obj
                                tab.Style = TabStyle
                            End If
                        Next
                    End If
            End Select

            Dim r As New ResourceManager
            ' Any failure while creating the icon bitmap is swallowed, and the window keeps its
            ' default icon.
            Try
                Dim Icon As ImageSource = r.CreateBitmapSource(_Global_Variable.ApplicationIconImageResourceName)
                If Icon IsNot Nothing Then Me.Icon = Icon

            Catch ex As Exception

            End Try
        End If

        'パラメータの内容を出力コマンドは固定（以降）
        If _cmndParaOutputCommand Is Nothing Then _cmndParaOutputCommand = New RoutedCommand()
        ' Both commands are bound on the window itself, so they are handled for any element inside
        ' it that raises them.
        Dim cbParaOutput As New CommandBinding(_cmndParaOutputCommand, AddressOf ParaOutputCommandExecute, AddressOf CanParaOutputCommandExecute)
        Me.CommandBindings.Add(cbParaOutput)

        If _commandKensaku Is Nothing Then _commandKensaku = New RoutedCommand()
        Dim cbKensaku As New CommandBinding(_commandKensaku, AddressOf KensakuCommandExecute, AddressOf CanKensakuCommandExecute)
        Button_Kensaku.Command = _commandKensaku
        Me.CommandBindings.Add(cbKensaku)
    End Sub

    ''' <summary>
    ''' Picks the loader from strType. システム and 明細 load with an empty level, 発注者 and 経費区分 pass
    ''' strType itself as the level, and any other value takes the design-document path. Tab
    ''' visibility is set inside the chosen loader. Only the 設定レベル別 loader also selects a tab,
    ''' applies styling and sets the icon. This constructor adds just the panel and the command
    ''' bindings.
    ''' </summary>
    Public Sub New(strData As String, strType As String)
        Me.New()

        '施工パッケージ表形式データから読込
        Select Case strType
            Case "システム"
                Initializeパラメータセンタ設定_システム(strData)
            Case "明細"
                Initializeパラメータセンタ設定_明細(strData)
            Case "発注者", "経費区分"
                Initializeパラメータセンタ設定_設定レベル別(strData, strType)
            Case Else
                Initializeパラメータセンタ設定_設計書(strData)
        End Select

        '明細ではパラメータセンタ表示
        If _Global_Variable IsNot Nothing AndAlso
            _Global_Variable.Program_Mode = 1 Then
            ' The panel is shown only in mode 1; otherwise it keeps its XAML visibility.
            ' _Global_Variable is available here only because the loader assigned it.
            StackPanel1.Visibility = Windows.Visibility.Visible
        End If

        'パラメータの内容を出力コマンドは固定（以降）
        If _cmndParaOutputCommand Is Nothing Then _cmndParaOutputCommand = New RoutedCommand()
        Dim cbParaOutput As New CommandBinding(_cmndParaOutputCommand, AddressOf ParaOutputCommandExecute, AddressOf CanParaOutputCommandExecute)
        Me.CommandBindings.Add(cbParaOutput)

        If _commandKensaku Is Nothing Then _commandKensaku = New RoutedCommand()
        Dim cbKensaku As New CommandBinding(_commandKensaku, AddressOf KensakuCommandExecute, AddressOf CanKensakuCommandExecute)
        Button_Kensaku.Command = _commandKensaku
        Me.CommandBindings.Add(cbKensaku)
    End Sub

    ''' <summary>
    ''' Loads with an empty level string, the same as the 明細 path.
    ''' </summary>
    Private Sub Initializeパラメータセンタ設定_システム(strData As String)
        Initializeパラメータセンタ設定_設定レベル別(strData, "")
    End Sub

    ''' <summary>
    ''' Identical to the システム path: an empty level string goes to the level-based loader.
    ''' </summary>
    Private Sub Initializeパラメータセンタ設定_明細(strData As String)
        Initializeパラメータセンタ設定_設定レベル別(strData, "")
    End Sub

    ''' <summary>
    ''' Loads only the groups for 設定レベル, takes the snapshot and refreshes values by data version. It
    ''' then wires each listed group's sub-view and sets tab visibility by Program_Mode. Finally it
    ''' selects the first visible tab and applies styling and the icon. The level string is also
    ''' handed to each wired sub-view.
    ''' </summary>
    Private Sub Initializeパラメータセンタ設定_設定レベル別(strData As String, 設定レベル As String)
        Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

        '施工パッケージ表形式データから読込
        vm.Loadパラメータセンタ設定_設定レベル別(strData, 設定レベル)

        _strPrm = strData
        ' The snapshot is taken before Updateパラメータセンタ設定値AllByDataVersion. Any value that update
        ' alters will therefore differ from _strPrmInitial and count as a change when the window
        ' closes, even with no user edit.
        _strPrmInitial = vm.Get施工パッケージ設定値Only設定項目SaveValue(, True)

        '最新データ版を取得
        vm.Updateパラメータセンタ設定値AllByDataVersion()

        ' Only groups named for this level are wired. A sub-view whose group is absent gets no
        ' str施工P設定, 設定レベル or DataContext from this method, and a listed name with no matching Case
        ' is ignored.
        Dim arr_グループ名 As String() = vm.設定グループ名一覧_設定レベル別(設定レベル)
        For Each s設定グループ名 In arr_グループ名
            Select Case s設定グループ名
                Case "施工パッケージ設定"
                    Kihon_View_SekoPackageSettei_施工P設定.str施工P設定 = vm.ViewModel_施工パッケージ設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_施工P設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_施工P設定.DataContext = vm.ViewModel_施工パッケージ設定
                    ' Each case widens its grid's 設定値 column to 590. Columns("設定値") requires a
                    ' column with that name in every sub-view's grid.
                    Kihon_View_SekoPackageSettei_施工P設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "積み上げ条件自動設定"
                    Kihon_View_SekoPackageSettei_条件自動設定.str施工P設定 = vm.ViewModel_積み上げ条件自動設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_条件自動設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_条件自動設定.DataContext = vm.ViewModel_積み上げ条件自動設定
                    Kihon_View_SekoPackageSettei_条件自動設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "検索機能設定"
                    Kihon_View_SekoPackageSettei_基礎単価検索機能設定.str施工P設定 = vm.ViewModel_基礎単価検索設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_基礎単価検索機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_基礎単価検索機能設定.DataContext = vm.ViewModel_基礎単価検索設定
                    Kihon_View_SekoPackageSettei_基礎単価検索機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "自動計上設定"
                    Kihon_View_SekoPackageSettei_自動計上設定.str施工P設定 = vm.ViewModel_自動計上設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_自動計上設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_自動計上設定.DataContext = vm.ViewModel_自動計上設定
                    Kihon_View_SekoPackageSettei_自動計上設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "設計書明細自動判定設定"
                    Kihon_View_SekoPackageSettei_設計書明細自動判定.str施工P設定 = vm.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_設計書明細自動判定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_設計書明細自動判定.DataContext = vm.ViewModel_設計書明細自動判定設定
                    Kihon_View_SekoPackageSettei_設計書明細自動判定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "設計書比較設定"
                    Kihon_View_SekoPackageSettei_設計書比較設定.str施工P設定 = vm.ViewModel_設計書比較設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_設計書比較設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_設計書比較設定.DataContext = vm.ViewModel_設計書比較設定
                    Kihon_View_SekoPackageSettei_設計書比較設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "直工機能設定"
                    Kihon_View_SekoPackageSettei_直工機能設定.str施工P設定 = vm.ViewModel_直工機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_直工機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_直工機能設定.DataContext = vm.ViewModel_直工機能設定
                    Kihon_View_SekoPackageSettei_直工機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "単価表機能設定"
                    Kihon_View_SekoPackageSettei_単価表機能設定.str施工P設定 = vm.ViewModel_単価表機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_単価表機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_単価表機能設定.DataContext = vm.ViewModel_単価表機能設定
                    Kihon_View_SekoPackageSettei_単価表機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "基礎単価機能設定"
                    Kihon_View_SekoPackageSettei_基礎単価機能設定.str施工P設定 = vm.ViewModel_基礎単価機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_基礎単価機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_基礎単価機能設定.DataContext = vm.ViewModel_基礎単価機能設定
                    Kihon_View_SekoPackageSettei_基礎単価機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "経費機能設定"
                    Kihon_View_SekoPackageSettei_経費機能設定.str施工P設定 = vm.ViewModel_経費機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_経費機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_経費機能設定.DataContext = vm.ViewModel_経費機能設定
                    Kihon_View_SekoPackageSettei_経費機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "印刷等出力機能設定"
                    Kihon_View_SekoPackageSettei_印刷等出力機能設定.str施工P設定 = vm.ViewModel_印刷等出力機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_印刷等出力機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_印刷等出力機能設定.DataContext = vm.ViewModel_印刷等出力機能設定
                    Kihon_View_SekoPackageSettei_印刷等出力機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "基本入力設定"
                    With Kihon_View_SekoPackageSettei_基本入力設定
                        .str施工P設定 = vm.ViewModel_基本入力設定.Get施工パッケージ設定値SaveValue()
                        .設定レベル = 設定レベル
                        .DataContext = vm.ViewModel_基本入力設定
                        .GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0
                    End With

                Case "損料単価機能設定"
                    Kihon_View_SekoPackageSettei_損料単価機能設定.str施工P設定 = vm.ViewModel_損料単価機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_損料単価機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_損料単価機能設定.DataContext = vm.ViewModel_損料単価機能設定
                    Kihon_View_SekoPackageSettei_損料単価機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "自動読込設定"
                    Kihon_View_SekoPackageSettei_自動読込設定.str施工P設定 = vm.ViewModel_自動読込設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_自動読込設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_自動読込設定.DataContext = vm.ViewModel_自動読込設定
                    Kihon_View_SekoPackageSettei_自動読込設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "内訳表機能設定"
                    Kihon_View_SekoPackageSettei_内訳表機能設定.str施工P設定 = vm.ViewModel_内訳表機能設定.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_内訳表機能設定.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_内訳表機能設定.DataContext = vm.ViewModel_内訳表機能設定
                    Kihon_View_SekoPackageSettei_内訳表機能設定.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0

                Case "テーブルパラメータ"
                    With Kihon_View_SekoPackageSettei_テーブルパラメータ
                        .str施工P設定 = vm.ViewModel_テーブルパラメータ.Get施工パッケージ設定値SaveValue()
                        .設定レベル = 設定レベル
                        .DataContext = vm.ViewModel_テーブルパラメータ
                        .GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0
                    End With

                Case "システム"
                    Kihon_View_SekoPackageSettei_システム.str施工P設定 = vm.ViewModel_システム.Get施工パッケージ設定値SaveValue()
                    Kihon_View_SekoPackageSettei_システム.設定レベル = 設定レベル
                    Kihon_View_SekoPackageSettei_システム.DataContext = vm.ViewModel_システム
                    Kihon_View_SekoPackageSettei_システム.GcSpreadGrid_施工P設定.Columns("設定値").Width = 590.0
            End Select
        Next

        ' Read here because New(strData, strType) never sets _Global_Variable itself. That
        ' constructor's panel check, the export command's CanExecute, the Ctrl+F12 handler and the
        ' search's mode flag all depend on this assignment.
        _Global_Variable =
            TryCast(Application.Current.Properties("variable"), Global_Variable)

        ' The 施工P tab is first set by row count for every mode. The mode 2 branch may override it,
        ' and the fallback branch leaves it as set here.
        If vm.ViewModel_施工パッケージ設定 IsNot Nothing AndAlso
           vm.ViewModel_施工パッケージ設定.施工パッケージ設定Collection.Count > 0 Then
            TabItem_施工P.Visibility = Windows.Visibility.Visible
        Else
            TabItem_施工P.Visibility = Windows.Visibility.Collapsed
        End If

        ' In mode 1 each group tab first requires Exists設定グループ名For設定レベル別(設定レベル, "") to be True.
        ' The call has the same arguments for every tab, so when it is False all these tabs
        ' collapse together. When True, most tabs need rows, 印刷等出力 and 基本入力 test
        ' Get表示設定CountFor設定レベル(99), and 損料単価, 自動読込 and 内訳表 test the count for (Program_Kubu, 2).
        If _Global_Variable IsNot Nothing AndAlso _Global_Variable.Program_Mode = 1 Then
            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_積み上げ条件自動設定 IsNot Nothing AndAlso
                   vm.ViewModel_積み上げ条件自動設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_条件自動設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_自動計上設定 IsNot Nothing AndAlso
                   vm.ViewModel_自動計上設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_自動計上設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_設計書明細自動判定設定 IsNot Nothing AndAlso
                   vm.ViewModel_設計書明細自動判定設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
                   vm.ViewModel_基礎単価検索設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_設計書比較設定 IsNot Nothing AndAlso
                   vm.ViewModel_設計書比較設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_設計書比較設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_直工機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_直工機能設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_直工機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_単価表機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_単価表機能設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_単価表機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_基礎単価機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_基礎単価機能設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_経費機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_経費機能設定.施工パッケージ設定Collection.Count > 0 Then
                    tabItem_経費機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_印刷等出力機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_印刷等出力機能設定.Get表示設定CountFor設定レベル(99) > 0 Then
                    tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
                    vm.ViewModel_基本入力設定.施工パッケージ設定Collection.Count > 0 AndAlso
                   vm.ViewModel_基本入力設定.Get表示設定CountFor設定レベル(99) > 0 Then
                    TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
                Else
                    TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_損料単価機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_損料単価機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_損料単価機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
                   vm.ViewModel_自動読込設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_内訳表機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_内訳表機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_内訳表機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            ' テーブルパラメータ and システム are always shown in mode 1, with no data check.
            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Visible

            TabItem_システム.Visibility = Windows.Visibility.Visible

        ElseIf _Global_Variable IsNot Nothing AndAlso _Global_Variable.Program_Mode = 2 Then

            ' Mode 2 may hide the 施工P tab set above: it stays only if the level check passes and
            ' the count for (Program_Kubu, 2) is positive. 直工機能設定 uses the single-argument count.
            ' 基礎単価検索 uses (Program_Kubu, Program_Mode) without the existence test. 条件自動, 自動計上,
            ' 設計書明細自動判定 and 設計書比較 are always collapsed.
            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                TabItem_施工P.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_施工パッケージ設定 IsNot Nothing AndAlso
                   vm.ViewModel_施工パッケージ設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    TabItem_施工P.Visibility = Windows.Visibility.Visible
                Else
                    TabItem_施工P.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_直工機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_直工機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu) > 0 Then
                    tabItem_直工機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed

            tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed

            tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価検索設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, _Global_Variable.Program_Mode) > 0 Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_単価表機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_単価表機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_単価表機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_基礎単価機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_基礎単価機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_経費機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_経費機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_経費機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_印刷等出力機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_印刷等出力機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
                   vm.ViewModel_基本入力設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
                Else
                    TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_損料単価機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_損料単価機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_損料単価機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
                   vm.ViewModel_自動読込設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            If vm.Exists設定グループ名For設定レベル別(設定レベル, "") = False Then
                tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
            Else
                If vm.ViewModel_内訳表機能設定 IsNot Nothing AndAlso
                   vm.ViewModel_内訳表機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                    tabItem_内訳表機能設定.Visibility = Windows.Visibility.Visible
                Else
                    tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
                End If
            End If

            ' The tab is collapsed and then made visible, so in mode 2 it ends Visible.
            ' TabItem_システム is not set in this branch and keeps its prior visibility.
            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Collapsed

            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Visible
        Else
            ' With no Global_Variable, or with any mode other than 1 or 2, every tab listed here
            ' is collapsed. TabItem_施工P keeps the row-count result from above.
            tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
            tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed
            tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed
            tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_単価表機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_基礎単価機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_印刷等出力機能設定.Visibility = Windows.Visibility.Collapsed
            TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed
            tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            tabItem_内訳表機能設定.Visibility = Windows.Visibility.Collapsed
            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Collapsed
            TabItem_システム.Visibility = Windows.Visibility.Collapsed
        End If

        ' Selects the first TabItem in item order whose Visibility is Visible, so a collapsed tab
        ' is not left selected when a visible one exists. If none is visible, the selection is
        ' left unchanged.
        For Each item As Object In TabControl1.Items
            Dim selTab As TabItem = TryCast(item, TabItem)
            If selTab Is Nothing = False AndAlso
                selTab.Visibility = Windows.Visibility.Visible Then

                TabControl1.SelectedItem = selTab
                Exit For
            End If
        Next

        '積算タブに設定する場合
        If _Global_Variable IsNot Nothing Then
            ' On this path both Kubun.積算 and Kubun.内訳書 get the recoloured brush and
            ' TabStyleCustom, whereas New(strData) applies them only for 積算.
            Select Case _Global_Variable.Program_Kubu
                Case Kubun.積算, Kubun.内訳書
                    Dim b As SolidColorBrush = TryCast(Me.TryFindResource("TabItemSelectedBackground"), SolidColorBrush)
                    If b IsNot Nothing AndAlso TypeOf (b) Is SolidColorBrush Then
                        Dim brush As SolidColorBrush = b
                        brush.Color = ColorConverter.ConvertFromString(_Global_Variable.BackgroundColor_SelectedTabItem)
                    End If

                    Dim TabStyle As Style = Me.TryFindResource("TabStyleCustom")

                    If TabStyle IsNot Nothing AndAlso TabControl1.Items IsNot Nothing Then
                        For Each obj In TabControl1.Items
                            If TypeOf obj Is TabItem Then
                                Dim tab As TabItem = obj
                                tab.Style = TabStyle
                            End If
                        Next
                    End If
            End Select

            Dim r As New ResourceManager
            Try
                Dim Icon As ImageSource = r.CreateBitmapSource(_Global_Variable.ApplicationIconImageResourceName)
                If Icon IsNot Nothing Then Me.Icon = Icon

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the whole parameter set like New(strData) but wires fewer sub-views. It does not take
    ''' the snapshot, select a tab, style tabs or set the icon. Mode 1 shows tabs by row count,
    ''' always collapses 損料単価 and always shows テーブルパラメータ. Otherwise the automatic, comparison, 直工
    ''' and 損料単価 tabs are collapsed and the rest are checked against Program_Kubu.
    ''' </summary>
    Private Sub Initializeパラメータセンタ設定_設計書(strData As String)
        Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

        '施工パッケージ表形式データから読込
        vm.Loadパラメータセンタ設定(strData)

        ' _strPrmInitial is not assigned on this path. Closing's match-the-snapshot shortcut then
        ' applies only if the current string is also Nothing, so any difference from strData is
        ' treated as a change.
        _strPrm = strData

        Kihon_View_SekoPackageSettei_施工P設定.str施工P設定 = vm.ViewModel_施工パッケージ設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_施工P設定.DataContext = vm.ViewModel_施工パッケージ設定

        Kihon_View_SekoPackageSettei_条件自動設定.str施工P設定 = vm.ViewModel_積み上げ条件自動設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_条件自動設定.DataContext = vm.ViewModel_積み上げ条件自動設定

        Kihon_View_SekoPackageSettei_自動計上設定.str施工P設定 = vm.ViewModel_自動計上設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_自動計上設定.DataContext = vm.ViewModel_自動計上設定


        Kihon_View_SekoPackageSettei_設計書明細自動判定.str施工P設定 = vm.ViewModel_設計書明細自動判定設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_設計書明細自動判定.DataContext = vm.ViewModel_設計書明細自動判定設定

        Kihon_View_SekoPackageSettei_基礎単価検索機能設定.str施工P設定 = vm.ViewModel_基礎単価検索設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基礎単価検索機能設定.DataContext = vm.ViewModel_基礎単価検索設定

        Kihon_View_SekoPackageSettei_設計書比較設定.str施工P設定 = vm.ViewModel_設計書比較設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_設計書比較設定.DataContext = vm.ViewModel_設計書比較設定

        Kihon_View_SekoPackageSettei_基本入力設定.str施工P設定 = vm.ViewModel_基本入力設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基本入力設定.DataContext = vm.ViewModel_基本入力設定

        Kihon_View_SekoPackageSettei_損料単価機能設定.str施工P設定 = vm.ViewModel_損料単価機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_損料単価機能設定.DataContext = vm.ViewModel_損料単価機能設定

        Kihon_View_SekoPackageSettei_基礎単価機能設定.str施工P設定 = vm.ViewModel_基礎単価機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_基礎単価機能設定.DataContext = vm.ViewModel_基礎単価機能設定

        Kihon_View_SekoPackageSettei_単価表機能設定.str施工P設定 = vm.ViewModel_単価表機能設定.Get施工パッケージ設定値SaveValue()
        Kihon_View_SekoPackageSettei_単価表機能設定.DataContext = vm.ViewModel_単価表機能設定

        _Global_Variable =
            TryCast(Application.Current.Properties("variable"), Global_Variable)

        If _Global_Variable IsNot Nothing AndAlso _Global_Variable.Program_Mode = 1 Then
            If vm.ViewModel_積み上げ条件自動設定 IsNot Nothing AndAlso
               vm.ViewModel_積み上げ条件自動設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_条件自動設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_自動計上設定 IsNot Nothing AndAlso
               vm.ViewModel_自動計上設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_自動計上設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_設計書明細自動判定設定 IsNot Nothing AndAlso
               vm.ViewModel_設計書明細自動判定設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価検索設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_設計書比較設定 IsNot Nothing AndAlso
               vm.ViewModel_設計書比較設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_設計書比較設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_直工機能設定 IsNot Nothing AndAlso
               vm.ViewModel_直工機能設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_直工機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
               vm.ViewModel_基本入力設定.施工パッケージ設定Collection.Count > 0 Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
            Else
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            End If

            tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
               vm.ViewModel_自動読込設定.施工パッケージ設定Collection.Count > 0 Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            End If

            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Visible
        Else
            tabItem_条件自動設定.Visibility = Windows.Visibility.Collapsed
            tabItem_自動計上設定.Visibility = Windows.Visibility.Collapsed
            tabItem_設計書明細自動判定設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_基礎単価検索設定 IsNot Nothing AndAlso
               vm.ViewModel_基礎単価検索設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, _Global_Variable.Program_Mode) > 0 Then
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_基礎単価検索機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            tabItem_設計書比較設定.Visibility = Windows.Visibility.Collapsed

            tabItem_直工機能設定.Visibility = Windows.Visibility.Collapsed

            tabItem_損料単価機能設定.Visibility = Windows.Visibility.Collapsed

            If vm.ViewModel_基本入力設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_基本入力設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                TabItem_基本入力設定.Visibility = Windows.Visibility.Visible
            Else
                TabItem_基本入力設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_経費機能設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_経費機能設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_経費機能設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_経費機能設定.Visibility = Windows.Visibility.Collapsed
            End If

            If vm.ViewModel_自動読込設定 IsNot Nothing AndAlso
               _Global_Variable IsNot Nothing AndAlso
               vm.ViewModel_自動読込設定.Get表示設定CountFor設定レベル(_Global_Variable.Program_Kubu, 2) > 0 Then
                tabItem_自動読込設定.Visibility = Windows.Visibility.Visible
            Else
                tabItem_自動読込設定.Visibility = Windows.Visibility.Collapsed
            End If

            TabItem_テーブルパラメータ.Visibility = Windows.Visibility.Collapsed

        End If
    End Sub

    ''' <summary>
    ''' Decides the outcome from the re-serialized values. A cancel, or a string equal to _strPrm,
    ''' ends without setting DialogResult. A string that differs from _strPrm but equals the
    ''' snapshot also ends here when _strPrm is not empty. Otherwise OK adopts the new string, and
    ''' any other close asks Yes/No and adopts it only on Yes. DialogResult becomes True after both
    ''' answers, so only パラメータセンタ設定値 shows whether the values were taken.
    ''' </summary>
    Private Sub Kihon_View_パラメータセンタ設定_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

        Try
            If vm Is Nothing Then Exit Sub
            If _CancelClose = True Then Exit Sub

            ' This is the same serializer call with the same arguments as the snapshot, so the two
            ' strings are directly comparable.
            Dim strPrm As String = vm.Get施工パッケージ設定値Only設定項目SaveValue(, True)

            If String.Equals(strPrm, _strPrm) = False Then
                ' If strData was empty, the first test fails, and even a string equal to the
                ' snapshot goes on to OK or the prompt. With non-empty strData and a current
                ' string equal to the snapshot, the close ends here and _strPrm keeps the original
                ' input.
                If String.IsNullOrEmpty(_strPrm) = False AndAlso
                   String.Equals(strPrm, _strPrmInitial) Then
                    Exit Sub
                End If

                If _OkClose = True Then
                    _strPrm = strPrm
                Else
                    If MessageBox.Show("設定が変更されています。更新しますか？" & vbCrLf &
                        "　「はい」　⇒　更新して閉じる。" & vbCrLf &
                        "　「いいえ」　⇒　更新しないで閉じる。", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        _strPrm = strPrm
                    End If
                End If
            Else
                Exit Sub
            End If
            ' Reached only after a detected change. WPF throws InvalidOperationException when
            ' DialogResult is set on a window not opened with ShowDialog, and the Catch below
            ' handles that like any other error.
            Me.DialogResult = True
        Catch ex As Exception
            'アプリケーション終了時に例外でないように
            If _OkClose = True Then
                ' Only a close started by OK reports the error and cancels the close, keeping the
                ' user in the dialog. A cancel or title-bar close swallows the error and lets the
                ' window close.
                MessageBox.Show(ex.Message, "確認")

                e.Cancel = True
            End If
        Finally
            ' Because both flags are cleared here, after a cancelled close the OK button must be
            ' pressed again for OK handling to apply.
            _OkClose = False
            _CancelClose = False
        End Try
    End Sub

    ''' <summary>
    ''' パラメータセンタ設定値
    ''' </summary>
    Public Property パラメータセンタ設定値 As String
        Get
            ' Returns strData until a close adopts the new string. Assigning it also replaces the
            ' baseline that Closing compares against.
            Return _strPrm
        End Get
        Set(value As String)
            _strPrm = value
        End Set
    End Property

    ''' <summary>
    ''' Ctrl+F12 with no other modifier runs the shared export command, only in mode 1, with this
    ''' window as the target, so this window's own binding handles it. Using the Preview event lets
    ''' the window see the key before child controls such as the grids.
    ''' </summary>
    Private Sub Kihon_View_パラメータセンタ設定_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        Try
            If _Global_Variable IsNot Nothing AndAlso
               _Global_Variable.Program_Mode = 1 AndAlso
               e.Key = Key.F12 AndAlso e.KeyboardDevice.Modifiers = ModifierKeys.Control Then
                If _cmndParaOutputCommand IsNot Nothing Then _cmndParaOutputCommand.Execute(Nothing, Me)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Builds an off-screen GcSpreadGrid with one header row and one row per settings template of
    ''' every group. It fills the value column for the window's current level and saves the grid as
    ''' an .xlsx file the user chooses. Templates come from _vm設定Base loaded with level 全て, while
    ''' current values come from the bound ViewModel, so rows appear even for groups this window did
    ''' not load.
    ''' </summary>
    Private Sub ParaOutputCommandExecute(sender As Object, e As ExecutedRoutedEventArgs)
        Dim v As GcSpreadGrid = New GcSpreadGrid()
        Dim vm As ViewModel_パラメータセンタ設定一覧
        Dim vm施工P As ViewModel_施工パッケージ設定
        Dim lst As List(Of Row_パラメータセンタ設定一覧)
        Dim templates As ObservableCollection(Of SetteiTemplate)
        Dim I_R As Integer = 0

        Dim ActionDataVersion As String

        Dim strC As String

        Dim strFileName As String
        Dim sfd As FileDialog
        Dim flg施工P As Integer = 0
        Try
            Dim _Global_Variable As Global_Variable

            Try
                _Global_Variable =
                            TryCast(Application.Current.Properties("filelog"), Global_Variable)
            Catch ex As Exception

            End Try


            vm = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)
            ' The level the window was loaded for. It decides which of the four value columns
            ' receives real values.
            ActionDataVersion = vm.Get設定レベル()

            If _vm設定Base Is Nothing Then _vm設定Base = New ViewModel_パラメータセンタ設定一覧
            ' Reloaded on every export, so each listing reflects a fresh full load rather than
            ' state from a previous run.
            _vm設定Base.Loadパラメータセンタ設定_設定レベル別("", "全て")

            lst = New List(Of Row_パラメータセンタ設定一覧)


            I_R = 0

            '列数を指定
            v.ColumnCount = 17
            ' Seventeen columns: 0 to 9 describe the template, 10 to 13 hold values per level, 14
            ' the description, 15 the template's DataVersion and 16 the DataVersion of the current
            ' value.
            v.Cells(I_R, 0).Text = "グループ名"
            ' MergePolicy.Always lets consecutive rows with the same group name merge into one
            ' cell. The VerticalAlignment Top set on each data row keeps the name at the top of
            ' its block.
            v.Columns(0).MergePolicy = MergePolicy.Always
            v.Cells(I_R, 1).Text = "名称_ID"
            v.Cells(I_R, 2).Text = "名称"
            v.Cells(I_R, 3).Text = "設定Type"
            v.Cells(I_R, 4).Text = "初期値"
            v.Cells(I_R, 5).Text = "設定値Item"
            v.Cells(I_R, 6).Text = "設定レベル"
            v.Cells(I_R, 7).Text = "表示プログラム区分"
            v.Cells(I_R, 8).Text = "表示区分"
            v.Cells(I_R, 9).Text = "優先順"

            v.Cells(I_R, 10).Text = "システム(環境設定)"
            v.Cells(I_R, 11).Text = "発注者"
            v.Cells(I_R, 12).Text = "積算(計算設定)"
            v.Cells(I_R, 13).Text = "明細"

            v.Cells(I_R, 14).Text = "設定の説明"

            v.Cells(I_R, 15).Text = "初期値Ver"
            v.Cells(I_R, 16).Text = "設定値Ver"

            ' Header styling covers all 17 columns, 0 through 16, matching ColumnCount.
            For KS As Integer = 0 To 16
                With v.Cells(I_R, KS)
                    .Background = Brushes.LightGray
                    .FontWeight = FontWeights.Bold
                End With
            Next

            ' Data rows start at 1, and I_R advances once per template across all groups, so rows
            ' run on continuously from one group to the next.
            I_R = 1
            For Each s設定グループ名 As String In _vm設定Base.設定グループ名一覧

                '全てを取得
                templates = _vm設定Base.GetViewModel_施工パッケージ設定("", s設定グループ名).施工パッケージ設定テンプレートCollection

                ' Each template yields exactly one output row, including group-type templates that
                ' become heading rows below.
                For Each oo In templates
                    Dim c As New Row_パラメータセンタ設定一覧
                    c.Based設定テンプレート = oo

                    c.ユーザー編集不可 = oo.ユーザー編集不可
                    c.初期値 = oo.初期値
                    c.設定Type = oo.設定Type
                    c.設定レベル = oo.設定レベル
                    c.設定値Item = oo.設定値Item
                    c.名称 = oo.名称
                    c.名称_ID = oo.名称_ID
                    c.パラメータセンタ設定グループ名 = s設定グループ名
                    lst.Add(c)

                    ' The grid grows one row at a time so the row about to be written exists. For
                    ' example, writing row 5 into a grid of 5 rows raises RowCount to 6.
                    If v.RowCount < I_R + 1 Then
                        v.RowCount = I_R + 1
                    End If

                    v.Cells(I_R, 0).Text = s設定グループ名
                    v.Cells(I_R, 0).VerticalAlignment = CellVerticalAlignment.Top
                    v.Cells(I_R, 1).Text = oo.名称_ID
                    v.Cells(I_R, 2).Text = oo.名称
                    v.Cells(I_R, 3).Text = oo.設定Type
                    v.Cells(I_R, 4).Text = oo.初期値
                    v.Cells(I_R, 5).Text = oo.設定値Item

                    ' Columns 6 and 9 are rendered by _vm設定Base, from the template's level and
                    ' from the group and 名称_ID, rather than copied from the template.
                    strC = _vm設定Base.Get設定表示レベル_設定グループ別(oo.ToString設定レベル, s設定グループ名)
                    v.Cells(I_R, 6).Text = strC

                    v.Cells(I_R, 7).Text = oo.表示プログラム区分

                    v.Cells(I_R, 8).Text = oo.ToString表示区分()

                    strC = _vm設定Base.Get設定レベル優先順ToString(s設定グループ名, oo.名称_ID)
                    v.Cells(I_R, 9).Text = strC

                    'システムから明細まで設定値を書き込む　発注者まで？
                    For Each strKey In New String() {"システム", "明細", "積算", "発注者"}

                        ' Each of the four keys fills its own column. A blank level puts "-" in
                        ' all four.
                        If String.IsNullOrWhiteSpace(ActionDataVersion) Then
                            strC = "-"
                        Else
                            ' Only the key equal to the current level gets a real value, read from
                            ' the bound ViewModel by 名称_ID, and that row also gets column 16's
                            ' DataVersion. With level 積算, for example, column 12 shows the current
                            ' value and is highlighted, while 10, 11 and 13 show "-". A template
                            ' missing from the bound ViewModel also shows "-".
                            If strKey = ActionDataVersion Then
                                vm施工P = vm.Get各ViewModel施工パッケージ設定(s設定グループ名)
                                Dim r施工P As Row_Settei_Base = vm施工P.Get設定(oo.名称_ID)
                                If r施工P Is Nothing Then
                                    strC = "-"
                                Else
                                    strC = vm施工P.Get設定(oo.名称_ID).設定値
                                    v.Cells(I_R, 16).Text = r施工P.DataVersion
                                End If
                            Else
                                strC = "-"
                            End If
                        End If

                        ' Maps each key to its column: システム 10, 発注者 11, 積算 12, 明細 13. The loop
                        ' order differs from the column order, so the mapping rather than the
                        ' position decides the cell.
                        Select Case strKey
                            Case "システム"
                                flg施工P = 10
                            Case "発注者"
                                flg施工P = 11
                            Case "積算"
                                flg施工P = 12
                            Case "明細"
                                flg施工P = 13
                            Case Else
                                flg施工P = 0
                        End Select

                        If flg施工P > 0 Then
                            v.Cells(I_R, flg施工P).Text = strC

                            If strKey = ActionDataVersion Then
                                v.Cells(I_R, flg施工P).Background = Brushes.LightYellow
                            End If
                        End If
                    Next

                    v.Cells(I_R, 14).Text = oo.説明

                    v.Cells(I_R, 15).Text = oo.DataVersion

                    ' A group-type template becomes a heading row. Column 1 shows 分類１ and spans 13
                    ' columns, 1 through 13, covering the cells written above for that row, with
                    ' white bold text on blue.
                    Select Case oo.設定Type
                        Case "group"
                            With v.Cells(I_R, 1)
                                .Text = oo.分類１
                                .ColumnSpan = 13
                                .Background = New BrushConverter().ConvertFromString("#FF4271B5")
                                .Foreground = Brushes.White
                                .FontWeight = FontWeights.Bold
                            End With
                    End Select

                    I_R += 1
                Next
            Next

            Try
                sfd = New SaveFileDialog
                sfd.Filter = "(*.xlsx)|*.xlsx"
                sfd.Title = "書き出しファイルの保存"

                ' Cancelling the dialog leaves through Exit Sub; the outer Finally still empties
                ' the grid.
                If sfd.ShowDialog() = True Then
                    If sfd.FileNames.Length > 1 Then
                        Throw New ArgumentException("設計書ファイルは1つだけ選択してください。")
                    End If

                    strFileName = sfd.FileName
                Else
                    Exit Sub
                End If

                ' A name typed without an extension gets .xlsx appended, for example 設定一覧 becomes
                ' 設定一覧.xlsx. A name with any other extension is kept as typed.
                If String.IsNullOrEmpty(System.IO.Path.GetExtension(strFileName)) Then
                    strFileName &= ".xlsx"
                End If

                v.Locked = False
                v.Protected = False

                v.SaveExcel(strFileName, Nothing)

                MessageBox.Show(Me, "パラメータセンタ設定の書き出しが完了しました。")

                System.IO.File.Exists(strFileName)
            Catch ex As Exception
                ' Errors from the dialog or the save are passed to the outer handler, which shows
                ' the message with this window as owner.
                Throw
            Finally
                sfd = Nothing
            End Try
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        Finally
            ' The grid is emptied whether the export finished, was cancelled or failed.
            If v IsNot Nothing Then
                v.RowCount = 0
                v.ColumnCount = 0
                v = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Export is allowed only in mode 1. With no Global_Variable the command is disabled, which
    ''' also makes Ctrl+F12 do nothing.
    ''' </summary>
    Private Sub CanParaOutputCommandExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If _Global_Variable IsNot Nothing AndAlso
           _Global_Variable.Program_Mode = 1 Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
    End Sub

    ''' <summary>
    ''' キーワードで項目検索して、該当の設定画面を選択状態にする。
    ''' </summary>
    Private Sub KensakuCommandExecute(sender As Object, e As ExecutedRoutedEventArgs)
        Try
            Dim row As Row_Settei_Base = Nothing
            Dim strSetteiGroup As String = Nothing
            Dim strMessage As String = Nothing
            Dim flg設定Only明細 As Boolean

            ' In mode 1 the search runs with flg設定Only明細 True; without Global_Variable, or in any
            ' other mode, it is False. The flag is passed straight to KeyWordKensaku.
            If _Global_Variable Is Nothing Then
                flg設定Only明細 = False
            Else
                If _Global_Variable.Program_Mode = 1 Then
                    flg設定Only明細 = True
                Else
                    flg設定Only明細 = False
                End If
            End If

            Dim str検索キーワード As String = TextBox_Kensaku.Text
            Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

            ' KeyWordKensaku returns success and hands back the group name, the matching row and
            ' an optional message through its ByRef arguments. A True result with a blank group or
            ' no row is treated like a miss and shows the returned message or the default one.
            If vm.KeyWordKensaku(str検索キーワード, flg設定Only明細, strSetteiGroup, row, strMessage) Then
                If String.IsNullOrWhiteSpace(strSetteiGroup) OrElse row Is Nothing Then
                    If String.IsNullOrWhiteSpace(strMessage) Then
                        strMessage = "該当の項目は見つかりませんでした。"
                    End If
                    MessageBox.Show(Me, strMessage, "確認")
                Else
                    ' The group name picks the tab to select and the sub-view whose Setパラメータセンタ設定
                    ' receives the row. The names match those used by the loader's wiring loop.
                    Select Case strSetteiGroup
                        Case "積み上げ条件自動設定"
                            TabControl1.SelectedItem = tabItem_条件自動設定
                            Kihon_View_SekoPackageSettei_条件自動設定.Setパラメータセンタ設定(row)
                        Case "検索機能設定"
                            TabControl1.SelectedItem = tabItem_基礎単価検索機能設定
                            Kihon_View_SekoPackageSettei_基礎単価検索機能設定.Setパラメータセンタ設定(row)
                        Case "自動計上設定"
                            TabControl1.SelectedItem = tabItem_自動計上設定
                            Kihon_View_SekoPackageSettei_自動計上設定.Setパラメータセンタ設定(row)
                        Case "経費機能設定"
                            TabControl1.SelectedItem = tabItem_経費機能設定
                            Kihon_View_SekoPackageSettei_経費機能設定.Setパラメータセンタ設定(row)
                        Case "設計書比較設定"
                            TabControl1.SelectedItem = tabItem_設計書比較設定
                            Kihon_View_SekoPackageSettei_設計書比較設定.Setパラメータセンタ設定(row)
                        Case "単価表機能設定"
                            TabControl1.SelectedItem = tabItem_単価表機能設定
                            Kihon_View_SekoPackageSettei_単価表機能設定.Setパラメータセンタ設定(row)
                        Case "直工機能設定"
                            TabControl1.SelectedItem = tabItem_直工機能設定
                            Kihon_View_SekoPackageSettei_直工機能設定.Setパラメータセンタ設定(row)
                        ' 明細プロパティ is accepted without action, so neither the tab selection nor any
                        ' grid changes.
                        Case "明細プロパティ"

                        Case "設計書明細自動判定設定"
                            TabControl1.SelectedItem = tabItem_設計書明細自動判定設定
                            Kihon_View_SekoPackageSettei_設計書明細自動判定.Setパラメータセンタ設定(row)
                        Case "基礎単価機能設定"
                            TabControl1.SelectedItem = tabItem_基礎単価機能設定
                            Kihon_View_SekoPackageSettei_基礎単価機能設定.Setパラメータセンタ設定(row)
                        Case "施工パッケージ設定"
                            TabControl1.SelectedItem = TabItem_施工P
                            Kihon_View_SekoPackageSettei_施工P設定.Setパラメータセンタ設定(row)
                        Case "基本入力設定"
                            TabControl1.SelectedItem = TabItem_基本入力設定
                            Kihon_View_SekoPackageSettei_基本入力設定.Setパラメータセンタ設定(row)
                        Case "損料単価機能設定"
                            TabControl1.SelectedItem = tabItem_損料単価機能設定
                            Kihon_View_SekoPackageSettei_損料単価機能設定.Setパラメータセンタ設定(row)
                        Case "自動読込設定"
                            TabControl1.SelectedItem = tabItem_自動読込設定
                            Kihon_View_SekoPackageSettei_自動読込設定.Setパラメータセンタ設定(row)
                        Case "内訳表機能設定"
                            TabControl1.SelectedItem = tabItem_内訳表機能設定
                            Kihon_View_SekoPackageSettei_内訳表機能設定.Setパラメータセンタ設定(row)
                        Case "テーブルパラメータ"
                            TabControl1.SelectedItem = TabItem_テーブルパラメータ
                            Kihon_View_SekoPackageSettei_テーブルパラメータ.Setパラメータセンタ設定(row)
                        Case "システム"
                            TabControl1.SelectedItem = TabItem_システム
                            Kihon_View_SekoPackageSettei_システム.Setパラメータセンタ設定(row)
                        Case Else
                            ' An unrecognised group is raised as an error and ends in the Catch
                            ' below, which shows it in an error message box.
                            Throw New ArgumentException(strSetteiGroup & "は未対応のパラメータセンタ設定のタイプです。")
                    End Select
                End If
            Else
                If String.IsNullOrWhiteSpace(strMessage) Then
                    strMessage = "該当の項目は見つかりませんでした。"
                End If
                MessageBox.Show(Me, strMessage, "確認")
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "確認", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Search is enabled only while the box holds non-blank text, so both the button and Enter do
    ''' nothing on an empty box.
    ''' </summary>
    Private Sub CanKensakuCommandExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If String.IsNullOrWhiteSpace(TextBox_Kensaku.Text) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub


    ''' <summary>
    ''' This handler is wired to KeyDown. Enter with no modifiers runs the search with the text box
    ''' as source, so the routed command bubbles up to this window's binding. CanExecute is checked
    ''' first, so blank text does nothing, and any exception is swallowed.
    ''' </summary>
    Private Sub TextBox_Kensaku_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox_Kensaku.KeyDown
        Try
            If e.Key = Key.Return OrElse e.Key = Key.Return Then
                If e.KeyboardDevice.Modifiers = 0 Then
                    If _commandKensaku IsNot Nothing AndAlso _commandKensaku.CanExecute(Nothing, e.Source) Then _commandKensaku.Execute(Nothing, e.Source)
                End If
            End If
        Catch ex As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Search state kept between searches and reset whenever the keyword text changes.
    ''' </summary>
    Private _KensakuRow As Integer
    Dim _dicKensakuCount As Dictionary(Of String, Integer)
    Dim _lstItemAll As List(Of Row_Settei_Base)

    ''' <summary>
    ''' Any edit to the keyword clears the ViewModel's search state and these fields, so nothing
    ''' from the previous keyword carries into the next search. A failure in KensakuClear is
    ''' swallowed, and the fields are reset anyway.
    ''' </summary>
    Private Sub TextBox_Kensaku_TextChanged(sender As Object, e As TextChangedEventArgs) Handles TextBox_Kensaku.TextChanged
        Try
            Dim vm As ViewModel_パラメータセンタ設定一覧 = TryCast(Me.DataContext, ViewModel_パラメータセンタ設定一覧)

            If vm IsNot Nothing Then
                vm.KensakuClear()
            End If
        Catch ex As Exception

        End Try

        _KensakuRow = 0
        If _dicKensakuCount IsNot Nothing Then _dicKensakuCount.Clear()

        If _lstItemAll IsNot Nothing Then
            _lstItemAll.Clear()
            _lstItemAll = Nothing
        End If
    End Sub
End Class
