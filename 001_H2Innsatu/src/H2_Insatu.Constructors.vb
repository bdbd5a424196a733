' Holds the state of the print window and the work done when it opens and closes. Instance fields
' keep the dictionaries, flags and datasets that the other parts of the partial class read, while
' the Shared fields keep lists, tree states and switches such as gblnIH版 that every instance of
' the window sees. The datasets and loggers are taken from Application.Current.Properties by
' TryCast, so each is Nothing when its key is missing or holds another type. The constructor
' taking dic定数 sizes the window and reads its startup values from that dictionary. The Closing
' handler either saves and lets the window close, or cancels the close and enables the controls
' again.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Excel.IO
Imports GrapeCity.Windows.SpreadGrid.Printing
Imports GrapeCity.Windows.SpreadGrid.Filter
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF
Imports SkClasses.WPF.Controls
Imports SkClasses.WPF.Design
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.WPF.DataBindable.Model
Imports H2Classes.WPF.Design
Imports H2Classes.Win.SKPDFViewer
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports System.Threading
Imports System.Windows.Controls.Primitives
Imports H2.Kihon

Partial Public Class H2_Insatu
    Inherits System.Windows.Window

    '' ADD 2020/11/11 START ENTYOU_KOUJI_SUURYOU
    ''' <summary>
    ''' 延長工事数量が入るクラスをデータコンテキストにセットする為の変数
    ''' </summary>
    ''' <remarks></remarks>
    Private _H2_Insatu_ViewModel1 As New H2_Insatu_ViewModel
    '' ADD 2020/11/11 END 

    Dim __dic親 As New Dictionary(Of String, Object)
    '' MOD 2020/11/11 START ENTYOU_KOUJI_SUURYOU
    Public Property _dic親 As Dictionary(Of String, Object)
        Get
            ' Returns the same dictionary object that was stored, so changes made through the
            ' property reach every holder of that object.
            Return __dic親
        End Get
        Set(value As Dictionary(Of String, Object))
            __dic親 = value

        End Set
    End Property
    '' MOD 2020/11/11 END ENTYOU_KOUJI_SUURYOU

    Public _dic帳票 As New Dictionary(Of String, Object)
    Private _dicコード付替 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private _dicコード付替org As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private _dic定数 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    Private _dic基本項目 As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public ReadOnly Property dic基本項目 As Dictionary(Of String, String)
        Get
            Return _dic基本項目
        End Get
    End Property

    Public ReadOnly Property dic帳票 As Dictionary(Of String, Object)
        Get
            Return _dic帳票
        End Get
    End Property

    Private _dic追加項目 As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private _dic設定値 As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
    ''' <summary>
    ''' Handed to Code_Tukekae together with the undo flag 1 when the code re-assignment is undone.
    ''' </summary>
    Private _dicL005 As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Private _strgcssPatern_Copy As String = ""
    Private _strOldPatternID As String = ""     '帳票パターンコピー前の旧パターンID
    Private _intCopyF As Integer = 0
    Private _strMouseHitRow_PatternID As String = ""
    Private _DicMouseHitRow_PatternID As New Dictionary(Of String, Object)
    Private _intgcssPaternMenuHeader_F As Integer = 0
    Private _strPattern_OldCellValue As String = ""
    Private _dicItiranPageNo As New Dictionary(Of String, Integer)

    Private _intScrollBar_Cyohyo_ValueChangedF As Integer = 0   ' 0:off  1:on

    ''' <summary>
    ''' These Shared fields belong to the class rather than to one window, so their contents stay
    ''' after a window closes and are seen by the next one.
    ''' </summary>
    Public Shared _dicPageKomokuAll As New Dictionary(Of String, Object)   ' そのページの項目のみを取得時に一時的に入れこんでおく (当該ページ関連)
    Private Shared _dicItiranAll As New Dictionary(Of String, Object)   ' 一覧明細用
    Public Shared _dicTreeExpand As New Dictionary(Of Integer, Boolean) ' ツリーの展開状態
    Public Shared _dicTreeCheck As New Dictionary(Of Integer, Boolean) ' ツリーの展開状態
    Private Shared _lstZenhyoListAll As New List(Of ZenhyoList)   ' 全表出力する明細表
    Private Shared _lstZenhyoList As New List(Of ZenhyoList)   ' 全表用
    Private _dicPageKomokuAll_点在高速化用 As New Dictionary(Of String, Object)

    ' 画面表示時の停止制御のため
    Private _intClose As Integer = 0
    '' MOD 2020/11/02 START ENTYOU_KOUJI_SUURYOU
    Private _lstTreeView_Model As New List(Of TreeView_Model)   ' ツリービューモデル（1ページ目でも表示し一覧表の求められているページに展開する）
    '' MOD 2020/11/02 END ENTYOU_KOUJI_SUURYOU
    Private App_Properties As New GI_App
    ''' <summary>
    ''' Two elements, indices 0 and 1; HiroshimaUtiwakeSave passes index 0 when it saves.
    ''' </summary>
    Private _intSekisanNo(1) As Integer
    Private _lstU000_U040_Kijyun As New List(Of H2Classes.Model.Row_U000_U040)
    Private _lstU000_U040_Taisyo As New List(Of H2Classes.Model.Row_U000_U040)

    ' プログレス用
    Private _oldTreeItemID As Integer = -1

    Public Shared gstrWorkExcelFileFullPath As String = ""          ' 現在ワーク用で処理中のエクセルファイルのフルパス(見本用だけでコードテーブルは上下反転前のものを使う)
    Public Shared gintEsc As Integer = 0
    Public Shared gstr明細種類機能 As String = ""
    Public Shared gdic定数 As New Dictionary(Of String, Object)
    Public Shared gblnIH版 As Boolean = False
    Public Shared gbln巨大設計書F As Boolean = False
    Public Shared gblnDicKoumoku退避F As Boolean = True
    Public Shared gdicIconImage As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Eleven elements, indices 0 to 10; the comment names slots 1 to 3.
    ''' </summary>
    Private _strTemplateID(10) As String                ' (1)設計書内訳書  (2)設計書内訳書 & 数量計算書(設計書内訳書.xlsx) (3)設計書内訳書 & 年平均平米計算書
    Private _intPageOld As Integer = -1               ' _intPageChangengeの移行用
    Private _strTemplateExcelFileWorkPath As String = ""    ' ワーク内のテンプレートエクセルファイルのフルパス
    Private _lstTemplateProperty As New List(Of TemplateProperty)   ' 標準出力帳票用テンプレート

    Private _intPageNo_old As Integer = -1
    Private _intTabindex_old As Integer = -1

    Private _strGcSSCodeTukekaePatern_Copy As String = ""
    '-- コード付替用追加 --
    Private _intCodeTukekaeF As Integer = 0
    Private _intCodeTukekae_SortF As Integer = 0
    Private _intCodeTukekae_SelectionChangeF = 0
    Private _intCodeTukekae_RowCollectionChangeF = 0
    Private _intCodeTukekae_H2SelectionChangeF As Integer = 0
    Private _strSyuryoF As String = ""
    Private _strSyuturyokuMode_org As String = ""

    Private _intSortF As Integer = 0        ' ソート中フラグ
    Private _intPaternF As Integer = 0        ' パターン中フラグ
    ''' <summary>
    ''' While this is not 0, the SizeChanged and ScaleSlider handlers skip fitting the preview, so
    ''' the starting value 2 holds that fitting back during startup.
    ''' </summary>
    Private _intKaishiF As Integer = 2        ' 開始フラグ


    Private _int印刷枠変更F As Integer = 0     ' 印刷枠変更状態

    '##### 2020/06/03 箇所（住所）
    Private _strOutputPath As String = ""

    Private _lstT400 As New List(Of H2Classes.Model.DataSet_Sonota.T400Row)
    '-- 20200226146 --
    '-- 20200911075 --
    Private _dicL002_L003 As New Dictionary(Of Integer, Integer)
    Private _intDebug As Integer = 0
    ''' <summary>
    ''' The constructor taking dic定数 always overwrites this, so the True only lasts when the
    ''' parameterless constructor is used.
    ''' </summary>
    Private _bln高速出力F As Boolean = True        '２０２１／０７／０２　追加（２０２１／０３／２２）試験依頼
    Private _blnHiroshimaPreview As Boolean = False

    Private tm_帳票パターンコンボ As New System.Windows.Forms.Timer '2023/05/02 帳票パターン変更時にタイマーイベント用に追加 ADD　

    Private _Innsatu_ViewModel As New Innsatu_ViewModel

    ''' <summary>
    ''' Read while the window is constructed; ControlConfigLoad and ControlConfigSave write their
    ''' warnings through these two loggers.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    Private Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)        ' プロテクト用

    Private Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)

    ' スキマ設計データセット（スキマ設計テーブル）
    Private _dsSys As H2Classes.Model.DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), H2Classes.Model.DataSet_Sys)

    ' スキマ設計データセット（スキマ設計テーブル）
    Public _dsSekkeisyo As H2Classes.Model.DataSet_Sekkeisyo = TryCast(Application.Current.Properties("dataset_sekkeisyo"), H2Classes.Model.DataSet_Sekkeisyo)
    ' スキマ作業データセット（スキマ作業テーブル）
    Public _dsSagyo As H2Classes.Model.DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), H2Classes.Model.DataSet_Sagyo)
    ' スキマ標準データセット（スキマ標準テーブル）
    Private _dsHyoujyun As H2Classes.Model.DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), H2Classes.Model.DataSet_Hyoujyun)
    ' スキマ標準データセット（作業時間1テーブル）
    Private _dsUser As H2Classes.Model.DataSet_User = TryCast(Application.Current.Properties("dataset_user"), H2Classes.Model.DataSet_User)
    ' 標準明細学習データセット（標準字下テーブル）
    Private _dsGakusyu As H2Classes.Model.DataSet_Gakusyu = TryCast(Application.Current.Properties("dataset_gakusyu"), H2Classes.Model.DataSet_Gakusyu)

    Private _dsSonota As H2Classes.Model.DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), H2Classes.Model.DataSet_Sonota)
    Private _ViewModel_Innsatu1 As New H2Classes.ViewModel.ViewModel_Innsatu
    ''' <summary>
    ''' Set to True by ControlConfigIntializeForm once the saved window settings have been applied.
    ''' </summary>
    Private _blnIntializedForm As Boolean = False


    ''' <summary>
    ''' 8 makes Closing check for unsaved breakdown edits; クリア resets it to 0, and answering No on
    ''' close sets it to 1.
    ''' </summary>
    Private _intSakuseiHiroshimaF As Integer = 0
    ''' <summary>
    ''' The breakdown handlers set these edit flags to 1, and HiroshimaUtiwakeSave puts both back to
    ''' 0 after a save succeeds.
    ''' </summary>
    Private _intHiroshimaEditF As Integer = 0
    Private _intHiroshimaHyoshiEditF As Integer = 0
    ' ADD 2022/02/09 START Coverが押されたか確認
    Private command_Hiroshima_Meisaioutputcheck_Initialize As New RoutedCommand
    'ADD-END 2022/02/09

    Dim _intCol労務入力開始列 As Integer = 4

    ''' <summary>
    ''' 印刷パネル
    ''' </summary>
    ''' <param name="dic定数"></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef dic定数 As Dictionary(Of String, Object))
        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
        ' Ticks every 500 ms; it only runs the handler once the timer is started.
        tm_帳票パターンコンボ.Interval = 500 '2023/05/02
        AddHandler tm_帳票パターンコンボ.Tick, AddressOf 帳票パターンコンボ_Timer                  '2023/05/02

        ' ★2022/01/19 Ⅰ型帳票改造
        ' すごく大きく開く
        Me.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width * 0.9
        ' Uses 90% of the primary screen's working area in each direction, for example a 1920 wide
        ' area gives a width of 1728.
        Me.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height * 0.9

        Dim dic As New SkClasses.Common.Dictionary()

        ' 表示モードのスペース除去
        If dic定数.ContainsKey("表示モード") Then
            ' _dic定数 holds the same dictionary object, so the caller's entry loses its spaces as
            ' well.
            dic定数("表示モード") = Replace(dic定数("表示モード"), " ", "")

        End If
        _dic定数 = dic定数

        ' Defaults to 0 when the design document number is missing.
        _intSekeisyoNo = dic.ValueGet(_dic定数, "設計書No", 0)
        '== 20200820131 ==
        'T400から
        _strOutputPath = dic.ValueGet(_dic定数, "出力先パス", Global_Variable.Temp_Path)

        '-- 2019/03/29 H2版対応 --
        If IsNumeric(dic.ValueGet(_dic定数, "ProKubu", "")) Then
            ' Any numeric ProKubu of 19 or more selects the IH edition, for example "19" gives
            ' True and "18" gives False; a value that is empty or not numeric gives False. The
            ' result is Shared, so every window sees it.
            If CInt(dic.ValueGet(_dic定数, "ProKubu", "")) >= 19 Then
                gblnIH版 = True
            Else
                gblnIH版 = False
            End If
        Else
            gblnIH版 = False

        End If

        Dim strFast As String = dic.valueGet2(_dic定数, "パラメータセンタ設定_優先順, 印刷等出力機能設定,スプレッドを使用した高速化機能指定", "")
        ' Fast output is switched on only in the IH edition, and only when the setting is blank or
        ' "使用する"; a setting such as "使用しない" switches it off.
        If (String.IsNullOrWhiteSpace(strFast) Or strFast.Trim = "使用する") AndAlso gblnIH版 Then
            CheckBox_Fast.IsChecked = True
            _bln高速出力F = True
        Else
            CheckBox_Fast.IsChecked = False
            _bln高速出力F = False
        End If

        ' In demo mode the box is shown even outside the IH edition, but there it stays unchecked
        ' because of the check above.
        If Global_Variable.Program_Mode = 1 OrElse gblnIH版 Then
            ' ProMode=1（デモ版）の時、H2 インストール(IH版）とする
            CheckBox_Fast.Visibility = Visibility.Visible
        Else
            CheckBox_Fast.Visibility = Visibility.Collapsed
        End If
        ' add 20210714
        Current = Me

    End Sub

    ''' <summary>
    ''' Builds only the markup: no timer handler, sizing or startup values are set, so _dic定数 stays
    ''' the empty dictionary from its field.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
    End Sub

    Private Sub H2_Insatu_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' A close that arrives while the window is disabled is cancelled. ContentRendered enables
        ' the window again before it closes it, so that close gets through.
        If Not Me.IsEnabled Then
            e.Cancel = True
        End If
        ' The window and the three exit buttons stay disabled while the close is being handled,
        ' and each path that keeps the window open enables them again.
        Me.IsEnabled = False
        RibbonButton_Syuryo.IsEnabled = False
        RibbonButton_Syuryo_CodeTukekae.IsEnabled = False
        RibbonButton_Syuryo_CodeTikan.IsEnabled = False

        ' The check only applies when the flag is 8. With edits pending, Yes saves the breakdown;
        ' No clears the cover edit flag and sets the state to 1 without saving.
        If _intSakuseiHiroshimaF <> 0 AndAlso _intSakuseiHiroshimaF = 8 Then
            GcSS_Hiroshima_Hyoshi.CommitCellEdit(True)
            If _intHiroshimaEditF = 1 OrElse _intHiroshimaHyoshiEditF = 1 Then
                If MessageBox.Show("広島県新様式内訳書のデータが編集されています。保存しますか？" & vbCrLf & "　「はい」　⇒　保存して閉じる。" & vbCrLf & "　「いいえ」　⇒　保存しないで閉じる。", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    HiroshimaUtiwakeSave()
                Else
                    _intHiroshimaHyoshiEditF = 0
                    _intSakuseiHiroshimaF = 1
                End If
            End If
        End If

        ' While Group01_04 is visible, a close request only ends that view through Keihimeisai
        ' with "終了". The close is cancelled, so the window stays open and it and the three exit
        ' buttons are enabled again. The group is shown only in that view (it starts collapsed).
        If Group01_04.Visibility = Visibility.Visible Then
            Dim intRow As Integer = GcSSTeigi.ActiveRowIndex
            Keihimeisai(intRow, "終了")
            e.Cancel = True
            RibbonButton_Syuryo.IsEnabled = True
            RibbonButton_Syuryo_CodeTukekae.IsEnabled = True
            RibbonButton_Syuryo_CodeTikan.IsEnabled = True
            Me.IsEnabled = True
            Exit Sub
        End If

        ' A normal close saves the print settings through RibbonButtonSyuryo, stores the learned
        ' window layout, resets the public variables and returns without cancelling, so the window
        ' closes while still disabled.
        If _intClose = 0 Then
            Ribbon.IsMinimized = False
            RibbonButtonSyuryo()
            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":学習データ保存開始")
            ControlConfigSave()
            Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":学習データ保存終了")
            パブリック変数初期化()
            Exit Sub
        End If

        ' With _intClose not 0, as Loaded sets it in 起動 mode, no saving is done and the controls
        ' are enabled again before the window closes.
        RibbonButton_Syuryo.IsEnabled = True
        RibbonButton_Syuryo_CodeTukekae.IsEnabled = True
        RibbonButton_Syuryo_CodeTikan.IsEnabled = True
        Me.IsEnabled = True
    End Sub

End Class
