Option Strict Off
Option Explicit On

Imports H2Classes.Model
Imports H2.Kihon.Module.CommonModule
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Global.SkInfo
Imports H2.PDFConv

''' <summary>
''' 基本設定画面のクラス
''' </summary>
''' <remarks></remarks>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class d
    Inherits System.Windows.Window
    Implements IDisposable, System.Windows.Markup.IComponentConnector

#Region "Property"

    Private Global_CultureInfo As System.Globalization.CultureInfo

    ''' <summary>
    ''' Boolean fields start as False until code assigns them, so each of these flags reads
    ''' False on a new instance.
    ''' </summary>
    Private FlgInsatsuUC_IsLoaded As Boolean

    Private _bln画像読込 As Boolean

    Private _bln広島市単価契約自動読込実行 As Boolean

    Private _blnTestModeJidoKeijo As Boolean

    Private _strTestModeCsvPath As String

    Private _PDF変換システム As String

#End Region

#Region "Event"

#End Region

#Region "Variable"

#End Region

#Region "RoutedCommand"
    Private _cmndPreviewCommand As System.Windows.Input.RoutedCommand
    Private _cmndPreviewBackCommand As System.Windows.Input.RoutedCommand
    Private _cmndToChokoCommand As System.Windows.Input.RoutedCommand
    Private _cmndToGasanCommand As System.Windows.Input.RoutedCommand

#End Region

#Region "Variable"

    Private _motoTabItem As System.Windows.Controls.TabItem
    ''' <summary>
    ''' An array field starts as Nothing. Using For Each or Length on it throws until it has
    ''' been assigned.
    ''' </summary>
    Private _lstVisibleKomoku As String()
    Private 前回選択帳票パターンID As String
    Private blnComboBox_TankaTekiyoubi切り替え中 As Boolean
    Private blnComboBox_週休2日の補正_切り替え中 As Boolean
    Private _bln歩掛年度_MouseUp_無効 As Boolean
    Private _bln自動積算権限 As Boolean
    Private _自動読込権限 As Boolean
    Private _自動リンク機能 As Boolean

#End Region

#Region "RoutedCommand"


#End Region

#Region "RoutedUICommand"

#End Region

#Region "Variable"


