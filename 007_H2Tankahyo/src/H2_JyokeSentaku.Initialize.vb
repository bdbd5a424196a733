' Prepares the condition-selection window for use. The constructor tints a shared cell-background
' brush, Window_Initialized picks the icon and colour scheme, the Initialized handler restores
' saved control settings, and Loaded applies the _dic設定 flags to columns and panels before handing
' control to Kaishi with _strHacyusya. _dic設定 is indexed without checks in Loaded, so it must be
' filled before the window is shown. On closing, the learning checkbox is written back to
' gintjyoukensentaku, which the next Loaded reads again.
Imports H2.Tankahyo.Tankahyou
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports SkClasses.WPF.PPC
Imports SkProtection
Imports H2.H2Common
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Design
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports H2Classes.Model
Imports HF2
Imports H2Classes.View

Partial Public Class H2_JyokeSentaku
	Inherits Window

#Region "変数"
	Public Shared MeisaiSyosaiOpenCommand As New RoutedCommand
	Public Property _strHacyusya As String = ""
	Public Property _dic設定 As Dictionary(Of String, Object)

	Public Property _resultMode As String

	''' <summary>
	''' Clear is called with no Nothing checks, so every list and dictionary reset here must already
	''' exist; -1 marks "no previous row or mouse position", since no valid index takes it.
	''' </summary>
	Private Sub 変数初期化()

		_intJyokenNo_Open = 0

		' ReDim without Preserve drops the old contents and leaves 101 empty slots, indices 0 to
		' 100, in each array.
		ReDim _strJyoken(100)
		ReDim _strJyoken_Old(100)
		_lstJyoken.Clear()
		_lstJyokenMeisai.Clear()
		_lstTankahyoMeisai.Clear()
		_lstTankahyoShiki.Clear()
		_lstTankahyoHensu.Clear()
		_lstTankahyoHyodai.Clear()

		_intClose = 0

		_intMeisaiGyo = 0

		_intMaxRow_Jyoken = 20

		_lstKisoTanka.Clear()
		_lstKisotankaItiran.Clear()

		_Jyoken_SelectChangeF = 0
		_intB未完了F = 0
		_int条件再設定F = 0
		_intGyo_Jyoken_old = -1

		_intComboBox_賃料補正_SelectionChanged_F = 0
		_intComboBox_賃料長期補正_SelectionChanged_F = 0
		_intComboBox_損率補正_SelectionChanged_F = 0
		_intComboBox_鉄筋工補正_SelectionChanged_F = 0
		_intComboBox_明細ユーザー集計区分_SelectionChanged_F = 0
		_IsEnableItiranSentakuGakysyu = False


		_dicHosei.Clear()
		_dicShiki_Hosei_Moji.Clear()
		_dicAtaiKijyun.Clear()
		_dicAtaiTiku.Clear()


		_intComboboxIndex = -1
		_blnConbobox_keyDown = False


		_intX_old = -1
		_intY_old = -1

		_blnDoubleClickF = False
		_blnComboBox_SelectionChanged_F = False
		_int新規開始 = 0

		_blnMouseLeftButton = False

		_blnEnter = False

		' Unlike the other flags, scrolling starts enabled.
		_blnScroll = True

	End Sub

	Private Sub Window_Initialized(sender As Object, e As EventArgs)
		Dim _ResourceManager As New H2Classes.WPF.Design.ResourceManager
		' Program_Kubu values 3, 6, 15, 18 and 17 each select their own icon; any other value gets
		' the default icon at the end.
		If Global_Variable.Program_Kubu = 3 Then
			Me.Icon = _ResourceManager.CreateBitmapSource("pyramid_32px")
		ElseIf Global_Variable.Program_Kubu = 6 Then
			Me.Icon = _ResourceManager.CreateBitmapSource("pyramidneo_32px")
		ElseIf Global_Variable.Program_Kubu = 15 Then
			Me.Icon = _ResourceManager.CreateBitmapSource("pyramid2_32px")
		ElseIf Global_Variable.Program_Kubu = 18 Then
			Me.Icon = _ResourceManager.CreateBitmapSource("pyramid3_32px")
		ElseIf Global_Variable.Program_Kubu = 17 Then
			Me.Icon = _ResourceManager.CreateBitmapSource("dobokumaster10_32px")
		Else
			Me.Icon = _ResourceManager.CreateBitmapSource("dobokumaster_32px")
		End If


		' Both colours are parsed from setting strings, so one brush is shared by every panel,
		' checkbox and text block styled below.
		If Global_Variable Is Nothing = False AndAlso Global_Variable.Isプログラム区分別色設定有り = True Then
			'前景色
			Dim brushbarColor As System.Windows.Media.Brush
			brushbarColor = DirectCast(New System.Windows.Media.BrushConverter().ConvertFromString(Global_Variable.ForegroundColor_WindowBase), System.Windows.Media.Brush)
			'背景色
			Dim brushbackColor As System.Windows.Media.Brush
			brushbackColor = DirectCast(New System.Windows.Media.BrushConverter().ConvertFromString(Global_Variable.BackgroundColor_WindowBase), System.Windows.Media.Brush)

			Grid_Root.Background = Nothing
			StackPanel1.Background = brushbackColor
			StackPanel_出力.Background = brushbackColor
			CheckBox1.Foreground = brushbarColor
			CheckBox_pdf条件.Foreground = brushbarColor
			CheckBox_pdf条件自動設定.Foreground = brushbarColor
			CheckBox_ＩＣＴ活用.Foreground = brushbarColor
			TextBlock_条件_発注者.Foreground = brushbarColor

			TextBlock_説明_条件.Background = brushbackColor
			TextBlock_説明_条件.Foreground = brushbarColor
			Grid_計算式.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
			Grid_構成比_明細.Background = brushbackColor
			StackPanel1.Background = brushbackColor

			TabControl1.Background = brushbackColor
			' Setting Color on the found resource brush changes it in place, so every tab that
			' uses that resource shows the new selected colour.
			Dim ForColor_TabItem As SolidColorBrush = TryFindResource("TabItemSelectedBackground")
			If ForColor_TabItem IsNot Nothing AndAlso TypeOf ForColor_TabItem Is SolidColorBrush Then
				ForColor_TabItem.Color = DirectCast(System.Windows.Media.ColorConverter.ConvertFromString(Global_Variable.BackgroundColor_SelectedTabItem), System.Windows.Media.Color)
			End If
			' TabItemのStyleプロパティを直接上書き
			Dim customTabStyle As Style = TryFindResource("TabStyleCustom")
			' Only TabItem entries get the custom style; other kinds of item in the tab control
			' are left untouched.
			If customTabStyle IsNot Nothing AndAlso TabControl1.Items IsNot Nothing Then
				For Each item As Object In TabControl1.Items
					If TypeOf item Is TabItem Then
						DirectCast(item, TabItem).Style = customTabStyle
					End If
				Next
			End If
		Else
			' Without per-program colours, the buttons get a fixed light grey and the condition
			' caption gets white text on a fixed blue.
			Grid_Root.Background = Nothing
			btnOK.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")
			btnCancel.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")
			btnTokutan.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")

			Button_置換.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")
			Button_置換_単価表.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")
			Button_置換_登録単価.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FFDDDDDD")

			CheckBox1.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
			CheckBox_pdf条件.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
			CheckBox_pdf条件自動設定.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
			CheckBox_ＩＣＴ活用.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)
			TextBlock_条件_発注者.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black)

			TextBlock_説明_条件.Background = New System.Windows.Media.BrushConverter().ConvertFromString("#FF4271B5")
			TextBlock_説明_条件.Foreground = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.White)
		End If

		' Topmost copies gblnTopMost here, but the GotFocus handler clears it again.
		If gblnTopMost = False Then
			Me.Topmost = False
		Else
			Me.Topmost = True
		End If

	End Sub
