' Controls the design-document reading tab and the auto-read result panel in the basic-info
' window, and opens the dialog for editing the auto-read settings. KihonJohoYomikomi環境構築 sets the
' tab's visibility from the license flag, the presence of xdoc2txt.exe under the system path and
' the environment-settings view model. It then decides whether the auto-read result panel starts
' shown. 自動読込み結果表示切替 applies that choice, with a separate layout branch when IsLayout_IH is true.
' KihonJohoYomikomiSettei loads the current settings into a view model, shows the dialog, and
' writes an accepted result back into the shared environment settings.
Imports H2.Kihon
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.Design
Imports SkClasses.Common
Imports SkClasses.WPF
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Interop

Partial Public Class Kihon_View
    Inherits System.Windows.Window


    '2023/3/13追加


    Public Property 自動リンク機能 As Boolean
        Get
            Return _自動リンク機能
        End Get
        Set(value As Boolean)
            _自動リンク機能 = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _bln画像読込, so code that reads that field directly sees whatever this setter stored.
    ''' </summary>
    Public Property 画像読込権限 As Boolean
        Get
            Return _bln画像読込
        End Get
        Set(value As Boolean)
            _bln画像読込 = value
        End Set
    End Property

    Private Sub KihonJohoYomikomi環境構築()
        '基本情報の「設計書読込」のタブの施工パッケージ設定ボタン表示処理
        ''ライセンスIDチェック
        If Not Gloval_Protect Is Nothing AndAlso Gloval_Protect.ProYomi = 1 AndAlso System.IO.File.Exists(IO.Path.Combine(Global_Variable.System_Path, "xdoc2txt", "xdoc2txt.exe")) Then
            ' Reached only when ProYomi is 1 and the xdoc2txt executable exists; without
            ' environment settings the display flag cannot be read, so the tab stays hidden.
            If _Kihon_ViewModel._ViewModel_環境設定 Is Nothing Then
                '2024/8/6_環境設定がないので「非表示」
                Tab_設計書読込.Visibility = Visibility.Collapsed
            Else
                If _Kihon_ViewModel._ViewModel_環境設定.基本入力設計書読込表示 Then
                    Tab_設計書読込.Visibility = Visibility.Visible
                Else
                    Tab_設計書読込.Visibility = Visibility.Collapsed
                End If
            End If
        Else
            ''設計書読込を非表示=読み込み中止の場合、PDF読込タブは非表示
            Me.Group9_2.Visibility = Visibility.Collapsed
            ' When the license or executable check fails, Group9_2 is hidden along with the tab.
            Me.Tab_設計書読込.Visibility = Visibility.Collapsed
        End If

        '' 読込結果の表示＝OP時に自動表示
        If _bln自動読込結果表示 Then
            自動読込み結果表示切替(_bln自動読込結果表示)
            ' Selects the second tab, then exits so the change-mode check below cannot switch the
            ' panel back off.
            TabControl_設定内容表示.SelectedIndex = 1
            Exit Sub
        End If
        ' In change mode the panel opens only when the stored auto-read basic info is non-blank;
        ' new mode, or blank info, falls through to hiding it.
        If _表示モード_新規or変更 = False Then
            '' 変更の時、自動読込基本情報がある場合のみ自動読込結果を表示する
            If Not String.IsNullOrWhiteSpace(_Kihon_ViewModel.T030_設計書インスタンス._T030_設計書.T030_M900_自動読込基本情報) Then
                自動読込み結果表示切替(True)
                Exit Sub
            End If
        End If
        自動読込み結果表示切替(False)
    End Sub

    Private Sub 自動読込み結果表示切替(bln表示 As Boolean)
        ' The IH layout hides the settings tab item, shows the checkbox instead of both buttons,
        ' and sizes the row from a separate environment flag.
        If IsLayout_IH() Then
            '' 2024/10/19 クラフト向けレイアウト時
            If bln表示 Then
                ''設定ValueタブをOPする時[初期値：OP時に自動で表示]
                TabControl_設定内容表示.Visibility = Visibility.Visible
                TabControl_設定内容表示.Margin = New Thickness(0, 0, 5, -2)
                GCSpreadGrid_自動読込値表示.Margin = New Thickness(5, -3, 5, -3)
                GCSpreadGrid_設定内容表示.Visibility = Visibility.Hidden
                TabControl_設定内容表示.SelectedIndex = 1
                Button_YomikomiVisible.Visibility = Visibility.Collapsed
                Button_YomikomiVisible2.Visibility = Visibility.Collapsed
                Checkbox_YomikomiVisible2.Visibility = Visibility.Visible
                tabitem_setteinaiyou.Visibility = Visibility.Collapsed
                ' TryFindResource returns Nothing when the style is missing, and the tab item then
                ' keeps its current style.
                Dim 設定Value用タブItemStyle = TryCast(Me.TryFindResource("TabItemStyle_設定内容_NoHeader"), Style)
                If Not 設定Value用タブItemStyle Is Nothing Then
                    tabitem_yomikomi.Style = 設定Value用タブItemStyle
                End If
                ' The row is 70 high only when IH_PDFYomikomiValueVisble is set; otherwise it is
                ' collapsed to 0.
                If _Kihon_ViewModel._ViewModel_環境設定 IsNot Nothing AndAlso _Kihon_ViewModel._ViewModel_環境設定.IH_PDFYomikomiValueVisble Then
                    '' 初期表示で値を表示する場合
                    RowDefinition_設定内容.Height = New GridLength(70)
                Else
                    If RowDefinition_設定内容.Height.Value <> 0 Then
                        RowDefinition_設定内容.Height = New GridLength(0)
                    End If
                End If
            Else
                ' Hiding in the IH layout only collapses the row; the tab control's own visibility
                ' is left unchanged.
                If RowDefinition_設定内容.Height.Value <> 0 Then
                    RowDefinition_設定内容.Height = New GridLength(0)
                End If
            End If
        Else
            If bln表示 Then
                ''設定内容を変更した時
                TabControl_設定内容表示.Visibility = Visibility.Visible
                ' Outside the IH layout, showing the panel gives a row height of 110 and a minimum
                ' window height of 630; hiding it gives 100 and 600.
                RowDefinition_設定内容.Height = New GridLength(110)
                GCSpreadGrid_設定内容表示.Visibility = Visibility.Hidden
                Me.MinHeight = 680 - 50
            Else
                TabControl_設定内容表示.Visibility = Visibility.Collapsed
                RowDefinition_設定内容.Height = New GridLength(100)
                GCSpreadGrid_設定内容表示.Visibility = Visibility.Visible
                Me.MinHeight = 680 - 80
            End If
        End If
    End Sub
    Private Sub KihonJohoYomikomiSettei()
        '' 読込項目の設定を行うDB Table="T099_施工パッケージ設定"
        Dim _施工パッケージ設定Vm = New H2Classes.ViewModel.ViewModel_KihonYomikomiSettei
        Try
            _施工パッケージ設定Vm.Creat施工パッケージ設定テンプレートCollection() '' テンプレートを生成する

            ' The exception is caught below and logged, so missing settings only mean the dialog
            ' never opens.
            If _Kihon_ViewModel Is Nothing OrElse _Kihon_ViewModel._ViewModel_環境設定 Is Nothing OrElse _Kihon_ViewModel._ViewModel_環境設定._環境設定 Is Nothing Then
                Throw New ArgumentException("環境設定が作成されていません。")
            End If

            '' 設定をLoadする=メモリ(環境設定.施工パッケージ設定)　or? DB
            _施工パッケージ設定Vm.Load施工パッケージ設定(_Kihon_ViewModel._ViewModel_環境設定._環境設定.設計書自動読込設定)

            Dim _Kihon_View_SekoPackageSettei = New Kihon_View_SekoPackageSettei(_施工パッケージ設定Vm)
            _Kihon_View_SekoPackageSettei.Title = "設計書自動読込の機能設定"
            ' ShowDialog returns a nullable Boolean, so closing or cancelling the dialog leaves
            ' the stored settings unchanged.
            If _Kihon_View_SekoPackageSettei.ShowDialog = True Then
                '' ユーザー設定でDB更新された時
                _Kihon_ViewModel._ViewModel_環境設定._環境設定.設計書自動読込設定 = _Kihon_View_SekoPackageSettei.施工パッケージ設定
                ' Re-reads the display flag so that a toggle made in the dialog takes effect on
                ' the tab immediately.
                If _Kihon_ViewModel._ViewModel_環境設定.基本入力設計書読込表示 Then
                    Tab_設計書読込.Visibility = Visibility.Visible
                Else
                    Tab_設計書読込.Visibility = Visibility.Collapsed
                End If
            End If
        Catch ex As Exception
            ' Only the message is logged, as a warning; the window stays open and the settings
            ' stay unchanged.
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
End Class
