' Holds the state and lifecycle of a WPF window that pairs two data sets, suffixed 00 and 01, for
' comparison and printing. The constructor makes sure a shared file log exists, and Initialized
' assigns the ribbon icons. Loaded runs a view-model step on gdicPrm, then starts a zero-interval
' DispatcherTimer whose single tick calls Kaishi, so that work begins only after the Loaded
' handler has returned. Closing is cancelled: the window raises 検索_Closed, wipes its own
' collections, the shared data set tables and the g-prefixed globals, then collapses itself, so
' the instance is kept rather than destroyed. Data sets, logs and settings are read from
' Application.Current.Properties, so clearing their tables affects every holder of those objects.
Imports System.ComponentModel
Imports System.Data.DataTable
Imports System.Data.DataColumn
Imports System.Windows
Imports System.Text
Imports Microsoft.Windows


Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Win
Imports SkClasses.Protection.SkProtection
Imports SkClasses.Win.SkGcSpread
Imports SkClasses.Common.Dictionary
Imports SkClasses.Common.Dictionary.SkKengen
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.SkGrapeCitySpreadGrid

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.Model.Select
Imports H2Classes.Model.Kihon
Imports H2Classes.Win.H2Classes_SkPDF_Viewer

Partial Public Class H2_insatu_Hikaku
    Inherits System.Windows.Window

#Region "プロパティ"

    Public Property _dicPrm As New Dictionary(Of String, Object)