#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' System.Windows.Window has no Dispose of its own, and closing the window does not call
    ''' the Dispose declared for IDisposable here, so whoever owns the window has to call it.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

#End Region

#Region "Controls"

    ''' <summary>
    ''' WithEvents fields bind Handles clauses to whatever object the field holds at the moment.
    ''' Assigning another control moves the handlers to it, and setting Nothing detaches them.
    ''' Kihon_View is typed as this same window class.
    ''' </summary>
    Friend WithEvents Kihon_View As d

    Friend WithEvents Ribbon As Microsoft.Windows.Controls.Ribbon.Ribbon

    Friend WithEvents RibbonToggleButton_RibbonMini As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton

    Friend WithEvents Tab_設定 As Microsoft.Windows.Controls.Ribbon.RibbonTab

    Friend WithEvents Group2_3 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_施工P設定 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group_表示設定 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_表示設定 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group_機能設定 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_機能設定 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents RibbonButton_複数設計書 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group2_6 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_暗証番号 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Tab_変更出来高設計 As Microsoft.Windows.Controls.Ribbon.RibbonTab

    Friend WithEvents Group1_5 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_積算追加 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents RibbonButton_積算削除 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group_設計書入力モード As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents Tab_履歴 As Microsoft.Windows.Controls.Ribbon.RibbonTab

    Friend WithEvents Group1_6 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents Group9_1 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    ''' <summary>
    ''' This is a plain WPF Button despite the RibbonButton prefix. Ribbon-only members such as
    ''' Label and SmallImageSource are not available on it.
    ''' </summary>
    Friend WithEvents RibbonButton_単価の種類_単価名の一覧確認 As System.Windows.Controls.Button

    Friend WithEvents Group9_2 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton設計書読込設定 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group9_3 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents Tab_保守 As Microsoft.Windows.Controls.Ribbon.RibbonTab

    Friend WithEvents Group2_2 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_発注者マスター保守 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents RibbonButton_計算設定マスター保守 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group2_4 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_設定保存 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Group2_5 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton_旧単価パターン読込 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents GroupPDF_1 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton設計書読込 As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents CheckBox_自動読込次回表示しない As System.Windows.Controls.CheckBox

    Friend WithEvents Tab10 As Microsoft.Windows.Controls.Ribbon.RibbonTab

    Friend WithEvents Group10_1 As Microsoft.Windows.Controls.Ribbon.RibbonGroup

    Friend WithEvents RibbonButton基本入力マニュアル As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents RibbonButtonマニュアル As Microsoft.Windows.Controls.Ribbon.RibbonButton

    Friend WithEvents Grid_root As System.Windows.Controls.Grid

    Friend WithEvents RowDefinition_切替 As System.Windows.Controls.RowDefinition

    Friend WithEvents TabItem_OffsetDummy As System.Windows.Controls.TabItem

    Friend WithEvents Grid_KojiInfo As System.Windows.Controls.Grid

    Friend WithEvents Grid_総括情報_左 As System.Windows.Controls.Grid

    Friend WithEvents Label_Haccyuusya As System.Windows.Controls.Label

    Friend WithEvents Label_KeisanSettei As System.Windows.Controls.Label

    Friend WithEvents TextBlock_計算設定_Message As System.Windows.Controls.TextBlock

    Friend WithEvents Label_BugakariNengetu As System.Windows.Controls.Label

    Friend WithEvents TextBlock_歩掛年度_Message As System.Windows.Controls.TextBlock

    Friend WithEvents Label_TankaTekiyoubi As System.Windows.Controls.Label

    Friend WithEvents TextBlock_単価適用日 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_単価適用日_Message As System.Windows.Controls.TextBlock

    Friend WithEvents Label_TankaChiku As System.Windows.Controls.Label

    Friend WithEvents TextBlock_単価地区 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_単価地区_Message As System.Windows.Controls.TextBlock

    ''' <summary>
    ''' A plain WPF ComboBox, unlike Select_View_ComboBox_単価地区 below, so only the standard
    ''' ComboBox members and events apply.
    ''' </summary>
    Friend WithEvents Select_View_ComboBox_単価地区2 As System.Windows.Controls.ComboBox

    Friend WithEvents Image_Haccyuusya As System.Windows.Controls.Image

    Friend WithEvents Image_計算設定 As System.Windows.Controls.Image

    Friend WithEvents ToolTip_計算設定 As System.Windows.Controls.ToolTip

    Friend WithEvents ToolTip_TextBlock_計算設定 As System.Windows.Controls.TextBlock

    Friend WithEvents Image_単価地区 As System.Windows.Controls.Image

    Friend WithEvents Image_歩掛年度 As System.Windows.Controls.Image

    ''' <summary>
    ''' Typed as a TextBlock, whereas ToolTip_計算設定 is a ToolTip control. ToolTip members cannot
    ''' be used through this field.
    ''' </summary>
    Friend WithEvents ToolTip_歩掛年度 As System.Windows.Controls.TextBlock

    Friend WithEvents Image_TankaSyousaiSettei_Sonryou As System.Windows.Controls.Image

    Friend WithEvents Button_BukaSyosai As System.Windows.Controls.Button

    Friend WithEvents btnBukaSyosai_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents btnPrint_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents Button_発注者の説明 As System.Windows.Controls.Button

    Friend WithEvents Button_発注者の説明閉じる As System.Windows.Controls.Button

    Friend WithEvents TextBlock_歩掛年月日 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBox_施工パッケージ設定 As System.Windows.Controls.TextBox

    Friend WithEvents Label_経費区分 As System.Windows.Controls.Label

    Friend WithEvents TextBlock_経費区分 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_工事情報へ As System.Windows.Controls.Button

    Friend WithEvents TextBlock_週休2日の補正 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_YomikomiVisible As System.Windows.Controls.Button

    Friend WithEvents Grid_単価詳細設定 As System.Windows.Controls.Grid

    Friend WithEvents Grid_WebBrowzer As System.Windows.Controls.Grid

    Friend WithEvents Grid_Acordion As System.Windows.Controls.Grid

    ''' <summary>
    ''' WebView2 starts up asynchronously. CoreWebView2 stays Nothing until
    ''' EnsureCoreWebView2Async finishes or a Source is first loaded, so calls that go through
    ''' it before then fail.
    ''' </summary>
    Friend WithEvents WebBrowser_説明 As Microsoft.Web.WebView2.Wpf.WebView2

    Friend WithEvents TextBlock_未設定単価 As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_未登録単価使用 As System.Windows.Controls.TextBlock

    Friend WithEvents lbl権限無 As System.Windows.Controls.Label

    Friend WithEvents TextBlock_発注者と異なる As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_単価リスト絞る As System.Windows.Controls.TextBlock

    Friend WithEvents Button_Grid_単価詳細設定閉じる As System.Windows.Controls.Button

    Friend WithEvents TabItem_経費 As System.Windows.Controls.TabItem

    Friend WithEvents Grid_SyokeihiJyouhou As System.Windows.Controls.Grid

    Friend WithEvents ComboBox_Kousyu As System.Windows.Controls.ComboBox

    Friend WithEvents Label_Keihikubun As System.Windows.Controls.Label

    Friend WithEvents Image_Keihikubun As System.Windows.Controls.Image

    Friend WithEvents Label_Kousyu As System.Windows.Controls.Label

    Friend WithEvents Label_MaebaraiRitu As System.Windows.Controls.Label

    Friend WithEvents ComboBox_MaebaraiRitu As System.Windows.Controls.ComboBox

    Friend WithEvents Label_SekouChiikiHosei As System.Windows.Controls.Label

    Friend WithEvents ComboBox_SekouChiikiHosei As System.Windows.Controls.ComboBox

    Friend WithEvents Label_KeiyakuHosyouHosei As System.Windows.Controls.Label

    Friend WithEvents ComboBox_KeiyakuHosyouHosei As System.Windows.Controls.ComboBox

    Friend WithEvents GcSpreadGrid_経費条件 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid

    Friend WithEvents Grid_KoujiJyouhou As System.Windows.Controls.Grid

    Friend WithEvents Grid_工事情報 As System.Windows.Controls.Grid

    Friend WithEvents Image_CyouhyouPattern As System.Windows.Controls.Image

    Friend WithEvents ToolTip_帳票パターン As System.Windows.Controls.ToolTip

    Friend WithEvents ToolTip_TextBlock_帳票パターン As System.Windows.Controls.TextBlock

    Friend WithEvents Label_CyouhyouPattern As System.Windows.Controls.Label

    Friend WithEvents Button_印刷プレビュー入力 As System.Windows.Controls.Button

    Friend WithEvents Button_項目一覧入力 As System.Windows.Controls.Button

    Friend WithEvents Grid_工事情報_印刷プレビュー As System.Windows.Controls.Grid

    Friend WithEvents ScaleSlider1 As System.Windows.Controls.Slider

    Friend WithEvents ScrollViewer1 As System.Windows.Controls.ScrollViewer

    Friend WithEvents Grid_xlViewerParent As System.Windows.Controls.Grid

    Friend WithEvents Grid_工事費 As System.Windows.Controls.Grid

    Friend WithEvents TabControl_設定内容表示 As System.Windows.Controls.TabControl

    Friend WithEvents tabitem_setteinaiyou As System.Windows.Controls.TabItem

    Friend WithEvents tabitem_yomikomi As System.Windows.Controls.TabItem

    Friend WithEvents Grid_ChangeTabButton As System.Windows.Controls.Grid

    Friend WithEvents Button_BackStep As System.Windows.Controls.Button

    Friend WithEvents Image_BackStep As System.Windows.Controls.Image

    Friend WithEvents Button_NextStep As System.Windows.Controls.Button

    Friend WithEvents Image_NextStep As System.Windows.Controls.Image

    Friend WithEvents Image_Gasan As System.Windows.Controls.Image

    Friend WithEvents Button_GotoKeihi_IH As System.Windows.Controls.Button

    Friend WithEvents Image_GotoKeihi_IH As System.Windows.Controls.Image

    Friend WithEvents Button_GotoCyoko_IH As System.Windows.Controls.Button

    Friend WithEvents Image_GotoCyoko_IH As System.Windows.Controls.Image

    Friend WithEvents Button_Preview As System.Windows.Controls.Button

    Friend WithEvents TextBlock_Preview As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_Button_Preview As System.Windows.Controls.TextBlock

    Friend WithEvents Button_PreviewBack As System.Windows.Controls.Button

    Friend WithEvents Image_PreviewBack As System.Windows.Controls.Image

    Friend WithEvents Button_PreviewBack_Sokatu As System.Windows.Controls.Button

    Friend WithEvents Image_PreviewBack_Sokatu As System.Windows.Controls.Image

    Friend WithEvents Button_設定内容表示_閉じる As System.Windows.Controls.Button

    Friend WithEvents StackPanel_積算切替 As System.Windows.Controls.StackPanel

    Friend WithEvents Button_積算0 As System.Windows.Controls.Button

    Friend WithEvents TextBlock_積算0_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_積算0 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_積算1 As System.Windows.Controls.Button

    Friend WithEvents TextBlock_積算1_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_積算1 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_積算2 As System.Windows.Controls.Button

    Friend WithEvents TextBlock_積算2_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_積算2 As System.Windows.Controls.TextBlock

    Friend WithEvents Button_積算3 As System.Windows.Controls.Button

    Friend WithEvents TextBlock_積算3_ToolTip As System.Windows.Controls.TextBlock

    Friend WithEvents TextBlock_積算3 As System.Windows.Controls.TextBlock

    Friend WithEvents DockPanel1 As System.Windows.Controls.DockPanel

    Friend WithEvents StatusBar1 As System.Windows.Controls.Primitives.StatusBar

    Friend WithEvents Item1 As System.Windows.Controls.Primitives.StatusBarItem

    Friend WithEvents Item2 As System.Windows.Controls.Primitives.StatusBarItem

    Friend WithEvents Item3 As System.Windows.Controls.Primitives.StatusBarItem

    Friend WithEvents Button_YomikomiVisible2 As System.Windows.Controls.Button

    Friend WithEvents TextBlock_PopupMessage As System.Windows.Controls.TextBlock

    ''' <summary>
    ''' In the standard WPF IComponentConnector pattern, this flag stops InitializeComponent
    ''' from loading the markup a second time on the same instance.
    ''' </summary>
    Private _contentLoaded As Boolean

#End Region
End Class
