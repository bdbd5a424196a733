Imports System.Drawing
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Win.SKPDFViewer
Imports FarPoint.Win
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Windows.SpreadGrid
Imports Microsoft.Win32
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.SKReadDataClass
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkProtection.SkProtection
Imports System.IO.Path

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated>
Partial Public Class d
    Inherits System.Windows.Window
    Implements System.IDisposable
    Implements System.Windows.Markup.IComponentConnector
    Implements System.Windows.Markup.IStyleConnector

#Region " dll Import "

    ''' <summary>
    ''' Looks at the calling thread's queue without waiting and returns False when nothing matches,
    ''' so a loop over it ends once the queue is drained, unlike GetMessage which blocks. With hwnd
    ''' 0 it matches messages for every window of this thread. SetLastError lets
    ''' Marshal.GetLastWin32Error read the failure code right after the call.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="PeekMessage", SetLastError:=True)>
    Private Shared Function PeekMessage(ByRef lpMsg As System.Windows.Interop.MSG, hwnd As Integer, wMsgFilterMin As Integer, wMsgFilterMax As Integer, wRemoveMsg As _
                                                    PeekMsgOption) As Boolean
    End Function
    ''' <summary>
    ''' Passes a message taken by PeekMessage on to its window procedure. An input message such as
    ''' WM_LBUTTONUP that was removed with PM_REMOVE and not dispatched never reaches the control it
    ''' was meant for. The return value is whatever that window procedure returned.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="DispatchMessage", SetLastError:=True)>
    Private Shared Function DispatchMessage(ByRef lpMsg As System.Windows.Interop.MSG) As Integer
    End Function
    ''' <summary>
    ''' Win32 flag for wRemoveMsg. Set, it takes the message off the queue. Without it the message
    ''' stays queued, so the next peek sees the same message again.
    ''' </summary>
    Const PM_REMOVE As Integer = &H1
    ''' <summary>
    ''' Win32 message ids used as filter bounds. Passing the same id as both minimum and maximum
    ''' limits a peek to that one message, e.g. min = max = &amp;HF takes only paint requests.
    ''' </summary>
    Const WM_PAINT As Integer = &HF
    Const WM_LBUTTONUP As Integer = &H202
    ''' <summary>
    ''' WM_MOUSELEAVE is only sent to a window that asked for it through TrackMouseEvent.
    ''' </summary>
    Const WM_MOUSELEAVE As Integer = &H2A3
#End Region


#Region "    フィールド "

    Private _パターンID As String

    Private _パターン名 As String

    '                                データcolumn配列(未使用)                名称      Excel列No          初期非表示



    Private _コード付替パターンID As String




    '帳票選択コンボ用



    Private _intSakuseiF As Integer


    Private _intKeihiMeisaiJyun As Integer

    Private _intCodoTukekaeSaihyouji As Integer

#End Region

#Region "   プロパティ "

    ''' <summary>
    ''' Shared across every instance of this window, and it outlives any one window. A value left
    ''' here by a closed window is still seen by the next one.
    ''' </summary>
    Public Shared _strM015 As String

#End Region

#Region "   コンストラクタ "


    ''' <summary>
    ''' Shared paths, one per process. Every open instance of the window uses the same folders.
    ''' </summary>
    Public Shared gImagePath As String
    Public Shared gPreviewPath As String

    ''' <summary>
    ''' Shared like the paths above.
    ''' </summary>
    Public Shared gWorkPath As String

#End Region

    Private _intSekeisyoNo As Integer

    ''' <summary>
    ''' Declared As Object, so member access on these records is resolved at run time. A misspelled
    ''' member compiles and then fails only when the line runs.
    ''' </summary>
    Private _recU030_Kijyun As Object
    Private _recU030_Taisyo As Object


#Region "Previewtest"
#End Region


#Region "   設計書行追加メニュー用の変数 "

    Private _intPopUpmenyuGyo As Integer

    Private _intGcSSCodeTukekaePaternMenuHeader_F As Integer

#End Region

    Private _intScrollF As Integer
    Private _intTaisyohyoF As Integer

    Private _intTabItemF As Integer

    Private _intKisotankaHyojiF As Integer

    Private _intConboBoxChangeF As Integer




    ''' <summary>
    ''' Private event, so only this class can raise or handle it. RaiseEvent with no handler
    ''' attached does nothing, so raising it before anything subscribes is harmless.
    ''' </summary>
    Private Event ProgressBaer_changed As ProgressBaer_changedEventHandler



    ''' <summary>
    ''' Shared and starts at 0.0 until something assigns it. All instances of the window see the
    ''' same value.
    ''' </summary>
    Public Shared gdbl拡大率 As Double