#End Region


    Private _H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel


    '   印刷処理用
    Dim _dic帳票 As New Dictionary(Of String, Object)       '//帳票項目名の格納（宣言部）
    ''' <summary>
    ''' These three constant dictionaries, like the other dictionaries and lists below, are emptied
    ''' by Public変数の初期化 when the window closes.
    ''' </summary>
    Dim _dic定数 As New Dictionary(Of String, Object)       '//定数設計書一覧項目名
    Dim _dic定数_1 As New Dictionary(Of String, Object)       '//定数設計書一覧項目名
    Dim _dic定数_2 As New Dictionary(Of String, Object)       '//定数設計書一覧項目名
    Dim _dicL005 As New Dictionary(Of Integer, String)              '//林種
    Dim _dicItiranPageNo As New Dictionary(Of String, Integer)       '一覧表印刷用
    Dim _dicItiranAll_00 As New Dictionary(Of String, Object)       '一覧表集計用
    Dim _dicItiranAll_01 As New Dictionary(Of String, Object)       '一覧表集計用

    Dim _dicTreeExpand As New Dictionary(Of Integer, Boolean)       '最初に単木をExpandする為
    Dim _dicTreeCheck As New Dictionary(Of Integer, Boolean)

    Dim _intClose As Integer = 0

        Private App_Properties As New GI_App

        '基本情報の木材加工と経費集計データ
        Dim _intSekisanNo_1(1) As Integer
        ''' <summary>
        ''' Each array is declared with upper bound 1, so _intSekisanNo_1 and _intSekisanNo_2 each
        ''' hold two elements, at indices 0 and 1.
        ''' </summary>
        Dim _intSekisanNo_2(1) As Integer

    Dim _lst基本_経費情報比較 As New List(Of cls_int_int_str_str_str_str_dec_dec)
    Dim _lstZenhyoList_00_All As New List(Of ZenhyoList)
    Dim _lstZenhyoList_01_All As New List(Of ZenhyoList)

    Dim _lstU000_U040_Taisyo As New List(Of Row_U000_U040)

    Dim _intKaishiF As Integer = 2
    Dim _strOutputPath As String = ""
    ''' <summary>
    ''' -1 means no record is selected on that side, and Public変数の初期化 puts it back to -1, so the
    ''' state after a close matches the starting state.
    ''' </summary>
    Dim _intSelectedRecNo_00 As Integer = -1
    Dim _intSelectedRecNo_01 As Integer = -1

        Dim _H2_Insatu1 As H2_Insatu = New H2_Insatu
    ''' <summary>
    ''' Error text for each tree view is kept per side, keyed by integer.
    ''' </summary>
    Dim _dicTreeview_Err_00 As New Dictionary(Of Integer, String)
    Dim _dicTreeview_Err_01 As New Dictionary(Of Integer, String)

    Dim _Innsatu_ViewModel As New Innsatu_ViewModel

    ''' <summary>
    ''' TryCast yields Nothing when the application property is missing or holds another type, so
    ''' any of these fields may be Nothing. Field initializers run before the constructor body,
    ''' which is why the constructor can test myFilelog.
    ''' </summary>
    Dim myEventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    Dim myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)    '//ログファイル
    Private Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Dim _dsSys As DataSet_Sys = TryCast(System.Windows.Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSekkeisyo As DataSet_Sekkeisyo = TryCast(System.Windows.Application.Current.Properties("dataset_sekkeisyo"), DataSet_Sekkeisyo)
    Public _dsSagyo As DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    Dim _dsGakusyu As DataSet_Gakusyu = TryCast(System.Windows.Application.Current.Properties("dataset_gakusyu"), DataSet_Gakusyu)
    Dim _dsSonota As DataSet_Sonota = TryCast(System.Windows.Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

    ''' <summary>
    ''' This instance is replaced in Loaded by a Normal-priority timer.
    ''' </summary>
    Private dispatcherTimer As System.Windows.Threading.DispatcherTimer = New System.Windows.Threading.DispatcherTimer()

    '//他のアプリにより設計書比較画面が立ち上がっている場合（元請設定画面）


    Public Sub New()

        InitializeComponent()

        ' If no file log is registered, one is built that writes Shift_JIS text to the path from
        ' GetLogFilePath. It is stored under "filelog" so that later TryCast lookups of that key
        ' find the same logger.
        If myFilelog Is Nothing Then
            myFilelog = New SKFileLog
            With myFilelog
                .strLogFile = H2Classes.Model.Global_Variable.GetLogFilePath()
                .textEncoding = System.Text.Encoding.GetEncoding("shift_jis")
            End With
            System.Windows.Application.Current.Properties("filelog") = myFilelog
        End If

    End Sub


#Region "プロパティ"

    ''' <summary>
    ''' 共有変数
    ''' 設計書データの有無
    ''' </summary>
    Private Property str_Global_Variable_Sekkeisyo_Data As Boolean
        Get
            Return _str_Global_Variable_Sekkeisyo_Data
        End Get
        Set(value As Boolean)
            _str_Global_Variable_Sekkeisyo_Data = value
        End Set
        End Property

#End Region


#Region " デストラクタ"


    '//—────────────────────────────────────────────────────────────
    '//設計書比較画面終了
    '//　画面アンロード
    Private Sub H2_Insatu_Hikaku_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Dim dt As DateTime = DateTime.Now

        ' The two trace lines carry timestamps down to the millisecond.
        Trace.WriteLine(dt.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":学習データ保存開始")

        dt = DateTime.Now
        Trace.WriteLine(dt.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":学習データ保存終了")

        ' Cancelling the close keeps the window object alive, and together with the Collapsed
        ' setting at the end, closing only hides the window.
        e.Cancel = True

        ' Listeners receive code 10 and the message before any state is cleared, because
        ' RaiseEvent runs the handlers synchronously and they can still read the window's data.
        RaiseEvent 検索_Closed(10, "閉じられました")


        Call Public変数の初期化()

        ' Collapsed hides the window and frees its layout space, and setting Visibility again
        ' shows the same instance.
        Me.Visibility = System.Windows.Visibility.Collapsed

    End Sub

#End Region

    '//————————————————————————————————————————————————————————————
    '//設計書比較画面初期化時

    Private Sub H2_insatu_Hikaku_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Icons are loaded by resource name in order. If one fails, the exception is logged as a
        ' warning and swallowed, so the images after the failing line stay unset but the window
        ' still opens.
        Try
            Dim myReource As New ResourceManager

            Me.Icon = myReource.CreateBitmapSource("hikakukinou_32px")


            Me.RibbonToggleButton_RibbonMini.SmallImageSource = myReource.CreateBitmapSource("Ribbon_Saisyoka_16px_1")
            '//基本情報閉じるグループ　イメージ
            Me.Group01_00.LargeImageSource = myReource.CreateBitmapSource("Close_32px")
            Me.Group01_00.SmallImageSource = myReource.CreateBitmapSource("Close_16px")

            '//共通項目抽出　グループ　イメージ
            Me.Group01_01.LargeImageSource = myReource.CreateBitmapSource("Preview_32px")
            Me.Group01_01.SmallImageSource = myReource.CreateBitmapSource("Preview_16px")

            '//ヘルプグループ　イメージ
            Me.Group01_02.ToolTipFooterImageSource = myReource.CreateBitmapSource("Help_32px")
            Me.Group01_02.ToolTipImageSource = myReource.CreateBitmapSource("Preview_16px")

            '//比較終了  閉じる終了
            Me.RibbonButton_Syuryo.LargeImageSource = myReource.CreateBitmapSource("Close_32px")
            '//比較実行
            Me.RibbonButton_比較実行.LargeImageSource = myReource.CreateBitmapSource("Jikkou_32px")
            Me.RibbonButton_比較実行.SmallImageSource = myReource.CreateBitmapSource("Jikkou_16px")

            '//前のデータを表示する
            Me.RibbonButton_前を表示.LargeImageSource = myReource.CreateBitmapSource("foward_32px")
            Me.RibbonButton_前を表示.SmallImageSource = myReource.CreateBitmapSource("foward_16px")

            '//次のデータを表示する
            Me.RibbonButton_次を表示.LargeImageSource = myReource.CreateBitmapSource("back_32px")
            Me.RibbonButton_次を表示.SmallImageSource = myReource.CreateBitmapSource("back_16px")

            '//経費情報閉じる
            Me.RibbonButton_経費情報閉じる.LargeImageSource = myReource.CreateBitmapSource("Kihon_Keihi_On_32px")
            Me.RibbonButton_経費情報閉じる.SmallImageSource = myReource.CreateBitmapSource("Kihon_Keihi_On_16px")


        Catch ex As Exception
            ' The null checks are needed because either log field may be Nothing after its
            ' TryCast.
            If myEventlog IsNot Nothing Then myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            If myFilelog IsNot Nothing Then myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    '//————————————————————————————————————————————————————————————
    '//設計書比較画面　初期ローデング

    Private Sub H2_insatu_Hikaku_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' This runs synchronously inside Loaded, before the timer is started.
        _H2_Insatu_ViewModel1.設計書比較_名称規格置換(gdicPrm)

        ' A new timer is created on each Loaded, and the instance held before is dropped.
        dispatcherTimer = New System.Windows.Threading.DispatcherTimer(System.Windows.Threading.DispatcherPriority.Normal)

        '// DispatcherTimer setup
        dispatcherTimer.Interval = New TimeSpan(0, 0, 0)

        AddHandler dispatcherTimer.Tick, AddressOf dispatcherTimer_Tick

        dispatcherTimer.Start()

    End Sub


    '//————————————————————————————————————————————————————————————
    '//設計書比較表の開始（一定時間後に開始）

    Public Sub dispatcherTimer_Tick(sender As Object, e As EventArgs)

        ' DispatcherTimer setup
        dispatcherTimer.Stop()

        ' Stopping the timer and detaching the handler make the tick fire once, so starting this
        ' timer again would not call Kaishi a second time.
        RemoveHandler dispatcherTimer.Tick, AddressOf dispatcherTimer_Tick

        ' The comparison starts here, with an empty string argument.
        Kaishi("")

    End Sub

    '//————————————————————————————————————————————————————————————
    '//Public変数初期化
    '//　Public変数の初期化

    Private Sub Public変数の初期化()
        ' The null tests use the fields, but the tables are cleared through late-bound lookups on
        ' Application.Current.Properties, which needs Option Strict Off. If the key now holds a
        ' different object, that object is the one cleared.
        If _dsSagyo IsNot Nothing Then
            ' The rows of U030, U031 and U040 through U043 are removed from the shared work data
            ' set.
            System.Windows.Application.Current.Properties("dataset_sagyo").U030.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U031.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U030.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U040.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U041.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U042.Clear()
            System.Windows.Application.Current.Properties("dataset_sagyo").U043.Clear()
        End If

        If _dsSekkeisyo IsNot Nothing Then

            ' T030, T031 and T040 through T043 are emptied the same way in the design-document
            ' data set.
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T030.Clear()
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T031.Clear()
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T040.Clear()
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T041.Clear()
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T042.Clear()
            System.Windows.Application.Current.Properties("dataset_sekkeisyo").T043.Clear()
        End If

        ' The reference records of both sides and the target record are released here.
        If _recU030_Kijyun_00 IsNot Nothing Then
            _recU030_Kijyun_00 = Nothing

        End If
        If _recU030_Kijyun_01 IsNot Nothing Then
            _recU030_Kijyun_01 = Nothing

        End If
        If _recU030_Taisyo IsNot Nothing Then
            _recU030_Taisyo = Nothing

        End If

        ' The global lists and dictionaries are cleared in place rather than replaced, so any
        ' other code holding the same instances sees them empty.
        glstU000_U040_Kijyun_00.Clear()
        glstU000_U040_Kijyun_01.Clear()


        glstZenhyoList_00.Clear()
        glstZenhyoList_01.Clear()

        glstTreeView_Model_00.Clear()
        glstTreeView_Model_01.Clear()


        gdicID_RecNo_00.Clear()
        gdicID_RecNo_01.Clear()

        ' The paths go back to empty strings and gintEsc goes back to zero.
        gImagePath = ""
        gPreviewPath = ""
        gTreeView_Name = ""
        gWorkPath = ""
        gintEsc = 0
        _lstZenhyoList_00_All.Clear()
        _lstZenhyoList_01_All.Clear()

        _lstU000_U040_Taisyo.Clear()
        _dicL005.Clear()

        _dic定数.Clear()
        _dic定数_1.Clear()
        _dic定数_2.Clear()

        ' This restores the -1 no-selection value that both fields start with.
        _intSelectedRecNo_00 = -1
        _intSelectedRecNo_01 = -1

        _dicTreeview_Err_00.Clear()
        _dicTreeview_Err_01.Clear()
        _dic帳票.Clear()
        _dicItiranAll_00.Clear()
        _dicItiranAll_01.Clear()
        _dicTreeExpand.Clear()
        _dicTreeCheck.Clear()

        If _tv_Model_00 IsNot Nothing Then
            _tv_Model_00 = Nothing
        End If

        If _tv_Model_01 IsNot Nothing Then
            _tv_Model_01 = Nothing
        End If

        ' Binding ItemsSource to the now-Nothing models empties both tree views on screen.
        TreeView00.ItemsSource = _tv_Model_00
        TreeView01.ItemsSource = _tv_Model_01

        ' The basic and expense comparison rows are the last state cleared.
        _lst基本_経費情報比較.Clear()

    End Sub


End Class