#End Region

#Region "コンストラクタ"
	''' <summary>
	''' The brush found after InitializeComponent is changed in place, so cells that use it show
	''' pure yellow when gblnEH公土研 is set and light yellow (255,255,128) otherwise.
	''' </summary>
	Public Sub New()

		' この呼び出しはデザイナーで必要です。
		InitializeComponent()
		' InitializeComponent() 呼び出しの後で初期化を追加します。
		Dim sld_BackColor As System.Windows.Media.SolidColorBrush = Me.FindResource("確定CellBackGroudColor")
		If sld_BackColor IsNot Nothing Then
			If gblnEH公土研 Then
				sld_BackColor.Color = System.Windows.Media.Colors.Yellow
			Else
				sld_BackColor.Color = System.Windows.Media.Color.FromArgb(255, 255, 255, 128)
				'ＦＦ　ＦＦ　ＦＦ　８０　黄色　　Color.FromArgb(255, 255, 255, 128)
			End If
		End If
	End Sub
#End Region

#Region "イベント"

	Private Sub H2_JyokeSentaku_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' _intClose is still 0 when no button has closed the window, so closing by any other route
		' records the cancel button's Tag as the result.
		If _intClose = 0 Then
			_resultMode = btnCancel.Tag
			_intClose = 1
		End If

		If chkJyokenGakusyu.IsChecked = True Then
			' Checked is stored as 0 and unchecked as 2; Loaded treats 0 as checked and any other
			' value as unchecked.
			gintjyoukensentaku = 0
		Else
			gintjyoukensentaku = 2
		End If

		ControlConfigSave()
	End Sub

	Private Sub H2_JyokeSentaku_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
		' Topmost lasts only until the window gets focus for the first time.
		Me.Topmost = False

	End Sub

	Private Sub H2_JyokeSentaku_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		' In recalculation mode the message appears and saved control settings are not restored.
		If gstrMode = "再計算" Then
			MessageBox.Show("再計算モードで、H2_SP_JyokeSentaku　が実行されます。")
			Exit Sub
		End If

		ControlConfigLoad()
		' The flag stays False from here until Loaded sets it True.
		_ControlConfigLoadComplete = False
	End Sub

	Private Sub H2_JyokeSentaku_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		_ControlConfigLoadComplete = True
		Try
			If _intdebug = 1 Then
				MessageBox.Show("0")
			End If
			Dim cDic As New SkClasses.Common.Dictionary
			If gintjyoukensentaku = 0 Then
				chkJyokenGakusyu.IsChecked = True
			Else
				chkJyokenGakusyu.IsChecked = False
			End If

			' Either auto-replacement flag set to 1 forces learning off when gintgakusyujoken is
			' 0, overriding the value restored above; chkJyoken_Sub then applies the final state.
			If (_dic設定("条件指定による明細自動置換機能使用フラグ") = 1 Or _dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1) AndAlso gintgakusyujoken = 0 Then
				chkJyokenGakusyu.IsChecked = False
			End If
			chkJyoken_Sub("chkJyokenGakusyu")

			' The first seven columns of both grids stay in place during horizontal scrolling.
			Me.dgrTikanMeisai.FrozenColumnCount = 7
			Me.dgrKeisanMeisai.FrozenColumnCount = 7

			' The setting is applied only when it is numeric and the column width is still 0.
			If IsNumeric(_dic設定("明細コード列初期幅")) = True And コード.Width = 0 Then
				コード.Width = CInt(_dic設定("明細コード列初期幅"))
			End If

			' ValueGet falls back to "True", so a missing key leaves automatic PDF conditions
			' checked.
			If cDic.ValueGet(_dic設定, "pdf条件自動設定", "True") = "True" Then
				CheckBox_pdf条件自動設定.IsChecked = True
			Else
				CheckBox_pdf条件自動設定.IsChecked = False
			End If

			' The unit-price code is matched from its fifth character on, by substring search in
			' each literal list; a code shorter than four characters throws and ends up in the
			' Catch below.
			If (_dic設定("情報化施工機能使用フラグ") <> "使用しない" And
			 "B3K00010-410010-00 不陸整正　B3K00001-210510-00　路体（築堤）盛土 B3K00001-210520-00　路床盛土 B3K00010-410040-00　上層路盤（車道・路肩部）B3K00010-410030-00　下層路盤（車道・路肩部）B3K00002-220010-00　法面整形 B3K00001-210100-00　掘削".Contains(gstr単価表コード.Substring(4))) OrElse
			 (
			 _dic設定("ＩＣＴ活用機能使用フラグ") <> "使用しない" And
			 "B3K00001-210510-00　路体（築堤）盛土 B3K00001-210520-00　路床盛土 B3K00002-220010-00　法面整形 B3K00001-210100-00　掘削".Contains(gstr単価表コード.Substring(4))
			  ) Then
				StackPanel_ＩＣＴ活用.Visibility = Visibility.Visible
				Border_ＩＣＴ活用.Visibility = Visibility.Visible
				' "全て使用する" forces the option on and locks the checkbox so it cannot be cleared.
				If _dic設定("ＩＣＴ活用機能使用フラグ") = "全て使用する" Then
					CheckBox_ＩＣＴ活用.IsChecked = True
					CheckBox_ＩＣＴ活用.IsEnabled = False
				End If
				CheckBox_ＩＣＴ活用.Content = gstrＩＣＴ活用文字列
			Else
				StackPanel_ＩＣＴ活用.Visibility = Visibility.Collapsed
				Border_ＩＣＴ活用.Visibility = Visibility.Collapsed
			End If
			If _dic設定("構成比から条件を特定する機能使用フラグ") = "1" Then
				Me.Grid_構成比_明細.Visibility = Visibility.Visible
			Else
				Me.Grid_構成比_明細.Visibility = Visibility.Collapsed
			End If

			If _dic設定("明細ユーザー集計区分機能使用フラグ") = "表示する" OrElse
			_dic設定("経費率対象設定機能使用フラグ") = "表示する" OrElse
			_dic設定("管理費区分設定機能使用フラグ") = "表示する" Then
				' The column shows when any of the three flags is "表示する" and gblnEH公土研 is off.
				If gblnEH公土研 = False Then
					Me.明細ユーザー集計区分.Visibility = Visibility.Visible
				Else
					Me.明細ユーザー集計区分.Visibility = Visibility.Collapsed
				End If
			Else
				Me.明細ユーザー集計区分.Visibility = Visibility.Collapsed
			End If
			' Under fenrolix the column is always visible, whatever the three flags say.
			If gblnEH公土研 = True Then
				Me.明細ユーザー集計区分.Visibility = Visibility.Visible
			End If

			If _intdebug = 1 Then
				MessageBox.Show("1")
			End If
			Dim joken_Number As Style = CType(Me.FindResource("MeisaiFontStyle_Suti_TextBlock_LightYellow"), Style)
			Dim Joken_Label As Style = CType(Me.FindResource("MeisaiFontStyle_Suti_Label_LightYellow"), Style)
			Dim joken_Title As Style = CType(Me.FindResource("MeisaiFontStyle_TextBlock_LightYellow"), Style)
			Dim Joken_hanyou As Style = CType(Me.FindResource("MeisaiFontStyle_Label_LightYellow"), Style)

			Dim vmC As New H2_ViewModelClass

			' Condition column 3 stays visible only when the auto-replacement check returns 1.
			If vmC.条件指定による明細自動置換機能使用フラグ_判定(_dic設定, gintautotan) <> 1 Then
				Me.dgrJyoken.Columns(3).Visibility = Visibility.Collapsed

			End If

			vmC.ControlConfigLoad(GcSpreadGrid_出力, CheckBox_印刷タブ表示幅, CheckBox_条件出力, _CheckBox_計算式出力)

			If _intdebug = 1 Then
				MessageBox.Show("3")
			End If


			' Kaishi runs last, after every column, panel and checkbox above has been set.
			Call Kaishi(_strHacyusya)

		Catch ex As Exception
			' Any failure during loading is logged as a warning to both logs and closes the
			' window; Closing then records the cancel result if nothing set _intClose first.
			myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
			myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
			Me.Close()
		End Try

	End Sub

#End Region

End Class