#Region " Window Event "

    '帳票に関する編集報が行われた場合
    '入出力開始前に帳票パターンコンボボックスが原因で編集の有無を確認するMSG出た後に帳票のイベント
    '帳票パターンコボが呼ばれるためのタイマー

    ''' <summary>
    ''' Shared, so there is one value per process, not one per window. With two of these windows
    ''' open, both read and write the same reference.
    ''' </summary>
    Public Shared Current As d

#End Region

    Private skPDFViewWeb As SkClasses.WPF.PDFViewerManeger
    Private ahPDFViewer As SkClasses.Win.SKAHPDFViewer
    Private h2ahPDFViewer As H2Classes.Win.SKPDFViewer.H2Classes_SKAHPDFViewer
    Private h2ahPDFViewer_print As H2Classes.Win.SKPDFViewer.H2Classes_SKAHPDFViewer
    Private _ProgressBarValueText As String
    Private 初期値パーセント As Integer
    Private 増やしたいパーセント As Integer
    Private _GakusyuPath As String
    Private _defultConfigSource As List(Of skClasses.WPF.Gakusyu.ControlPropertyConfig)
    Private _ConfigSource As List(Of skClasses.WPF.Gakusyu.ControlPropertyConfig)
    Private _GcSS_00_Showed As Boolean
    Private _GcSSCodeTukekaePatern_Showed As Boolean
    Private _Grid_ColumnDefinition_TabControl0_Collespand As Boolean
    Private _H2_InsatuSttei_UC1_Hiroshima As g
    Private _H2_InsatuSttei_UC1_Hiroshima_2 As g
    Private _blnButton_HiroshimaUtiwakeReview_IsEnabled As Boolean
    Private _HirosimaUtiwakeData As H2_HiroshimaUtiwake
    Private _InputMeisaiOutputCkeckbox As Boolean
    Private disposedValue As Boolean

    ''' <summary>
    ''' Typed as this same window class. WithEvents lets Handles clauses subscribe to its events
    ''' like any other named element.
    ''' </summary>
    Friend WithEvents H2_Insatu As d
    Friend WithEvents RowDefinition_View As System.Windows.Controls.RowDefinition
    Friend WithEvents RowDefinition_Hiroshima As System.Windows.Controls.RowDefinition
    ''' <summary>
    ''' Handles clauses follow these WithEvents fields. Assigning a new object to one moves its
    ''' handlers to that object. Setting one to Nothing detaches them.
    ''' </summary>
    Friend WithEvents Ribbon As Microsoft.Windows.Controls.Ribbon.Ribbon
    Friend WithEvents RibbonApplicationMenuItem_HozonSyuryo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonApplicationMenuItem_Syuryo As Microsoft.Windows.Controls.Ribbon.RibbonApplicationMenuItem
    Friend WithEvents RibbonToggleButton_RibbonMini As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton
    Friend WithEvents RibbonTab_Home As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group01_00 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Syuryo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonGroup_StuturyokuSaki As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Preview As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_Printer As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_Excel As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_PDF As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_01 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton01_05_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_06_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_07_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_08_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_09_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_10_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_11_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_12_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_13_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton01_14_04 As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_17 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonAll As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_15 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonToggleButton_PaternHenko As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton
    Friend WithEvents RibbonButton_PaternHosyu As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_PaternPropertyHosyu As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_16 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Waku As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group01_04 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Syuryo_Keihimeisai As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonTab_CodeTukekae As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group02_00 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Syuryo_CodeTukekae As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group05_02 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Tukekaejiko As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_TukekaeModosu As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group05_03 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonToggleButton_TukekaeTeigiHenko As Microsoft.Windows.Controls.Ribbon.RibbonToggleButton
    Friend WithEvents RibbonTab_CodeTikan As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group03_00 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_Syuryo_CodeTikan As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group05_01 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents StackPanel_Chikan As System.Windows.Controls.StackPanel
    Friend WithEvents StackPanel_Org As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' A plain TextBox, not a ribbon control, despite the field name. Use TextBox members.
    ''' </summary>
    Friend WithEvents RibbonTextBox_Org As System.Windows.Controls.TextBox
    Friend WithEvents StackPanel_Dest As System.Windows.Controls.StackPanel
    Friend WithEvents RibbonTextBox_Dest As System.Windows.Controls.TextBox
    Friend WithEvents RibbonButton_Chikan As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonTab_Option As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group4 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    ''' <summary>
    ''' A plain ComboBox, not a ribbon control, despite the field name.
    ''' </summary>
    Friend WithEvents RibbonComboBox_TreeHeder As System.Windows.Controls.ComboBox
    Friend WithEvents Group5 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonTextBox_SyuturyokuSaki_Path As Microsoft.Windows.Controls.Ribbon.RibbonTextBox
    Friend WithEvents RibbonButton_SyuturyokuSaki_Settei As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group_Gakusyu As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_GakusyuClear As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonTab_Hiroshima As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group_HirosimaUtiwake_00 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_HirosimaUtiwake_Syuryo As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents Group_HirosimaUtiwake As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents RibbonButton_HiroshimaUtiwake As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_Clear As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_Excel As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_Save As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_Settei As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_Shitauke As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_SyameiClear As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_GassanOutput As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonButton_HiroshimaUtiwake_MeisaiOutputInitialize As Microsoft.Windows.Controls.Ribbon.RibbonButton
    Friend WithEvents RibbonCheckBox_HiroshimaUtiwake_HeaderLock As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonCheckBox_HiroshimaUtiwake_RoumuIni As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents Group_HirosimaUtiwake_02 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    ''' <summary>
    ''' Typed as a RibbonCheckBox, so it holds an IsChecked state rather than raising a button
    ''' click.
    ''' </summary>
    Friend WithEvents RibbonButton_HirosimaUtiwake_Setumei As Microsoft.Windows.Controls.Ribbon.RibbonCheckBox
    Friend WithEvents RibbonTab_HelpTab As Microsoft.Windows.Controls.Ribbon.RibbonTab
    Friend WithEvents Group6 As Microsoft.Windows.Controls.Ribbon.RibbonGroup
    Friend WithEvents Grid_View As System.Windows.Controls.Grid
    Friend WithEvents RowDefinition_TeigiItiran As System.Windows.Controls.RowDefinition
    Friend WithEvents Label_ChyohyoPatern As System.Windows.Controls.Label
    Friend WithEvents StackPanel_ChyohyoPatern As System.Windows.Controls.StackPanel
    Friend WithEvents TextBlock帳票の選択 As System.Windows.Controls.TextBlock
    Friend WithEvents ComboBox_ChyohyoPatern_1 As H2.[Select].Select_View_ComboBox
    Friend WithEvents TextBlock_ChyohyoPaternMei As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_ChyohyoPaternBiko As System.Windows.Controls.TextBlock
    Friend WithEvents BtnPrint As System.Windows.Controls.Button
    Friend WithEvents CheckBox_KeihiMeisaiJyun As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_CyohyoPSentaku As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_Fast As System.Windows.Controls.CheckBox
    Friend WithEvents Grid_ChyohyoPaternHenko As System.Windows.Controls.Grid
    Friend WithEvents Border帳票定義を変更する As System.Windows.Controls.Border
    Friend WithEvents CheckBox_TeigiHenko As System.Windows.Controls.CheckBox
    Friend WithEvents Grid_CyohyoPatan As System.Windows.Controls.Grid
    Friend WithEvents ComboBox_ChyohyoPatern As H2.[Select].Select_View_ComboBox
    Friend WithEvents TextBlock_ChyohyoPatern As System.Windows.Controls.TextBlock
    Friend WithEvents TextBlock_CodeTukekaePatern As System.Windows.Controls.TextBlock
    Friend WithEvents GcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    ''' <summary>
    ''' GcSSTeigi, GcSS_00 and GcSSCodeTukekaePatern are ExGcSpreadGrid. The other grids are plain
    ''' GcSpreadGrid, so members found only on the extended grid cannot be used on them.
    ''' </summary>
    Friend WithEvents GcSSTeigi As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
    Friend WithEvents GridSplitter11 As System.Windows.Controls.GridSplitter
    Friend WithEvents GridFrame As System.Windows.Controls.Grid
    Friend WithEvents Grid_ColumnDefinition_TabContorl0 As System.Windows.Controls.ColumnDefinition
    Friend WithEvents TabControl0 As System.Windows.Controls.TabControl
    Friend WithEvents TabItem0 As System.Windows.Controls.TabItem
    Friend WithEvents Grid_TabItem0 As System.Windows.Controls.Grid
    Friend WithEvents Grid_KisotankaHyoji As System.Windows.Controls.Grid
    Friend WithEvents ToggleButton_Hyojikirikae As System.Windows.Controls.Primitives.ToggleButton
    Friend WithEvents CheckBox_KisotankaHyoji As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_Kosyubetu As System.Windows.Controls.CheckBox
    Friend WithEvents TreeViewKaiso As System.Windows.Controls.TreeView
    Friend WithEvents GridSplitter00 As System.Windows.Controls.GridSplitter
    Friend WithEvents StackPanel_PreviewGaido As System.Windows.Controls.StackPanel
    Friend WithEvents TextBlock_PreviewGaido As System.Windows.Controls.TextBlock
    Friend WithEvents Button_ZenhyoList As System.Windows.Controls.Button
    Friend WithEvents TextBlock_PreviewGaido1 As System.Windows.Controls.TextBlock
    Friend WithEvents TabControl1 As System.Windows.Controls.TabControl
    Friend WithEvents TabItem_00 As System.Windows.Controls.TabItem
    Friend WithEvents StackPanel_検索 As System.Windows.Controls.StackPanel
    Friend WithEvents CheckBox_絞込 As System.Windows.Controls.CheckBox
    Friend WithEvents TextBox_絞込コード As System.Windows.Controls.TextBox
    Friend WithEvents TextBox_絞込名称_規格 As System.Windows.Controls.TextBox
    Friend WithEvents GcSS_00 As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
    Friend WithEvents TabItem_01 As System.Windows.Controls.TabItem
    Friend WithEvents Grid01 As System.Windows.Controls.Grid
    Friend WithEvents StackPanel01 As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' Tabs 01 to 10 each repeat the same set of grid, template grid, scroll viewer and dock panel,
    ''' differing only by suffix. A new tab needs all four fields with a matching suffix and
    ''' matching x:Name values.
    ''' </summary>
    Friend WithEvents GcSS_01 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_01 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_01 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_01 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_02 As System.Windows.Controls.TabItem
    Friend WithEvents StackPanel02 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_02 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_02 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_02 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_02 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_03 As System.Windows.Controls.TabItem
    Friend WithEvents Stack03 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_03 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_03 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_03 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_03 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_04 As System.Windows.Controls.TabItem
    Friend WithEvents Stack04 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_04 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_04 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_04 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_04 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_05 As System.Windows.Controls.TabItem
    Friend WithEvents Stack05 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_05 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_05 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_05 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_05 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_06 As System.Windows.Controls.TabItem
    Friend WithEvents Stack06 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_06 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_06 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_06 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_06 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_07 As System.Windows.Controls.TabItem
    Friend WithEvents Stack07 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_07 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_07 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_07 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_07 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_08 As System.Windows.Controls.TabItem
    Friend WithEvents Stack08 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_08 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_08 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_08 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_08 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_09 As System.Windows.Controls.TabItem
    Friend WithEvents Stack09 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_09 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_09 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_09 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_09 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItem_10 As System.Windows.Controls.TabItem
    Friend WithEvents Stack10 As System.Windows.Controls.StackPanel
    Friend WithEvents GcSS_10 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GcSS_Template_10 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents ScrollViewer_10 As System.Windows.Controls.ScrollViewer
    Friend WithEvents DockPanel_10 As System.Windows.Controls.DockPanel
    Friend WithEvents TabItemCodeTukekae As System.Windows.Controls.TabItem
    Friend WithEvents TextBlock_コード付替を選択 As System.Windows.Controls.TextBlock
    Friend WithEvents h2select_CodeTukekaePatern As H2.[Select].Select_View_ComboBox
    Friend WithEvents CheckBox_TukekaeTeigiHenko As System.Windows.Controls.CheckBox
    Friend WithEvents StackPanel_TukekaeSyosai As System.Windows.Controls.StackPanel
    Friend WithEvents Button_Tukekae_Hozon As System.Windows.Controls.Button
    Friend WithEvents Button_Tukekae_Yomikomi As System.Windows.Controls.Button
    Friend WithEvents CheckBox_コードの付替え_標準の並び As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_CodeTukekae_Syanai As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_CodeTukekae_Hyoji As System.Windows.Controls.CheckBox
    Friend WithEvents CheckBox_CodeTukekae_ItiranHyoji As System.Windows.Controls.CheckBox
    Friend WithEvents Grid_TukekaeTeigiSyosai As System.Windows.Controls.Grid
    Friend WithEvents RowDefinition_CodeTukekaeItiran As System.Windows.Controls.RowDefinition
    Friend WithEvents GcSSCodeTukekaePatern As SkClasses.WPF.Windows.SpreadGrid.ExGcSpreadGrid
    Friend WithEvents GcSSCodeTukekaeTeigi As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents GridSplitterCodeTukekae As System.Windows.Controls.GridSplitter
    Friend WithEvents StackPanel_Statusbar As System.Windows.Controls.StackPanel
    Friend WithEvents StackPanel_progress As System.Windows.Controls.StackPanel
    Friend WithEvents TextBlock_ProgressEscText As System.Windows.Controls.TextBlock
    Friend WithEvents ProgressBar1 As System.Windows.Controls.ProgressBar
    Friend WithEvents TextBlock_ProgressText As System.Windows.Controls.TextBlock
    Friend WithEvents StackPanel_PageShitei As System.Windows.Controls.StackPanel
    Friend WithEvents ScrollBar_Cyohyo As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents TextBox_PageShitei As System.Windows.Controls.TextBox
    Friend WithEvents CheckBox_改ページ As System.Windows.Controls.CheckBox
    Friend WithEvents TextBlock_マウススクロール説明 As System.Windows.Controls.TextBlock
    Friend WithEvents StackPanel_Syukusyaku As System.Windows.Controls.StackPanel
    Friend WithEvents TextBox_Slider As System.Windows.Controls.TextBox
    Friend WithEvents Button_ScaleSlider_Minus As System.Windows.Controls.Button
    Friend WithEvents ScaleSlider As System.Windows.Controls.Slider
    Friend WithEvents Button_ScaleSlider_Plus As System.Windows.Controls.Button
    Friend WithEvents TextBlock_StatusBar As System.Windows.Controls.TextBlock
    Friend WithEvents Grid_HiroshimaUtiwake As System.Windows.Controls.Grid
    ''' <summary>
    ''' Typed as TextBox, so text-editing members apply, not TextBlock ones.
    ''' </summary>
    Friend WithEvents TextBlock_HiroshimaSetumei As System.Windows.Controls.TextBox
    Friend WithEvents Grid_HiroshimaTeigi As System.Windows.Controls.Grid
    Friend WithEvents Button_HiroshimaUtiwakeReView As System.Windows.Controls.Button
    Friend WithEvents GcSS_HiroshimaTeigi As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents TabControl_Hiroshima As System.Windows.Controls.TabControl
    Friend WithEvents TabItem_HiroshimaHyoshi As System.Windows.Controls.TabItem
    Friend WithEvents TextBlock_Hiroshima_Hyoshi As System.Windows.Controls.TextBlock
    Friend WithEvents GcSS_Hiroshima_Hyoshi As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents Grid_Hiroshima00 As System.Windows.Controls.Grid
    Friend WithEvents Grid_Hiroshima_Sub00 As System.Windows.Controls.Grid
    Friend WithEvents GcSS_Hiroshima00 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents Grid_Hiroshima_Sub01 As System.Windows.Controls.Grid
    Friend WithEvents GcSS_Hiroshima01 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents TabItem_HiroshimaSeiyaku As System.Windows.Controls.TabItem
    Friend WithEvents GcSS_Hiroshima_Seiyaku As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
    Friend WithEvents Grid_Slider_Hiroshima As System.Windows.Controls.Grid
    Friend WithEvents StackPanel_Hiroshima As System.Windows.Controls.StackPanel
    Friend WithEvents TextBox_Slider_Hiroshima As System.Windows.Controls.TextBox
    Friend WithEvents Button_ScaleSlider_Minus_Hiroshima As System.Windows.Controls.Button
    Friend WithEvents ScaleSlider_Hiroshima As System.Windows.Controls.Slider
    Friend WithEvents Button_ScaleSlider_Plus_Hiroshima As System.Windows.Controls.Button
    Friend WithEvents TextBox_Slider_Hiroshima_Hyoshi As System.Windows.Controls.TextBox
    Friend WithEvents Button_ScaleSlider_Minus_Hiroshima_Hyoshi As System.Windows.Controls.Button
    Friend WithEvents ScaleSlider_Hiroshima_Hyoshi As System.Windows.Controls.Slider
    Friend WithEvents Button_ScaleSlider_Plus_Hiroshima_Hyoshi As System.Windows.Controls.Button
    Friend WithEvents TextBox_Slider_Hiroshima_Seiyaku As System.Windows.Controls.TextBox
    Friend WithEvents Button_ScaleSlider_Minus_Hiroshima_Seiyaku As System.Windows.Controls.Button
    Friend WithEvents ScaleSlider_Hiroshima_Seiyaku As System.Windows.Controls.Slider
    Friend WithEvents Button_ScaleSlider_Plus_Hiroshima_Seiyaku As System.Windows.Controls.Button

    ''' <summary>
    ''' Part of the IComponentConnector wiring. Connect fills the named fields above from the XAML,
    ''' and IStyleConnector does the same for elements inside styles and templates. A field is only
    ''' filled if its name matches an x:Name in the markup.
    ''' </summary>
    Private _contentLoaded As Boolean
End Class
