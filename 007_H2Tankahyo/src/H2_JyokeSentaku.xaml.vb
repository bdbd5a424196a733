' Holds the per-window state of the H2_JyokeSentaku WPF window; this part of the partial class
' declares fields only and no methods. Shared services (logs, protection, common variables,
' culture) are read from Application.Current.Properties when each window instance is constructed.
' The remaining fields are the current and previous condition selections, the lists and
' dictionaries that drive what the detail, formula, variable and heading rows show, combobox input
' flags and brushes, and the learning (学習) settings. The class implements IDisposable, and
' disposedValue records whether disposal has already run.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Tankahyo.H2_JyokeSentaku
Imports H2Classes.Model
Imports H2Classes.Model.JyokenMeisai
Imports H2Classes.ViewModel
Imports H2Classes.Window.Help
Imports SkClasses
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.DB.SkDatabase
Imports SkClasses.WPF
Imports SkClasses.WPF.Windows
Imports SkClasses.WPF.Windows.Controls
Imports SkClasses.WPF.Windows.Controls.Table
Imports SkClasses.WPF.Windows.SpreadGrid
Imports SkProtection
Imports SkProtection.SkProtection

Partial Public Class H2_JyokeSentaku
    Inherits System.Windows.Window
    Implements IDisposable

#Region "変数"
    ''' <summary>
    ''' TryCast gives Nothing when a key is absent or holds another type, so any of these five
    ''' fields can be Nothing. The initializers run during construction, so the application must
    ''' store these properties before any instance of this window is created.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
    Private Global_Protect As SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection_GI)
    Private Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable) '共通変数
    Private Global_CultureInfo As CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), CultureInfo)

    ''' <summary>
    ''' Each window instance gets its own SkStringData.
    ''' </summary>
    Private skData As New SkStringData
    Private _intJyokenNo_Open As Integer  '開いたタイミングの工種位置を保持しておくための変数　一覧で工種を押して開いた場合のみ_intGyo_Jyokenの値が変わるので、その前に値を保持しておく必要がある　条件選択の作成のためのみの変数

    ''' <summary>
    ''' Both condition arrays start as Nothing because no array is allocated here; code that
    ''' compares them has to allow for that until they are assigned.
    ''' </summary>
    Private _strJyoken As String() '現在の条件
    Private _strJyoken_Old As String() '条件が変更になったかチェックする為に使用
    Private _lstJyoken As List(Of JyokenClass)
    Private _lstJyokenMeisai As List(Of Jyoken_Meisai) '明細の条件
    Private _lstTankahyoMeisai As List(Of Tankahyou_Meisai) '明細の表示制御
    Private _lstTankahyoShiki As List(Of Tankahyou_Shiki) '式の表示制御
    Private _lstTankahyoHensu As List(Of Tankahyou_Hensu) '変数定数の表示制御
    Private _lstTankahyoHyodai As List(Of Tankahyou_Hyodai) '表題の表示制御
    Private _intClose As Integer '終了時コードの設定で使う
    Private _intMeisaiGyo As Integer '明細の行を保持しておくための変数
    ''' <summary>
    ''' Integer fields default to 0, so before it is set this row count points at the first row.
    ''' </summary>
    Private _intMaxRow_Jyoken As Integer '条件のdgrJyokenの最大行数 初期表示時に最下段に自動スクロールするときに使う
    Private _lstKisoTanka As List(Of KisoTanka) '基礎単価（出力用）
    Private _lstKisotankaItiran As List(Of KisoTanka) '基礎単価の一覧
    Private _ContextMenu1 As ContextMenu

    ''' <summary>
    ''' Both flags are plain fields and are not reset automatically between events; a handler that
    ''' sets one must clear it itself.
    ''' </summary>
    Private _Jyoken_SelectChangeF As Integer '条件のcomboboxの再設定　Jyoken_SelectionChangedイベントの再セット用にしか使ってない

    Private _intB未完了F As Integer '優先的に決定の一覧で採用されていなかったデータ用のフラグ 未完了の時　発注者からのデータは無い扱い
    ''' <summary>
    ''' Declared As Object, so it can hold a value of any type and comparisons on it are late-bound.
    ''' </summary>
    Private _int条件再設定F As Object  '再設定する場合の処理で使っている

#Region "連番用の変数"
    Private _intGyo_Jyoken_old As Integer '前の行を保持しておくための変数 条件変更開始のときの行と、その前の行の保持

    ''' <summary>
    ''' These five flags are independent, one per combobox, so suppressing the automatic-numbering
    ''' path for one combobox does not affect the others.
    ''' </summary>
    Private _intComboBox_賃料補正_SelectionChanged_F As Integer '自動設定による連番用のフラグ
    Private _intComboBox_賃料長期補正_SelectionChanged_F As Integer '自動設定による連番用のフラグ
    Private _intComboBox_損率補正_SelectionChanged_F As Integer '自動設定による連番用のフラグ
    Private _intComboBox_鉄筋工補正_SelectionChanged_F As Integer '自動設定による連番用のフラグ
    Private _intComboBox_明細ユーザー集計区分_SelectionChanged_F As Integer '自動設定による連番用のフラグ
    Private _IsEnableItiranSentakuGakysyu As Boolean '自動連番を行うための一覧選択学習
#End Region


    ''' <summary>
    ''' All four dictionaries are declared without New and stay Nothing until assigned. The
    ''' corrected values and both area-dependent value sets are Decimal, keyed by String.
    ''' </summary>
    Private _dicHosei As Dictionary(Of String, Decimal) '現在の補正値を格納する
    Private _dicShiki_Hosei_Moji As Dictionary(Of String, String) '計算式中の補正値の個所を補正値の連番で置き換えるための文字列を格納する
    Private _dicAtaiKijyun As Dictionary(Of String, Decimal) '現在の基準値を格納する　地域によって値が変わるため
    Private _dicAtaiTiku As Dictionary(Of String, Decimal) '現在の値を格納する　地域によって値が変わるため

    Private _intComboboxIndex As Integer
    ''' <summary>
    ''' Defaults to False, meaning the combobox is treated as driven by the mouse until keyboard
    ''' input sets it.
    ''' </summary>
    Private _blnConbobox_keyDown As Boolean 'コンボボックスへキーボード入力中はtrue
    Private _combobox_Current As ComboBox 'コンボボックスのイベントを発生させるため

    ''' <summary>
    ''' Integer screen coordinates, kept as a pair so that a later position can be subtracted from
    ''' them to get how far the pointer moved.
    ''' </summary>
    Private _intX_old As Integer 'Combobox_MouseLeftButtonUp処理に置いてマウスのポインタの移動量が少ししかない場合は縮小する為に絶対位置を保持しておく
    Private _intY_old As Integer 'Combobox_MouseLeftButtonUp処理に置いてマウスのポインタの移動量が少ししかない場合は縮小する為に絶対位置を保持しておく
    Private bln条件選択完了F As Boolean '最後の表示完了をエンターキー以外で行った場合用のフラグ

#Region "基礎単価一覧用の変数"
    Private _intGyo_JyokenOld_自動積上 As Integer '前の行を保持しておくための変数 主に基礎単価一覧の条件変更開始でしか使ってない
#End Region

#Region "ヘルプ用"
    Private _blnitem_IsMouseOver As Boolean

    Private _dicGakusyuvalue_条件チェック As Dictionary(Of String, String)
#End Region

#Region "条件の色の設定"
    ''' <summary>
    ''' Class-level Dim declarations are Private in a class. The brushes are grouped by selected or
    ''' unselected, mouse or keyboard, and the plain, 県単価 and 登録単価 variants; all start as Nothing.
    ''' </summary>
    Dim _sld_Combobox_selectted_ForColor_Mouse As SolidColorBrush
    Dim _sld_Combobox_selectted_ForColor_KeyBord As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_KeyBord As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_Mouse As SolidColorBrush

    Dim _sld_Combobox_Unselectted_ForColor_Mouse As SolidColorBrush
    Dim _sld_Combobox_Unselectted_BackColor_Mouse As SolidColorBrush

    Dim _sld_Combobox_selectted_ForColor_県単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_ForColor_Mouse_県単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_ForColor_KeyBord_県単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_Mouse_県単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_KeyBord_県単価 As SolidColorBrush

    Dim _sld_Combobox_Unselectted_ForColor_県単価 As SolidColorBrush
    Dim _sld_Combobox_Unselectted_BackColor_県単価 As SolidColorBrush

    Dim _sld_Combobox_selectted_ForColor_登録単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_登録単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_ForColor_Mouse_登録単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_ForColor_KeyBord_登録単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_Mouse_登録単価 As SolidColorBrush
    Dim _sld_Combobox_selectted_BackColor_KeyBord_登録単価 As SolidColorBrush

    Dim _sld_Combobox_Unselectted_ForColor_登録単価 As SolidColorBrush
    Dim _sld_Combobox_Unselectted_BackColor_登録単価 As SolidColorBrush

#End Region

    Private _blnDoubleClickF As Boolean 'コンボボックスのトグル処理を行う為 マウス用
    Private _blnComboBox_SelectionChanged_F As Boolean 'コンボボックスの値が変更された検知用 マウス用

    Private _int新規開始 As Integer 'aboutボックスの起動 aboutbox用所

    Private _blnMouseLeftButton As Boolean
    Private _blnEnter As Boolean
    Private _blnScroll As Boolean

    Private _intdebug As Integer
    ''' <summary>
    ''' Starts at 0, so the first tab-change event compares against tab index 0.
    ''' </summary>
    Private _intTabControl1_SelectedIndex_Old As Integer  'タブの変更イベントは初期化時やcsv読込時に適正な設定のため何度でも発生するため、前回のタブのインデックスを保持しておき、イベント中でタブを指定した場合にイベントを抜けるようにする

    Private _blnEnableTyokusetuNyuryokuAndHosei As Boolean 'この変数の更新時はsetupcolums\setBinding処理を実行する必要がある、この変数は直接編集ではなく必ず関数経由で更新する

    Private _decHyodaiGokeiIni As Decimal
    Private _decHyodaiTankaIni As Decimal
    Private _strHyodaiM900Ini As String
