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

Partial Public Class H2_Insatu
    Inherits System.Windows.Window
    Implements System.IDisposable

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
    Public Shared Current As H2_Insatu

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
    Private _H2_InsatuSttei_UC1_Hiroshima As H2_InsatuSttei_UC
    Private _H2_InsatuSttei_UC1_Hiroshima_2 As H2_InsatuSttei_UC
    Private _blnButton_HiroshimaUtiwakeReview_IsEnabled As Boolean
    Private _HirosimaUtiwakeData As H2_HiroshimaUtiwake
    Private _InputMeisaiOutputCkeckbox As Boolean
    Private disposedValue As Boolean

    ''' <summary>
    ''' Typed as this same window class. WithEvents lets Handles clauses subscribe to its events
    ''' like any other named element.
    ''' </summary>
    ''' <summary>
    ''' Handles clauses follow these WithEvents fields. Assigning a new object to one moves its
    ''' handlers to that object. Setting one to Nothing detaches them.
    ''' </summary>
    ''' <summary>
    ''' A plain TextBox, not a ribbon control, despite the field name. Use TextBox members.
    ''' </summary>
    ''' <summary>
    ''' A plain ComboBox, not a ribbon control, despite the field name.
    ''' </summary>
    ''' <summary>
    ''' Typed as a RibbonCheckBox, so it holds an IsChecked state rather than raising a button
    ''' click.
    ''' </summary>
    ''' <summary>
    ''' GcSSTeigi, GcSS_00 and GcSSCodeTukekaePatern are ExGcSpreadGrid. The other grids are plain
    ''' GcSpreadGrid, so members found only on the extended grid cannot be used on them.
    ''' </summary>
    ''' <summary>
    ''' Tabs 01 to 10 each repeat the same set of grid, template grid, scroll viewer and dock panel,
    ''' differing only by suffix. A new tab needs all four fields with a matching suffix and
    ''' matching x:Name values.
    ''' </summary>
    ''' <summary>
    ''' Typed as TextBox, so text-editing members apply, not TextBlock ones.
    ''' </summary>

    ''' <summary>
    ''' Part of the IComponentConnector wiring. Connect fills the named fields above from the XAML,
    ''' and IStyleConnector does the same for elements inside styles and templates. A field is only
    ''' filled if its name matches an x:Name in the markup.
    ''' </summary>
End Class