#End Region

#Region "選択した条件を一旦保持する"
    ''' <summary>
    ''' Both dictionaries are Nothing until created and map String keys to String condition values.
    ''' </summary>
    Private _dicSelectedJoken As Dictionary(Of String, String)
#End Region

#Region "選択した条件を一旦保持する"
    Private _dicHikitugiJoken As Dictionary(Of String, String)
#End Region

    ''' <summary>
    ''' A new GI_App is created for each window instance at construction.
    ''' </summary>
    Private App_Properties As New GI_App

    Private _GakusyuSaveDirectoryPath As String '学習の保存パス
    ''' <summary>
    ''' Array of ControlPropertyConfig; Nothing until assigned.
    ''' </summary>
    Private _defultConfigSource As skClasses.WPF.Gakusyu.ControlPropertyConfig()

    Private _ControlConfigLoadComplete As Boolean '選択一覧の保存処理が複数回発生するのを防止するフラグ

    Private _GakusyuDataVersion As Integer
    Private _blnJyokenTabUnenable As Boolean

    ''' <summary>
    ''' False until Dispose runs; the standard IDisposable pattern checks this flag so that repeated
    ''' Dispose calls do nothing after the first.
    ''' </summary>
    Private disposedValue As Boolean

#Region "コントロール"
#End Region
End Class
