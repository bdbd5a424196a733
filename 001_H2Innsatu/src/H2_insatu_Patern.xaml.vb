' A dialog for editing print patterns held in the nested dictionary _dic帳票, where the outer key is
' a pattern ID and each value holds pattern-level string fields plus one dictionary per template
' ID. gcssPatern lists the patterns, and GcSSTeigi shows the templates of the pattern named by
' _strOldPatternID. When the selection moves, the code first writes the definitions grid back into
' the previous pattern through ChyohyoPaternUpdate, then redraws both grids for the new row. The
' flags _intTeigF and _intCopyF make grid event handlers return early while the code itself
' rebuilds a grid. Row-header context menus are wired on the first right-click, copy and paste
' pass keys as "key=value;" strings, and layout settings are loaded in the constructor, applied on
' Loaded and saved on Closing.
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports skClasses.WPF.Gakusyu
Imports SkClasses.Win.SkGcSpread
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common

Partial Public Class H2_insatu_Patern
    Implements IDisposable
    ''' <summary>
    ''' Pattern ID to pattern dictionary. Inside each pattern, values that are String or Nothing are
    ''' pattern fields such as 分類1, and every other value is a template dictionary keyed by its
    ''' テンプレートID.
    ''' </summary>
    Public Property _dic帳票 As New Dictionary(Of String, Object)
    Public Property _dicコード付替 As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Inside this class this dictionary is only read, through ValueGet with a default of "", so
    ''' lookups return that default unless a caller fills it.
    ''' </summary>
    Public Property _dic設定値 As New Dictionary(Of String, Object)
    Public Property _dic定数 As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Set to 1 while the code repopulates the grids, so that the selection and row-collection
    ''' handlers ignore the events caused by that work.
    ''' </summary>
    Dim _intTeigF As Integer = 0
    ''' <summary>
    ''' Holds the pattern whose templates GcSSTeigi currently shows. ChyohyoPaternUpdate writes the
    ''' grid back under this ID before another pattern is displayed, and it is "" when gcssPatern
    ''' has no rows.
    ''' </summary>
    Dim _strOldPatternID As String = ""
    Dim _intOldPattern_ActiveRowIndex As Integer = -1
    ''' <summary>
    ''' Holds the key of one copied definition row. A non-blank value enables the "貼り付け" item in the
    ''' GcSSTeigi menu.
    ''' </summary>
    Dim _strgcssTeigi_Copy As String = ""
    ''' <summary>
    ''' Holds one key per row of the copied range. A paste walks this list and inserts each entry in
    ''' turn.
    ''' </summary>
    Dim _lstGcssTeigi_Copy As New List(Of String)
    ''' <summary>
    ''' Holds "パターンID=&lt;id&gt;" from the last pattern copy. Every paste attempt clears it in its
    ''' Finally block, so one copy allows one paste.
    ''' </summary>
    Dim _strgcssPatern_Copy As String = ""
    Dim _intPatternDisp As Integer = 0
    ''' <summary>
    ''' Set to 1 once the menu Click handlers have been attached. Without it, each right-click would
    ''' add another copy of every handler.
    ''' </summary>
    Dim _intgcssPaternMenuHeader_F As Integer = 0
    Dim _intGcSSTeigiMenuHeader_F As Integer = 0
    ''' <summary>
    ''' Hold the row keys captured by the last right-click. The remove handlers read them, which is
    ''' why deletion acts on the clicked row and not the active row.
    ''' </summary>
    Dim _strMouseHitRow_PatternID As String = ""
    Dim _strMouseHitRow_TeigiID As String = ""
    ''' <summary>
    ''' Holds the テンプレートID captured at CellBeginEdit. CellEditEnded compares against it and restores
    ''' it when a rename is refused.
    ''' </summary>
    Dim _strTeigi_OldCellValue = ""
    Dim _strTeigi_OldPatternID = ""
    Dim _strPattern_OldCellValue = ""
    Dim _strTemplateExcelFileWorkPath As String
    Dim _strWorkExcelFileFullPath As String
    ''' <summary>
    ''' A copy of the right-clicked pattern's dictionary, passed to the pattern remove routine.
    ''' </summary>
    Dim _DicMouseHitRow_PatternID As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Set to 1 while a paste, a classification change or the end of a cell edit rebuilds
    ''' gcssPatern. The selection, row-collection and combo-box handlers exit while it is set.
    ''' </summary>
    Dim _intCopyF As Integer = 0
    ''' <summary>
    ''' 0 means the window is being closed from outside the buttons, so Closing asks for
    ''' confirmation. OK and Cancel set it to 1 to skip that prompt.
    ''' </summary>
    Dim _intClose As Integer = 0
    ''' <summary>
    ''' Delays the tooltip on the 備考 columns. MouseMove starts the timer and timer_tick opens the
    ''' tooltip.
    ''' </summary>
    Dim _dtToolTip As New DispatcherTimer
    Dim _ToolTip1 As New ToolTip
    ''' <summary>
    ''' Shared objects are read from Application.Current.Properties by key while the fields
    ''' initialize. TryCast leaves a field Nothing when its key is missing or holds another type.
    ''' </summary>
    Dim myEventlog As SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkLog.SKEventLog)
    Dim myFilelog As SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_Variable As H2Classes.Model.Global_Variable = TryCast(Application.Current.Properties("variable"), H2Classes.Model.Global_Variable)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Dim _dsSys As DataSet_Sys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
    Dim _dsSonota As DataSet_Sonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    Dim _intSortF As Integer = 0
    ''' <summary>
    ''' Used when saving to reload a pattern into a fresh dictionary before it is written to a file.
    ''' </summary>
    Dim _ViewModel_Innsatu1 As New ViewModel_Innsatu
    Dim _intGcSSTeigi_CopyRowCount As Integer
    Private _GakusyuPath As String

    ''' <summary>
    ''' The default layout settings, captured from the controls. _ConfigSource holds the user's
    ''' saved settings, which are applied over these defaults.
    ''' </summary>
    Private _defultConfigSource As List(Of ControlPropertyConfig)
    Private _ConfigSource As List(Of ControlPropertyConfig)


    ''' <summary>
    ''' Set on Loaded. ControlConfigSave records the grid layouts only when these are True, so
    ''' closing before the grids are filled leaves their saved settings untouched.
    ''' </summary>
    Private _gcssPatern_Showed As Boolean
    Private _GcSSTeigi_Showed As Boolean

#Const DEBUG = 0

    ''' <summary>
    ''' 初期化　
    ''' </summary>
    ''' <param name="dic帳票"></param>
    ''' <remarks></remarks>
    Sub New(ByVal dic帳票 As Dictionary(Of String, Object), ByVal strTemplateExcelFileWorkPath As String, ByVal strWorkExcelFileFullPath As String,
            ByVal dicコード付替 As Dictionary(Of String, Object), ByVal dic定数 As Dictionary(Of String, Object))

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Me._dic帳票 = dic帳票
        ' The constructor does not receive _dic設定値, so it stays empty here.
        Me._dicコード付替 = dicコード付替
        Me._dic定数 = dic定数

        ' Both paths are kept for the template copy and move routines that act on the work Excel
        ' file.
        Me._strTemplateExcelFileWorkPath = strTemplateExcelFileWorkPath
        Me._strWorkExcelFileFullPath = strWorkExcelFileFullPath


        ' Window-level settings are applied here, before the window is shown. Grid settings wait
        ' for SSConfigSettei on Loaded, after the grids have columns and rows.
        ControlConfigLoad()

    End Sub

    ''' <summary>
    ''' Handles every close, whether from the buttons, the window frame or DialogResult.
    ''' </summary>
    Private Sub H2_insatu_Pattern_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Disables the buttons while the prompt is open so they cannot be clicked again. They are
        ' re-enabled at the end in case the close is cancelled.
        Me.Button_OK.IsEnabled = False
        Me.Button_Cancel.IsEnabled = False

        If _intClose = 0 Then
            If MessageBox.Show("編集内容を破棄して、画面を閉じてもよろしいですか。",
                           "確認", MessageBoxButton.OKCancel, MessageBoxImage.Exclamation) = MessageBoxResult.OK Then
                ' The layout is saved even when the edits are discarded.
                Me.ControlConfigSave()
                Me.DialogResult = False
            Else
                ' Cancelling the close keeps the window open with its edits intact.
                e.Cancel = True
            End If
        Else
            ' OK and Cancel close without a prompt. The flag is reset so that a later close from
            ' outside the buttons asks again.
            Me.ControlConfigSave()
            _intClose = 0
        End If

        Me.Button_OK.IsEnabled = True
        Me.Button_Cancel.IsEnabled = True

    End Sub


    ''' <summary>
    ''' Spreadセル表示まで実施
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub H2_insatu_Patern_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Blocks grid event handlers while the grids are built. SS_Saihyouji also clears this flag
        ' when it ends.
        _intTeigF = 1
        Dim Model_Insatu As New H2_Insatu_ViewModel
        ' Passes the program mode and the CheckBox_Syanai control to KengenCheck.
        Model_Insatu.KengenCheck(Global_Variable.Program_Mode, CheckBox_Syanai)
        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern

        ' Sets up the columns of both grids before any data is loaded into them.
        Model_PaternIti.gcSSPaternitiran_Set("パターン", "パターン", gcssPatern)
        Model_PaternIti.gcSSTeigi_Set(GcSSTeigi)

        ' Fills both grids and sets _strOldPatternID from the active row.
        SS_Saihyouji(_dic帳票, gcssPatern, GcSSTeigi, CheckBox_Hyoji, CheckBox_Syanai)

        _intTeigF = 0

        ' Shows the pattern list, then the details of row 0.
        Model_PaternIti.gcssPatern_Disp(_dic帳票, gcssPatern, CheckBox_Hyoji, CheckBox_Syanai)
        Model_PaternIti.gcssPaternitiran_Disp_Row(gcssPatern, 0, CheckBox_Hyoji, CheckBox_Syanai)

        ' From this point, ControlConfigSave includes both grids in the saved layout.
        Me._gcssPatern_Showed = True
        Me._GcSSTeigi_Showed = True

        '画面表示の設定をコントロールごと読み込み
        SSConfigSettei()


        ' Applies the standard sort when the restored checkbox state is checked. The ordering
        ' would be lost if this ran before SSConfigSettei.
        If CheckBox_帳票パターン_標準の並び.IsChecked = True Then
            帳票パターン_標準の並び()
        End If

        ' Runs the selection logic once for the current row, which also sets the row-drag mode of
        ' GcSSTeigi for that pattern.
        gcssPaternSelectionChanged(gcssPatern)
        ' The tooltip waits 500 ms. The Tick handler is detached while an editor is open and
        ' attached again when a cell edit ends.
        _dtToolTip.Interval = New TimeSpan(0, 0, 0, 0, 500)
        AddHandler _dtToolTip.Tick, AddressOf timer_tick

    End Sub

    ''' <summary>
    ''' コントロールをクリア後、再表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SS_Saihyouji(ByVal dic帳票 As Dictionary(Of String, Object), ByRef GcSSP As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                             ByRef GcSST As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal CheckBox_Hyoji1 As CheckBox, ByVal CheckBox_Syanai1 As CheckBox)
        ' Remembers the active row before the grid is refilled so the same row can be selected
        ' afterwards.
        Dim intSelectedRowIndex As Integer
        _intTeigF = 1
        intSelectedRowIndex = GcSSP.ActiveRowIndex
        Dim model_PaternIti As New H2_Insatu_ViewModelPatern
        Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":gcssPaternitiran_Dis")
        ' Fills the gcssPatern field directly. Every caller passes that same grid as GcSSP, so
        ' both names refer to one control.
        model_PaternIti.gcssPaternitiran_Disp(dic帳票, gcssPatern, CheckBox_Hyoji1, CheckBox_Syanai1)
        Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":gcssPaternitiran_Dis1")
        ' IDs are read only when rows exist. An empty grid leaves the current pattern as "" and
        ' the index at 0.
        If GcSSP.RowCount > 0 Then
            ' The active cell moves to row 0 while the definitions come from the remembered row.
            ' For example, with row 3 remembered, GcSST shows row 3's templates and the deferred
            ' Select below moves the selection back to row 3.
            GcSSP.ActiveCellPosition = New CellPosition(0, "パターンID")
            Dim strPatternID As String = GcSSP(intSelectedRowIndex, "パターンID").Value
            model_PaternIti.gcTeigi_Disp(strPatternID, GcSST, dic帳票, CheckBox_Hyoji1, CheckBox_Syanai1)
            Trace.WriteLine(Date.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":gcssPaternitiran_Dis2")


            ' Records the displayed pattern so the next selection change writes GcSST back under
            ' this ID.
            Me._strOldPatternID = GcSSP(intSelectedRowIndex, "パターンID").Value
            Me._intOldPattern_ActiveRowIndex = intSelectedRowIndex

        Else
            Me._strOldPatternID = ""
            Me._intOldPattern_ActiveRowIndex = 0
        End If
        ' Queued at ApplicationIdle so the selection is applied after the dispatcher has finished
        ' its higher-priority work on the refilled grid.
        Me.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.ApplicationIdle, New Action(Sub() gcssPatern.Select(New CellRange(intSelectedRowIndex, 1, 1, 1), SelectionType.DotOnActiveCell)))

        _intTeigF = 0
    End Sub


    ''' <summary>
    ''' gcssPatern行の選択イベント⇒SelectionChangedイベントでも、行を選択⇒上下移動ボタン⇒フォーカスの設定をすると特定行を選択しない限りSelectionChangedイベントが発生（●●）
    '''　従って、上りボタン選択時にActiveRowIndexがマイナス１となり、ActiveRowIndexを利用したgcssPatern上下移動関連の処理
    '''　で"インデックス -1 はコレクションの境界外です。"のエラーが発生してた。
    '''　⇒CellEditEndinイベントでもSelectionChangedイベントが発生するため、_intCopyFの有無を確認すること
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_SelectionChanged(sender As Object, e As EventArgs)
        ' Ignores the selection changes raised while a paste or cell-edit rebuild is running.
        If _intCopyF = 1 Then Exit Sub
        gcssPaternSelectionChanged(gcssPatern)
    End Sub

    ''' <summary>
    ''' gcssPatern行の選択イベント
    ''' </summary>
    ''' <param name="gcssPatern"></param>
    ''' <remarks></remarks>
    Private Sub gcssPaternSelectionChanged(ByRef gcssPatern As GrapeCity.Windows.SpreadGrid.GcSpreadGrid)

        '表の空 or 並べ替え中は処理しない 
        'SelectChangedイベントは複数行表示後と並べ替え中に呼ばれる
        If gcssPatern.Columns(0).Header Is Nothing Then Exit Sub
        ' A rebuild in progress also reaches this method through CheckBox_Click and Loaded, so the
        ' flag is checked here as well.
        If _intCopyF = 1 Then Exit Sub
        'CellPosition(0, "パターンID")でパターンIDを無効にすると、マイナス１で落ちる
        If gcssPatern.ActiveRowIndex < 0 Then Exit Sub

        ' Exits during programmatic updates, and when the grid has focus and the active row's ID
        ' equals the displayed pattern, meaning the selection moved within the same pattern.
        If _intTeigF = 1 Or (_strOldPatternID = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value And gcssPatern.IsFocused) Then Exit Sub
        _intTeigF = 1

        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern

        Dim strPatternID As String

        ' Writes the definitions grid back into the previous pattern before gcTeigi_Disp replaces
        ' it. Reversing the order would lose those edits.
        Model_PaternIti.ChyohyoPaternUpdate(_strOldPatternID, gcssPatern, GcSSTeigi, _dic帳票, _intOldPattern_ActiveRowIndex)
        If gcssPatern.ActiveRowIndex >= 0 Then
            Model_PaternIti.gcssPaternitiran_Disp_Row(gcssPatern, gcssPatern.ActiveRowIndex, CheckBox_Hyoji, CheckBox_Syanai)
        End If
        strPatternID = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value

        ' Loads the templates of the newly selected pattern into GcSSTeigi.
        Model_PaternIti.gcTeigi_Disp(strPatternID, GcSSTeigi, _dic帳票, CheckBox_Hyoji, CheckBox_Syanai)

        ' Records the new pattern so the next change writes GcSSTeigi back under the right ID.
        Me._strOldPatternID = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value
        Me._intOldPattern_ActiveRowIndex = gcssPatern.ActiveRowIndex

        Model_PaternIti.gcssPatern_Disp(_dic帳票, gcssPatern, CheckBox_Hyoji, CheckBox_Syanai)

        ' Rows may be dragged when CheckBox_Syanai is checked or the pattern's 分類1 is not "標準".
        ' For example, a "ユーザー" pattern can be reordered, but a "標準" pattern with the box
        ' unchecked cannot.
        If CheckBox_Syanai.IsChecked = True Or gcssPatern(gcssPatern.ActiveRowIndex, "分類1").Value <> "標準" Then
            GcSSTeigi.RowDragMode = DragMode.AllConditions
        Else
            GcSSTeigi.RowDragMode = DragMode.NoDragging
        End If

        _intTeigF = 0

    End Sub

    ''' <summary>
    ''' gcssPaternでコピー＆ペースト等で同一IDの行を作ると参照を保持できないため、_dic帳票の個別帳票ループ、Spreadの行に自IDを追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_RowCollectionChanged(ByVal sender As Object, ByVal e As GrapeCity.Windows.SpreadGrid.SpreadCollectionChangedEventArgs)

        ' The local variable hides the field of the same name and refers to the sender grid.
        Dim gcssPatern As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        '表の空 or 並べ替え中は処理しない 
        If _intCopyF = 1 Then Exit Sub
        ' Skips when no row is active or the grid has no header yet.
        If gcssPatern.ActiveRowIndex < 0 OrElse gcssPatern.Columns(0).Header = Nothing Then Exit Sub '最終行で最終行を選択⇒複数選択⇒ペースト（同一の複数行の追加更新の場合に発生）
        If _intTeigF = 1 Or (_strOldPatternID = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value And gcssPatern.IsFocused) Then Exit Sub

        _intTeigF = 1

        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        Dim Model_Insatu As New H2_Insatu_ViewModel

        ' Passes the current row order of gcssPatern, keyed by パターンID, to dicHyojijyunUpdate. A
        ' False result only shows a message.
        If Model_Insatu.dicHyojijyunUpdate(_dic帳票, "パターンID", gcssPatern) = False Then
            MessageBox.Show("dic帳票の並び替えに失敗しました。")
        End If

        _intTeigF = 0

    End Sub

    ''' <summary>
    ''' 中止ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        '画面が閉じるディスパッチャタイミングで表示条件保存をするフラグ
        _intClose = 1

        ' Closing sees _intClose = 1, saves the layout and does not prompt.
        Me.DialogResult = False
    End Sub

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Writes the pattern still shown in GcSSTeigi back into _dic帳票. Otherwise
        ' ChyohyoPaternUpdate runs only on a selection change, and those edits would be lost.
        _intTeigF = 1
        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        Dim strPatternID As String = _strOldPatternID
        Model_PaternIti.ChyohyoPaternUpdate(strPatternID, gcssPatern, GcSSTeigi, _dic帳票, _intOldPattern_ActiveRowIndex)

        'gcssPaternのSortDescriptionsチェンジイベントでパターンIDをリロードした都合上、このパターンIDをリロードし、dicを更新
        Dim Model_Insatu As New H2_Insatu_ViewModel
        ' Re-syncs the dictionary order with the grid order before the dialog returns.
        If Model_Insatu.dicHyojijyunUpdate(_dic帳票, "パターンID", gcssPatern) = False Then
            MessageBox.Show("dic帳票の並べ替えに失敗しました。")
        End If

        _intTeigF = 0
        '画面が閉じるディスパッチャタイミングで表示条件保存をするフラグ
        _intClose = 1

        ' Setting DialogResult closes the window, and Closing then saves the layout.
        Me.DialogResult = True

    End Sub


    ''' <summary>
    ''' EndEditでパターンIDに入力があれば、IDの重複チェック（gcssPaternはIDの重複はＮＧ）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_CellEditEnding(ByVal sender As Object,
                            ByVal e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndingEventArgs)
        Dim gcssPatern As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)

        ' Rows in the new-row position are not checked here. CellBeginEdit already refuses edits
        ' there.
        If gcssPatern.NewRowIndex = e.CellPosition.Row Then Exit Sub '新規行は以下が該当するためExit

        Dim intActiveRowIndex As Integer = gcssPatern.ActiveRowIndex
        Dim intActiveColumnIndex As Integer = gcssPatern.ActiveColumnIndex


        'コンボボックスの入力中でない時は、この行より下の行を実行（前にEnterも同じ動きをしたため、上ボタン下ボタンの動作を抑制するため）
        If TypeOf gcssPatern(intActiveRowIndex, intActiveColumnIndex).InheritedCellType Is GrapeCity.Windows.SpreadGrid.ComboBoxCellType Then
            Dim GcComboBoxKanrikubun = TryCast(gcssPatern.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If GcComboBoxKanrikubun IsNot Nothing Then
                RemoveHandler GcComboBoxKanrikubun.SelectionChanged, AddressOf gcspKanrikubun_SelectionChanged
            Else
                Exit Sub
            End If
        End If

        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        ' Only edits to the パターンID column are checked for duplicates.
        If gcssPatern.ActiveColumn.Name = "パターンID" Then
            Dim gcTextBox = TryCast(gcssPatern.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcTextBox)
            If gcTextBox IsNot Nothing Then
                ' SpreadEditAction.None means the edit was abandoned, so there is nothing to
                ' check.
                If e.EditAction = GrapeCity.Windows.SpreadGrid.SpreadEditAction.None Then
                Else
                    ' GcSSIDCheck receives the typed text, the cell's current ID and the row's
                    ' 分類1.
                    Dim intReturn As Integer = Model_PaternIti.GcSSIDCheck(_dic帳票, gcTextBox.Text, gcssPatern(intActiveRowIndex, "パターンID").Value, gcssPatern(intActiveRowIndex, "分類1").Value)
                    ' A return of 2 cancels the edit and keeps the editor open. 0 and 1 accept the
                    ' new value, and any other value shows a message.
                    Select Case intReturn
                        Case 0
                        Case 1
                        Case 2
                            e.Cancel = True
                            Exit Sub
                        Case Else
                            MessageBox.Show("戻り値が不正で")
                    End Select
                End If
            End If
        End If
    End Sub

    Private Sub gcspKanrikubun_SelectionChanged(ByVal sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)

        Try

            ' Skips the selection changes caused while this handler or a paste rebuilds the grid.
            If _intCopyF = 1 Then Exit Sub

            Dim Dictinary As New SkClasses.Common.Dictionary
            Dim Models_PaternIti As New H2_Insatu_ViewModelPatern
            Dim Model_Insatu As New H2_Insatu_ViewModel

            ' Goes on only when the row has an ID, an item was chosen in the 分類1 column, and that
            ' item differs from the 分類1 stored in _dic帳票 for the row.
            If gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value IsNot Nothing And
                e.AddedItems.Count > 0 AndAlso
                gcssPatern.ActiveColumn.Name = "分類1" AndAlso
                e.AddedItems(0) <> _dic帳票(gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value)("分類1") Then

                ' The old and new IDs are the same because only the classification changes, not
                ' the pattern's key.
                Dim strOldID As String = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value
                Dim strNewID As String = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value
                Dim strOldKubun As String = _dic帳票(gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value)("分類1")
                Dim strNewKubun As String = e.AddedItems(0)

                ' Set before TemplateCopy_Patern so the grid events raised during the copy and
                ' redraw do not run this handler again.
                _intCopyF = 1
                Models_PaternIti.TemplateCopy_Patern(_dic帳票, _strWorkExcelFileFullPath, strOldID, strNewID, strOldKubun, strNewKubun, gcssPatern.ActiveRowIndex)
                _strOldPatternID = strNewID
                _intOldPattern_ActiveRowIndex = gcssPatern.ActiveRowIndex

                '新IDのdicの管理区分更新
                For Each row In _dic帳票(strNewID)
                    If Not (TypeOf row.Value Is String Or row.Value Is Nothing) Then
                        Dictinary.ValueSet(row.Value, "分類1", strNewKubun)
                    End If
                Next

                ' Updates the pattern-level 分類1 so that it matches its templates.
                _dic帳票(gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value)("分類1") = strNewKubun

                ' SS_Saihyouji restores the remembered row, and gcTeigi_Disp then shows the
                ' templates under the new ID.
                SS_Saihyouji(_dic帳票, gcssPatern, GcSSTeigi, CheckBox_Hyoji, CheckBox_Syanai)
                Models_PaternIti.gcTeigi_Disp(strNewID, GcSSTeigi, _dic帳票, CheckBox_Hyoji, CheckBox_Syanai)

                _intCopyF = 0

            End If

        Catch ex As Exception
            ' Clears the flag on failure. Otherwise the selection and edit handlers would keep
            ' exiting until the window closes.
            _intCopyF = 0
            MessageBox.Show("定義行の追加、変更に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    ''' <summary>
    ''' 帳票パターン保存ボタン:当画面の１パターン分をエクセル出力⇒複数選択は配布、台帳、ファイル取り込み全部入りエクセルファイル作成
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Hozon_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            Dim Model_Insatu As New H2_Insatu_ViewModel
            Dim Models_PaternIti As New H2_Insatu_ViewModelPatern
            Dim strPatternID As String
            Dim strPattern As String
            Dim Dictinary As New SkClasses.Common.Dictionary
            Dim strBuf As String
            Dim strKoumokuInitlFolder As String

            strKoumokuInitlFolder = Dictinary.ValueGet(_dic設定値, "コード付替初期フォルダー", "")

            Dim row As CellRange
            Dim strSaveFilename As String

            ' Starts as Nothing so that no message appears when no file was saved.
            strSaveFilename = Nothing
            Dim TeigiViewModel As New Innsatu_ViewModel

            'gcssPatern.CommitCellEdit()が無いと、この処理で選択中のセルから、onleavekeydowinイベントが発生してしまい
            '環境により、他のセルが選択される

            gcssPatern.CommitCellEdit(True)
            ' Saves one file per selected range and uses only the first row of each range.
            ' Selecting rows 2 to 4 as a single range saves row 2.
            For Each row In gcssPatern.SelectedRanges
                strPatternID = gcssPatern(row.Row, "パターンID").Value
                strPattern = gcssPatern(row.Row, "パターン名").Value
                Dim dic帳票Copy As New Dictionary(Of String, Object)

                ' The pattern is reloaded into a new dictionary that replaces the stored entry, so
                ' the file is written from the reloaded content.
                _ViewModel_Innsatu1.Load_CyouhyouPattern(_dic帳票(strPatternID), dic帳票Copy)
                _dic帳票(strPatternID) = dic帳票Copy
                ' Returns the saved file name, or Nothing. The names are joined with vbCr for the
                ' summary message.
                strBuf = Models_PaternIti.SavePatternFile(Global_Variable.Temp_Path, strPatternID, strPattern, _dic帳票)
                If strBuf IsNot Nothing Then
                    strSaveFilename = strSaveFilename & strBuf & vbCr
                End If
            Next

            If strSaveFilename IsNot Nothing Then
                strBuf = "以下のファイルを保存しました。" & vbCr & vbCr & strSaveFilename
                MessageBox.Show(strBuf, "確認", MessageBoxButton.OK, MessageBoxImage.Information)
            End If

        Catch ex As Exception
            ' The message includes Global_Variable.Temp_Path, because that is where the files are
            ' written.
            MessageBox.Show("パス：" & Global_Variable.Temp_Path & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 帳票パターン読込ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Yomikomi_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim Models_Insatu As New H2_Insatu_ViewModel
        Dim dictionary As New SkClasses.Common.Dictionary
        Dim strPaternInitlFolder As String
        strPaternInitlFolder = dictionary.ValueGet(_dic設定値, "帳票パターン初期フォルダー", "")

        ' Files are read from Global_Variable.Temp_Path.
        Dim strRibonOpenFolder As String = Global_Variable.Temp_Path
        Dim Models As New H2_Insatu_ViewModelPatern

        Dim strMsg As String = ""
        ' The grids are rebuilt and the message is shown only when ReadPatternFile returns True
        ' and sets a message.
        If Models.ReadPatternFile(strRibonOpenFolder, _dic帳票, strMsg) Then
            If strMsg IsNot Nothing Then
                Me.Cursor = Cursors.Wait
                SS_Saihyouji(_dic帳票, gcssPatern, GcSSTeigi, CheckBox_Hyoji, CheckBox_Syanai)
                Me.Cursor = Cursors.Arrow
                MessageBox.Show(strMsg, "確認", MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' パターン行を右クリックした時に対象行のパターンIDを設定
    ''' </summary>
    ''' <param name="gcss"></param>
    ''' <param name="intMouseHitRow"></param>
    ''' <remarks></remarks>
    Private Sub setDicMouseHitRow_PatternID(ByVal gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal intMouseHitRow As Integer)

        Dim Dictinary As New SkClasses.Common.Dictionary
        ' Stores the row as "パターンID=<id>;分類1=<class>", which PrmGet can read back by key.
        _strMouseHitRow_PatternID = "パターンID=" & gcss(intMouseHitRow, "パターンID").Value & ";" &
                                    "分類1=" & gcss(intMouseHitRow, "分類1").Value

        ' Cleared first, so a row whose ID is missing from _dic帳票 leaves the dictionary empty.
        _DicMouseHitRow_PatternID.Clear()
        If gcss(intMouseHitRow, "パターンID").Value IsNot Nothing AndAlso
            _dic帳票.ContainsKey(gcss(intMouseHitRow, "パターンID").Value) Then
            Dictinary.dicCopy(_DicMouseHitRow_PatternID, _dic帳票(gcss(intMouseHitRow, "パターンID").Value))
        End If

    End Sub


    ''' <summary>
    ''' 右クリックでセルではなく行を選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Try
            Dim HumikizukiLogic As New SkClasses.Common.SkStringMath.SkStringData
            ' The new grid is immediately replaced by the cast sender.
            Dim gcss As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid

            gcss = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Dim Models_Insatus As New H2_Insatu_ViewModel
            ' A negative result means no row was hit, so the menu state is left as it was.
            Dim intMouseHitRow As Integer = Models_Insatus.MouseHitRowHead(gcss, e)
            If intMouseHitRow < 0 Then Exit Sub
            setDicMouseHitRow_PatternID(gcss, intMouseHitRow)

            ' Attaches the Click handlers once per window. Dispose detaches them.
            If (_intgcssPaternMenuHeader_F = 0) Then
                For Each MenuItems In gcssPatern.ContextMenu_RowsHeader_RightButtonDown.Items '右クリックのメニュー実効処理の付け替え
                    ' Separators are told apart by their type name and are skipped, so only
                    ' MenuItem entries are cast.
                    If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                        Dim aaa As MenuItem = DirectCast(MenuItems, MenuItem)
                        MenuItems.IsEnabled = True
                        Select Case MenuItems.Header
                            Case Is = "コピー"
                                AddHandler aaa.Click, AddressOf gcssPatern_CopyRowMenuItem_Click
                            Case Is = "切り取り"
                                AddHandler aaa.Click, AddressOf gcssPatern_CutRowMenuItem_Click
                            Case Is = "貼り付け"
                                AddHandler aaa.Click, AddressOf gcssPatern_PasteRowMenuItem_Click
                            Case Is = "削除"
                                AddHandler aaa.Click, AddressOf gcssPatern_RemoveRowMenuItem_Click
                            Case Is = "挿入"
                                AddHandler aaa.Click, AddressOf gcssPatern_InsertRowMenuItem_Click
                            ' This item gets no handler and is hidden below.
                            Case Is = "切り取ったセルの挿入"
                            Case Else
                                MessageBox.Show("予期しないメニュー項目です")
                        End Select
                    End If
                Next
                _intgcssPaternMenuHeader_F = 1
            End If


            ' Runs on every right-click, because enablement depends on the clicked row and on the
            ' copy key.
            For Each MenuItems In gcssPatern.ContextMenu_RowsHeader_RightButtonDown.Items
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    MenuItems.IsEnabled = True
                    Select Case MenuItems.Header
                        Case Is = "コピー" '選択データがあること
                            ' The new-row position has no data to copy.
                            If gcss.NewRowIndex = intMouseHitRow Then
                                MenuItems.IsEnabled = False
                            Else
                                MenuItems.IsEnabled = True
                            End If
                        Case Is = "切り取り" '選択データがあり、その状況でコピーに追加
                            MenuItems.Visibility = Visibility.Collapsed
                        Case Is = "貼り付け" 'コピーデータがあること（入力値)
                            ' Paste stays disabled until a pattern has been copied.
                            If Trim(_strgcssPatern_Copy) = "" Then
                                MenuItems.IsEnabled = False
                            Else
                                MenuItems.IsEnabled = True
                            End If
                        Case Is = "削除" '新規行でないこと
                            If gcss.NewRowIndex = intMouseHitRow Then
                                MenuItems.IsEnabled = False
                            Else
                                MenuItems.IsEnabled = True
                            End If
                        Case Is = "挿入" '新規行の前にコピーがあればよい（一括複数登録用）
                            MenuItems.Visibility = Visibility.Collapsed
                        Case Is = "切り取ったセルの挿入" 'コピーデータがあり、その状況でコピー、切り取り後に追加
                            MenuItems.Visibility = Visibility.Collapsed
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                End If
            Next

            Dim strPaternKubun As String
            strPaternKubun = gcssPatern(intMouseHitRow, "分類1").Value

            Dim Syanai As Boolean? = CheckBox_Syanai.IsChecked
            ' The menu stays as set above when CheckBox_Syanai is checked, or when the row has
            ' neither 代理店=data in 社内備考 nor 分類1 "標準". Otherwise the row counts as protected.
            If Syanai = True OrElse (HumikizukiLogic.PrmGet(gcssPatern(intMouseHitRow, "社内備考").Value, "代理店") <> "data" AndAlso
                      strPaternKubun <> "標準") Then
                Exit Sub
            End If

            ' For protected rows, cut, delete and paste are disabled. For example, a "標準" row with
            ' CheckBox_Syanai unchecked can only be copied.
            For Each MenuItems In gcssPatern.ContextMenu_RowsHeader_RightButtonDown.Items
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    If MenuItems.Header = "切り取り" Or MenuItems.Header = "削除" Or MenuItems.Header = "貼り付け" Then
                        MenuItems.IsEnabled = False
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("gcssPatern行のコンテキストメニューの表示に失敗しました")

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub gcssPatern_RowMenuRemoveHandler()
        'について、無効にしようとしたがgcssPatern行のコンテキストメニューでグループ化を普通にクリックするとVisibilyが切り取り以外
        'を全て無効に設定（ApplyNewVisualStateメソッド内）してしまい、gcssパターンで表示すべき「コピー」が出ないので諦めた
    End Sub

    Private Sub gcssPatern_CopyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        'gcssの行のコピーの時は、行のどこでクリックしても実行するため、この行のパターンIDを_strgcssPatern_Copyに保管
        'gcssにコピー行数が複数ある時はエラーとする
        If gcssPatern.SelectedRanges.Max().RowCount > 1 Then
            MessageBox.Show("2行以上は同時にコピーできません。" & vbCrLf &
                            "1行ずつコピーしてください。")
            Exit Sub
        End If

        ' VB Trim returns "" for Nothing, so the new row produces a blank ID and shows
        ' "コピーできない行です".
        Dim strPatternID As String = Trim(gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value)
        If strPatternID IsNot Nothing AndAlso strPatternID <> "" Then
            If _dic帳票.ContainsKey(strPatternID) = False Then
                MessageBox.Show("パターンIDが取得できませんでした")
                _strgcssPatern_Copy = ""
            Else
                ' This key is parsed again by gcssPatern_PasteRowMenuItem.
                _strgcssPatern_Copy = "パターンID=" & strPatternID
            End If
        Else
            MessageBox.Show("コピーできない行です")
            _strgcssPatern_Copy = ""
        End If

    End Sub

    Private Sub gcssPatern_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        gcssPatern_RowMenuRemoveHandler()
    End Sub

    ''' <summary>
    ''' gcssPatternのコピーキーの内容を元データとして、この行にコピーを実行する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_PasteRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' Ignores the click while another rebuild is running.
            If _intCopyF = 1 Then Exit Sub

            Dim strGcssHumikiPatternID As String = ""
            Dim strGcssNewPatternID As String = ""
            Dim strNewKubun As String = ""
            Dim strOldKubun As String = ""

            Me.Cursor = Cursors.Wait

            Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
            ' Parses the copy key and fills the source ID, new ID and both classifications through
            ' ByRef. On False the method exits, but the Finally block still resets the cursor and
            ' clears the copy key.
            If Model_PaternIti.gcssPatern_PasteRowMenuItem(_strgcssPatern_Copy, _dic帳票, strGcssHumikiPatternID, strGcssNewPatternID, strOldKubun, strNewKubun, CheckBox_Syanai) = False Then
                Exit Sub
            End If

            ' Set before the copy so the grid events raised by TemplateCopy_Patern and
            ' SS_Saihyouji are ignored.
            _intCopyF = 1
            Model_PaternIti.TemplateCopy_Patern(_dic帳票, _strWorkExcelFileFullPath, strGcssHumikiPatternID, strGcssNewPatternID, strOldKubun, strNewKubun,
                                                gcssPatern.ActiveRowIndex)

            ' Makes the new pattern current. SS_Saihyouji then sets these fields again from the
            ' row it restores.
            _strOldPatternID = strGcssNewPatternID
            _intOldPattern_ActiveRowIndex = gcssPatern.ActiveRowIndex

            SS_Saihyouji(_dic帳票, gcssPatern, GcSSTeigi, CheckBox_Hyoji, CheckBox_Syanai)

            _intCopyF = 0
            Exit Sub

        Catch ex As Exception
            _intCopyF = 0
            MessageBox.Show("パターンの貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Me.Cursor = Cursors.Arrow
            gcssPatern_RowMenuRemoveHandler()
            ' Clearing the key here means each copy can be pasted only once, whether the paste
            ' succeeds or fails.
            _strgcssPatern_Copy = ""
        End Try

    End Sub

    Private Sub gcssPatern_RemoveRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        ' Removal uses the row captured on right-click, not the active row. This handler does not
        ' redraw the grids.
        If Model_PaternIti.gcssPatern_RemoveRowMenuItem(_DicMouseHitRow_PatternID, _strMouseHitRow_PatternID, _strgcssPatern_Copy) = False _
            Then
            MessageBox.Show("帳票パターンの削除に失敗しました")
        End If
    End Sub

    Private Sub gcssPatern_InsertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        gcssPatern_RowMenuRemoveHandler()
    End Sub

    ''' <summary>
    ''' 定義行を右クリックした時に対象行のテンプレートIDを設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSTeigi_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Try
            ' Without a displayed pattern there is no definition row to act on, so the menu is
            ' left as it was.
            If _strOldPatternID = "" Then Exit Sub

            Dim HumikizukiLogic As New SkClasses.Common.SkStringMath.SkStringData
            Dim gcss As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid

            gcss = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Dim Models_Insatus As New H2_Insatu_ViewModel
            Dim intMouseHitRow As Integer = Models_Insatus.MouseHitRowHead(gcss, e)
            If intMouseHitRow < 0 Then Exit Sub

            ' Stored for GcSSTeigi_RemoveRowMenuItem_Click, which reads the template ID and 分類1
            ' back with PrmGet.
            _strMouseHitRow_TeigiID = "テンプレートID=" & gcss(intMouseHitRow, "テンプレートID").Value & ";" &
                                            "分類1=" & gcss(intMouseHitRow, "分類1").Value

            ' Attaches the Click handlers on the first right-click only. Dispose detaches them.
            If (_intGcSSTeigiMenuHeader_F = 0) Then
                For Each MenuItems In GcSSTeigi.ContextMenu_RowsHeader_RightButtonDown.Items '右クリックのメニュー実効処理の付け替え
                    If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                        Dim aaa As MenuItem = DirectCast(MenuItems, MenuItem)
                        aaa.IsEnabled = True
                        Select Case aaa.Header
                            Case Is = "コピー"
                                AddHandler aaa.Click, AddressOf GcSSTeigi_CopyRowMenuItem_Click
                            Case Is = "切り取り"
                                AddHandler aaa.Click, AddressOf GcSSTeigi_CutRowMenuItem_Click
                            Case Is = "貼り付け"
                                AddHandler aaa.Click, AddressOf GcSSTeigi_pasteRowMenuItem_Click
                            Case Is = "削除"
                                AddHandler aaa.Click, AddressOf GcSSTeigi_RemoveRowMenuItem_Click
                            Case Is = "挿入"
                                AddHandler aaa.Click, AddressOf GcSSTeigi_insertRowMenuItem_Click
                            Case Is = "切り取ったセルの挿入"
                            Case Else
                                MessageBox.Show("予期しないメニュー項目です")
                        End Select
                    End If
                Next
                _intGcSSTeigiMenuHeader_F = 1
            End If

            For Each MenuItems In GcSSTeigi.ContextMenu_RowsHeader_RightButtonDown.Items
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    Dim aaa As MenuItem = DirectCast(MenuItems, MenuItem)
                    aaa.IsEnabled = True
                    Select Case aaa.Header
                        Case Is = "コピー" '選択データがあること
                            If gcss.NewRowIndex = intMouseHitRow Then
                                aaa.IsEnabled = False
                            Else
                                aaa.IsEnabled = True
                            End If
                        Case Is = "切り取り" '選択データがあり、その状況でコピーに追加
                            aaa.Visibility = Visibility.Collapsed
                        Case Is = "貼り付け" 'コピーデータがあること（ｓｐｒｅａｄの値)
                            ' Paste is enabled by the single-row key set in
                            ' GcSSTeigi_CopyRowMenuItem_Click.
                            If Trim(_strgcssTeigi_Copy) = "" Then
                                aaa.IsEnabled = False
                            Else
                                aaa.IsEnabled = True
                            End If
                        Case Is = "削除" '新規行でないこと
                            If gcss.NewRowIndex = intMouseHitRow Then
                                aaa.IsEnabled = False
                            Else
                                aaa.IsEnabled = True
                            End If
                        Case Is = "挿入" '新規行の前にコピーがあればよい（一括複数登録用）
                            aaa.Visibility = Visibility.Collapsed
                        Case Is = "切り取ったセルの挿入" 'コピーデータがあり、その状況でコピー、切り取り後に追加
                            aaa.Visibility = Visibility.Collapsed
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                End If
            Next

            ' Finds the displayed pattern's 分類1 by scanning gcssPatern. The last matching row
            ' wins, and the value is "" when there is no match.
            Dim strPaternKubun As String = ""
            For i As Integer = 0 To gcssPatern.RowCount - 1
                If gcssPatern(i, "パターンID").Value = _strOldPatternID Then
                    strPaternKubun = gcssPatern(i, "分類1").Value
                End If
            Next

            Dim Syanai As Boolean? = CheckBox_Syanai.IsChecked
            ' Uses the definition row's 社内備考 together with the pattern's 分類1. For protected rows
            ' only cut and delete are disabled here, so paste stays available in this grid.
            If Syanai = True OrElse (HumikizukiLogic.PrmGet(GcSSTeigi(intMouseHitRow, "社内備考").Value, "代理店") <> "data" AndAlso
                      strPaternKubun <> "標準") Then
                Exit Sub
            End If

            For Each MenuItems In GcSSTeigi.ContextMenu_RowsHeader_RightButtonDown.Items
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    If MenuItems.Header = "切り取り" Or MenuItems.Header = "削除" Then
                        MenuItems.IsEnabled = False
                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("gcssPatern行のコンテキストメニューの表示に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

        End Try

    End Sub

    Private Sub gcssTeigi_RowMenuRemoveHandler()
    End Sub
    Private Sub GcSSTeigi_CopyRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        '選択中の行のテンプレートIDをコピーキーに保管

        Dim strTemplateID As String = Trim(GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value)
        If _strOldPatternID IsNot Nothing AndAlso _strOldPatternID <> "" AndAlso strTemplateID IsNot Nothing And strTemplateID <> "" Then
            If _dic帳票.ContainsKey(_strOldPatternID) = False Then
                MessageBox.Show("行の所属する帳票パターンが取得できませんでした")
                _strgcssTeigi_Copy = ""
            Else
                ' The template must exist under the displayed pattern, or nothing is copied.
                If _dic帳票(_strOldPatternID).containskey(GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value) = False Then
                    MessageBox.Show("行の帳票定義IDが取得できませんでした")
                    _strgcssTeigi_Copy = ""
                Else
                    ' Accepted when 分類1 is non-empty and occurs inside the string "標準ユーザー", as
                    ' "標準" and "ユーザー" do.
                    If GcSSTeigi(GcSSTeigi.ActiveRowIndex, "分類1").Value = "" Or Not "標準ユーザー".Contains(GcSSTeigi(GcSSTeigi.ActiveRowIndex, "分類1").Value) Then
                        MessageBox.Show("管理区分が正しく登録されていません。")
                        _strgcssTeigi_Copy = ""
                    Else
                        ' The single key only enables the paste menu. The list below holds what is
                        ' actually pasted.
                        _strgcssTeigi_Copy = "パターンID=" & _strOldPatternID & ";" &
                            "テンプレートID=" & GcSSTeigi(GcSSTeigi.ActiveRowIndex, "テンプレートID").Value & ";" &
                            "管理区分=" & GcSSTeigi(GcSSTeigi.ActiveRowIndex, "分類1").Value
                        _lstGcssTeigi_Copy.Clear()
                        ' Covers rows Row through Row+RowCount-1 of the range returned by Max().
                        ' For example, Row 2 with RowCount 3 gives rows 2, 3 and 4, each keyed
                        ' with that row's own template ID and 分類1.
                        For lngCnt As Integer = GcSSTeigi.SelectedRanges.Max().Row To _
                                            GcSSTeigi.SelectedRanges.Max().Row + GcSSTeigi.SelectedRanges.Max().RowCount - 1
                            _lstGcssTeigi_Copy.Add("パターンID=" & _strOldPatternID & ";" &
                                 "テンプレートID=" & GcSSTeigi(lngCnt, "テンプレートID").Value & ";" &
                                 "管理区分=" & GcSSTeigi(lngCnt, "分類1").Value)
                        Next
                    End If
                End If
            End If
        Else
            MessageBox.Show("コピーできない行です")
            _strgcssTeigi_Copy = ""
        End If

        gcssTeigi_RowMenuRemoveHandler()
    End Sub

    Private Sub GcSSTeigi_CutRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        gcssTeigi_RowMenuRemoveHandler()
    End Sub

    ''' <summary>
    ''' gcssPatternのコピーキーの内容を元データとして、この行に貼り付けを実行する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSTeigi_pasteRowMenuItem_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Try
            ' Pastes each copied row in turn. An exception rethrown by the inner method stops the
            ' loop here and shows one message.
            For Each strgcssTeigi_Copy As String In _lstGcssTeigi_Copy
                GcSSTeigi_pasteRowMenuItem(strgcssTeigi_Copy)
            Next
            ' After the loop, selects the row above the active row.
            GcSSTeigi.Select(New CellRange(GcSSTeigi.ActiveRowIndex - 1, 1, 1, 1), SelectionType.DotOnActiveCell)

        Catch ex As Exception
            MessageBox.Show("帳票定義の貼り付けに失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub GcSSTeigi_pasteRowMenuItem(ByVal strgcssTeigi_Copy As String)
        Try
            ' Remembers the insertion row so the selection can move just below it afterwards.
            Dim intGyo As Integer = GcSSTeigi.ActiveRowIndex
            Dim Model_Insatu As New H2_Insatu_ViewModel
            Dim HumikizukiLogic As New SkClasses.Common.SkStringMath.SkStringData
            Dim Dictinary As New SkClasses.Common.Dictionary

            Dim strCopyPatternID As String
            Dim strCopyTemplateID As String
            Dim strCopyKubun As String

            Dim strPatternID As String
            Dim strTemplateID As String
            Dim strKubun
            Dim dicCopy As Dictionary(Of String, Object)
            Dim strBuf As String

            ' The paste target is always the pattern currently shown in GcSSTeigi.
            If Trim(_strOldPatternID) = "" Then
                MessageBox.Show("貼り付け先のパターンが指定されていません")
                Exit Sub
            End If

            If Trim(strgcssTeigi_Copy) = "" Then
                MessageBox.Show("貼り付ける情報がありません")
                Exit Sub
            End If

            ' The key has the form "パターンID=..;テンプレートID=..;管理区分=..", as built in
            ' GcSSTeigi_CopyRowMenuItem_Click.
            strCopyPatternID = HumikizukiLogic.PrmGet(strgcssTeigi_Copy, "パターンID")
            strCopyTemplateID = HumikizukiLogic.PrmGet(strgcssTeigi_Copy, "テンプレートID")
            strCopyKubun = HumikizukiLogic.PrmGet(strgcssTeigi_Copy, "管理区分")

            strPatternID = _strOldPatternID
            strTemplateID = strCopyTemplateID
            If _dic帳票.ContainsKey(_strOldPatternID) Then
                ' The classification of the target pattern, taken from its pattern-level 分類1
                ' field.
                strKubun = _dic帳票(_strOldPatternID)("分類1")
            Else
                MessageBox.Show("帳票パターン『" & _strOldPatternID & "』に問題があるため、貼り付けできません。")
                Exit Sub
            End If

            ' Assigning the ByVal parameter here leaves the field and the list unchanged.
            If _dic帳票.ContainsKey(strCopyPatternID) = False Then
                MessageBox.Show("パターンID" & strCopyPatternID & "が見つかりません")
                strgcssTeigi_Copy = ""
                Exit Sub
            End If
            If _dic帳票(strCopyPatternID).containskey(strCopyTemplateID) = False Then
                MessageBox.Show("テンプレートID" & strCopyTemplateID & "が見つかりません")
                strgcssTeigi_Copy = ""
                Exit Sub
            End If

            dicCopy = New Dictionary(Of String, Object)
            ' A False result from dicCopy only shows a message, and the paste goes on.
            If Dictinary.dicCopy(dicCopy, _dic帳票(strCopyPatternID)(strCopyTemplateID)) = False Then
                MessageBox.Show("dictinaryのコピーに失敗しました")
            End If

            Dim lngLoop As Integer = 1

            ' Asks until the ID is unused in the target pattern. A blank answer, including Cancel
            ' (InputBox returns ""), ends the paste, and choosing No at the duplicate prompt also
            ' ends it.
            Do While lngLoop = 1
                strBuf = InputBox("「" & strCopyTemplateID & "」の貼り付け先のIDを入力してください。", "帳票定義IDの入力", strCopyTemplateID)
                If Trim(strBuf) = "" Then
                    Exit Sub
                Else
                    If Trim(strBuf) <> "" Then
                        If _dic帳票(strPatternID).containskey(strBuf) = True Then
                            lngLoop = 1
                            If MessageBox.Show("この帳票定義ID" & strCopyTemplateID & "は既に登録されているか、空白です。帳票定義IDを変更しますか？",
                                                "帳票定義IDの重複", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                                Exit Sub
                            End If
                        Else
                            ' The copy takes the new ID and the target pattern's 分類1, and its 社内備考
                            ' is passed through PrmSet with "代理店=" before being stored.
                            dicCopy("テンプレートID") = strBuf
                            dicCopy("分類1") = _dic帳票(_strOldPatternID)("分類1")
                            strTemplateID = strBuf

                            strBuf = Dictinary.ValueGet(dicCopy, "社内備考", "")
                            strBuf = HumikizukiLogic.PrmSet(strBuf, "代理店=")
                            Dictinary.ValueSet(dicCopy, "社内備考", strBuf)
                            lngLoop = 0
                        End If
                    End If
                End If
            Loop

            Me.Cursor = Cursors.Wait
            ' Copies the template in the work Excel file from the source class, pattern and ID to
            ' the target ones, before the dictionary is changed.
            Model_Insatu.TemplateCopy(_strWorkExcelFileFullPath, strCopyKubun, strCopyPatternID, strCopyTemplateID, strKubun, strPatternID, strTemplateID)

            Dim dictionaryNew As New Dictionary(Of String, Object)
            Dim intLoopCnt As Integer = 0

            ' Rebuilds the pattern in order and inserts the copy before the template at
            ' ActiveRowIndex. Only template entries are counted. With templates A, B, C and active
            ' row 1, the result is A, copy, B, C.
            For Each strCopyData In _dic帳票(_strOldPatternID)
                If TypeOf strCopyData.value Is String Or strCopyData.Value Is Nothing Then
                    dictionaryNew.Add(strCopyData.key, strCopyData.value)
                Else
                    If GcSSTeigi.ActiveRowIndex = intLoopCnt Then
                        dicCopy("テンプレートID") = strTemplateID
                        dictionaryNew.Add(strTemplateID, dicCopy)
                        ' The counter also counts the inserted entry, so the copy cannot be
                        ' inserted a second time further on.
                        intLoopCnt = intLoopCnt + 1
                    End If
                    dictionaryNew.Add(strCopyData.key, strCopyData.value)
                    intLoopCnt = intLoopCnt + 1
                End If
            Next

            ' Appends at the end when the active row lies past every template. With A, B, C and
            ' active row 3, the counter ends at 3.
            If intLoopCnt = GcSSTeigi.ActiveRowIndex Then
                dicCopy("テンプレートID") = strTemplateID
                dictionaryNew.Add(strTemplateID, dicCopy)
            End If

            ' Replaces the whole pattern entry with the rebuilt dictionary.
            Dictinary.ValueSet(_dic帳票, strPatternID, dictionaryNew)

            Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
            Model_PaternIti.gcTeigi_Disp(_strOldPatternID, GcSSTeigi, _dic帳票, CheckBox_Hyoji, CheckBox_Syanai)

            GcSSTeigi.Select(New CellRange(intGyo + 1, 1, 1, 1), SelectionType.DotOnActiveCell)
            Exit Sub

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' Logs and rethrows, so the calling click handler shows the failure message and stops
            ' the remaining pastes.
            Throw
        Finally
            Me.Cursor = Cursors.Arrow
            gcssTeigi_RowMenuRemoveHandler()
            ' Clears only the parameter. _strgcssTeigi_Copy and _lstGcssTeigi_Copy keep their
            ' contents.
            strgcssTeigi_Copy = ""
        End Try
    End Sub
    ''' <summary>
    ''' GcSSTeigiで税別で右クリックメニュー「削除」を選択　⇒　確認ダイアログのyesを押し、dicHojuから該当定義行を削除し画面を再表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSTeigi_RemoveRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim HumikizukiLogic As New SkClasses.Common.SkStringMath.SkStringData

            ' Removes the right-clicked template from the displayed pattern when a key was
            ' captured and the template exists.
            If Trim(_strMouseHitRow_TeigiID) <> "" Then

                If _dic帳票(_strOldPatternID).ContainsKey(HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "テンプレートID")) = False Then
                    MessageBox.Show("削除IDがdic帳票にありません。データ不正です")
                Else
                    _dic帳票(_strOldPatternID).Remove(HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "テンプレートID"))
                End If
            End If

            Me.Cursor = Cursors.Wait

            Dim Model_Insatu As New H2_Insatu_ViewModel
            ' TemplateDelete_Rec is called with the 分類1, pattern and template ID taken from the
            ' captured key. It runs even when the dictionary removal above was skipped, and
            ' nothing redraws GcSSTeigi here.
            If Model_Insatu.TemplateDelete_Rec(HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "分類1"),
                                                    _strOldPatternID,
                                                    HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "テンプレートID")) = False Then

                MessageBox.Show("帳票定義の削除に失敗しました。⇒管理区分:" & HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "分類1") & "　パターンID:" & _strOldPatternID & "　テンプレートID:" & HumikizukiLogic.PrmGet(_strMouseHitRow_TeigiID, "テンプレートID"))
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            Me.Cursor = Cursors.Arrow
            ' Clearing the copy key disables paste until the next copy.
            _strgcssTeigi_Copy = ""
            gcssTeigi_RowMenuRemoveHandler()
        End Try
    End Sub

    Private Sub GcSSTeigi_insertRowMenuItem_Click(sender As Object, e As RoutedEventArgs)
        gcssTeigi_RowMenuRemoveHandler()
    End Sub

    Private Sub CheckBox_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The early exit for an unchanged pattern applies only while gcssPatern has focus, so a
        ' checkbox click usually redraws both grids with the new filter state.
        gcssPaternSelectionChanged(gcssPatern)
    End Sub


    ''' <summary>
    ''' gcssPatternのコンボボックスの右クリックを有効にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_EditElementShowing(ByVal sender As Object, ByVal e As GrapeCity.Windows.SpreadGrid.EditElementShowingEventArgs)
        Dim intActiveRowIndex As Integer = gcssPatern.ActiveRowIndex
        Dim intActiveColumnIndex As Integer = gcssPatern.ActiveColumnIndex

        ' Attaches the classification handler to the combo editor. CellEditEnding removes it
        ' again, so each edit holds exactly one attachment.
        If TypeOf gcssPatern(intActiveRowIndex, intActiveColumnIndex).InheritedCellType Is GrapeCity.Windows.SpreadGrid.ComboBoxCellType Then
            Dim GcComboBoxKanrikubun = TryCast(gcssPatern.EditElement, GrapeCity.Windows.SpreadGrid.Editors.GcComboBox)
            If GcComboBoxKanrikubun IsNot Nothing Then
                AddHandler GcComboBoxKanrikubun.SelectionChanged, AddressOf gcspKanrikubun_SelectionChanged
            Else
                Exit Sub
            End If
        End If

        ' Hides the tooltip and detaches its Tick handler while the editor is open. CellEditEnded
        ' attaches it again.
        _ToolTip1.IsOpen = False
        RemoveHandler _dtToolTip.Tick, AddressOf timer_tick
    End Sub

    Private Sub GcSSTeigi_EditElementShowing(sender As Object, e As EditElementShowingEventArgs) Handles GcSSTeigi.EditElementShowing
        _ToolTip1.IsOpen = False
        RemoveHandler _dtToolTip.Tick, AddressOf timer_tick
    End Sub

    ''' <summary>
    ''' 行が一行ない時の対応
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)
        Dim gcssPatern As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        ' Pattern rows can only be created by copy and paste, so edits in the new-row position are
        ' cancelled.
        If gcssPatern.NewRowIndex = e.CellPosition.Row Then
            MessageBox.Show("新規行は直接作成できません。すでにある行をコピー、貼り付けしてから編集してください。")
            e.Cancel = True
            Exit Sub
        End If

        ' A row with a blank ID moves the active cell to パターンID so the ID is filled in first.
        If gcssPatern(gcssPatern.ActiveRowIndex, "パターンID") Is Nothing Then
            gcssPatern.ActiveCellPosition = New CellPosition(gcssPatern.ActiveRowIndex, "パターンID")
        End If
        If gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value = "" Then
            gcssPatern.ActiveCellPosition = New CellPosition(gcssPatern.ActiveRowIndex, "パターンID")
        End If

        'BeginEditの時はテキストブックにフォーカスがないため、onleaveの手前でpreviewkeydownが発生しても↑下↓動きが無効となる模様
        'エクセルのCTRL+UP、CTRL+DOWNは↑↓キーの代用であるが、ここ動きが動いてくれない。

        If e.CellPosition.ColumnName = "パターンID" Then
            ' Kept as the pre-edit value of the ID cell.
            _strPattern_OldCellValue = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).ActiveCell.Value
        End If

    End Sub

    ''' <summary>
    ''' gcssPaternのEndEdit⇒gcss更新、_dicパターンのパターンを更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_CellEditEnded(ByVal sender As Object,
ByVal e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)

        ' The view-model call below can raise further edit events, which this check ignores.
        If _intCopyF = 1 Then Exit Sub

        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        ' Set before GcSSPaternCellEditEnded so the selection and row events it triggers are
        ' ignored.
        _intCopyF = 1

        Model_PaternIti.GcSSPaternCellEditEnded(gcssPatern, _dic帳票, _strOldPatternID, e.CellPosition.Row, e.CellPosition.ColumnName,
                                                _strWorkExcelFileFullPath, CheckBox_Hyoji, CheckBox_Syanai)


        _intCopyF = 0


        ' Attaches the tooltip Tick handler again after it was detached when the editor opened.
        AddHandler _dtToolTip.Tick, AddressOf timer_tick


    End Sub
    Private Sub GcSSTeigi_CellBeginEdit(sender As Object, e As SpreadCellBeginEditEventArgs)
        ' Edits in the new-row position are cancelled, but the method continues and still captures
        ' the old value.
        If e.CellPosition.Row = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).NewRowIndex Then
            MessageBox.Show("新規行は直接作成できません。すでにある行をコピー、貼り付けしてから編集してください。")
            e.Cancel = True
        End If

        If e.CellPosition.ColumnName = "テンプレートID" Then
            ' The old ID is needed at CellEditEnded to find the dictionary entry under its
            ' previous key, and to restore it when a rename is refused.
            _strTeigi_OldCellValue = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid).ActiveCell.Value
        End If
    End Sub

    ''' <summary>
    ''' テンプレートIDがキーのため、doubleクリックでID変更⇒変更前のキーのデータを取得⇒keyを変更して保管する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GcSSTeigi_CellEditEnded(ByVal sender As Object,
                                       ByVal e As GrapeCity.Windows.SpreadGrid.SpreadCellEditEndedEventArgs)
        Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
        Dim Model_Insatu As New H2_Insatu_ViewModel
        Dim Dictinary As New SkClasses.Common.Dictionary

        Dim gcss As New GrapeCity.Windows.SpreadGrid.GcSpreadGrid
        gcss = DirectCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)

        Try
            'gcss完了でcellの移動を行った時、cell(0,intKoumoku)に値が無ければ数字を入力
            'formatstringを空白にすれば、許容しない。endeditにすれば数字以外が許容されその文字に置き換わるため計算でエラー
            'formatstringに数字を指定するとスピンボタンが発生してだめなので、この方法を採用した
            If gcss(e.CellPosition.Row, "テンプレートID").Value Is Nothing Then
                If Trim(gcss(e.CellPosition.Row, "テンプレートID").Value) = "" Then
                    gcss.ActiveCellPosition = New CellPosition(e.CellPosition.Row, "テンプレートID")
                End If
            End If

            If gcss.ActiveColumn.Name = "テンプレートID" Then
                ' An unchanged ID needs no rename. The Finally block still attaches the tooltip
                ' handler.
                If gcss(e.CellPosition.Row, "テンプレートID").Value = _strTeigi_OldCellValue Then Exit Sub

                ' A rename needs a non-blank ID that is not yet a key in the displayed pattern.
                If Trim(gcss(e.CellPosition.Row, "テンプレートID").Value) <> "" AndAlso
                    _dic帳票(_strOldPatternID).ContainsKey(gcss(e.CellPosition.Row, "テンプレートID").Value) = False Then
                    ' A new entry is built from the old one with its テンプレートID field set, then the
                    ' key is swapped from the old ID to the new one.
                    Dim dic As New Dictionary(Of String, Object)
                    Dictinary.dicCopy(dic, _dic帳票(_strOldPatternID).item(_strTeigi_OldCellValue))
                    Dictinary.ValueSet(dic, "テンプレートID", gcss(e.CellPosition.Row, "テンプレートID").Value)

                    _dic帳票(_strOldPatternID).Remove(_strTeigi_OldCellValue)
                    _dic帳票(_strOldPatternID).Add(gcss(e.CellPosition.Row, "テンプレートID").Value, dic)

                    '変更後のテンプレートIDのMouseHitRow_Mousehit_e.CellPosition.Row処理で取得できるよう、再表示
                    Model_PaternIti.gcTeigi_Disp(_strOldPatternID, GcSSTeigi, _dic帳票, CheckBox_Hyoji, CheckBox_Syanai)

                    Dim strKubun As String = dic("分類1")
                    ' Moves the template in the work Excel file within the same pattern. The
                    ' source class comes from the entry and the target class from the grid row.
                    If Model_Insatu.TemplateMove(_strWorkExcelFileFullPath, strKubun,
                                                _strOldPatternID, _strTeigi_OldCellValue,
                                                gcss(e.CellPosition.Row, "分類1").Value,
                                                _strOldPatternID,
                                                gcss(e.CellPosition.Row, "テンプレートID").Value) = False Then

                        MessageBox.Show("管理区分変更による帳票定義の移動に失敗しました。")
                    End If

                Else
                    MessageBox.Show("IDが重複しているか、空白です。再度登録してください。")
                    ' A duplicate or blank ID puts the cell back to the value captured at
                    ' CellBeginEdit.
                    gcss(e.CellPosition.Row, "テンプレートID").Value = _strTeigi_OldCellValue
                End If
            End If


        Catch ex As Exception
            MessageBox.Show("帳票定義IDの変更に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        Finally
            ' Runs on every path, including the early exit for an unchanged ID.
            AddHandler _dtToolTip.Tick, AddressOf timer_tick
        End Try

    End Sub

    Private Sub GcSSTeigi_InitializingNewItem(sender As Object, e As GrapeCity.Windows.SpreadGrid.InitializingNewItemEventArgs)

    End Sub

    Private Sub gcssPatern_InitializingNewItem(sender As Object, e As GrapeCity.Windows.SpreadGrid.InitializingNewItemEventArgs)
        ' Default values for a pattern row created by the grid: created now, shown, not yet
        ' updated, and classed as "ユーザー".
        With CType(e.NewItem, ItiranPaternClaas)
            .更新日 = Nothing
            .作成日 = Date.Now
            .表示 = True
            .分類1 = "ユーザー"
        End With
    End Sub

    Private Sub GcSSTeigi_SelectionChanged(sender As Object, e As EventArgs)

        ' Without a displayed pattern there are no template details to show.
        If _strOldPatternID = "" Then Exit Sub

        If _dic帳票.ContainsKey(_strOldPatternID) Then
            Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
            Model_PaternIti.gcTeigi_Disp_Row(GcSSTeigi, _dic帳票(_strOldPatternID), CheckBox_Syanai)
        End If
    End Sub

    ''' <summary>
    ''' マウスレフトクリック処理：処理選択行がマウス位置行と限らない
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcssPatern_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim HumikizukiLogic As New SkClasses.Common.SkStringMath.SkStringData
        Dim gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = CType(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)

        ' VB Trim returns "" for Nothing, so the new row fails the check below.
        Dim strPatternID As String = Trim(gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value)

        If Not (strPatternID IsNot Nothing And strPatternID <> "") Then
            MessageBox.Show("新規行に直接データを登録できません。登録済の行のデータを、「コピー」、「貼り付け」してそのデータを変更してください。" &
                "「コピー」「貼り付け」は、左端の行番号列で右クリックして利用できます。")
            Exit Sub
        End If

        ' Only the ボタン1 column opens the settings dialog. Clicks in other columns stop here.
        If gcss.ActiveColumn.Name <> "ボタン1" Then
            Exit Sub
        End If

        ' Without CheckBox_Syanai, "標準" patterns and patterns marked 代理店=data in 社内備考 cannot be
        ' edited here.
        If CheckBox_Syanai.IsChecked = False _
            And gcss(gcss.ActiveRowIndex, "分類1").Value = "標準" Then
            MessageBox.Show("標準データのため変更できません。" & vbCrLf &
                                        "変更する場合はユーザーデータにコピーしてから行ってください。")
            Exit Sub
        End If

        If (CheckBox_Syanai.IsChecked = False) _
            And (HumikizukiLogic.PrmGet(gcss(gcss.ActiveRowIndex, "社内備考").Value, "代理店") = "data") Then
            MessageBox.Show("代理店データのため変更できません。" & vbCrLf &
                                        "変更する場合はユーザーデータにコピーしてから行ってください。")
            Exit Sub
        End If

        ' Makes sure the pattern has a 定義情報 field before the dialog receives the pattern.
        If Me._dic帳票(Me._strOldPatternID).ContainsKey("定義情報") = False Then
            Me._dic帳票(Me._strOldPatternID).add("定義情報", "")
        End If

        Dim Model_Insatu As New H2_Insatu_ViewModel
        ' The dialog is opened for _strOldPatternID, which the selection handler keeps equal to
        ' the clicked row's pattern.
        Dim WindowDialog As New H2_InsatuSttei_Frame(_dic帳票(Me._strOldPatternID), "保守共通", Me._dicコード付替, Me._dic定数)

        WindowDialog.ShowDialog()
        If WindowDialog.DialogResult = True Then
            ' The pattern is replaced by the dialog's result only when the dialog returns True.
            Me._dic帳票(Me._strOldPatternID) = WindowDialog._dic帳票パターン
        End If

        WindowDialog.Dispose()
        WindowDialog = Nothing

    End Sub

    Private Sub CheckBox_標準の並び_Click(sender As Object, e As RoutedEventArgs)

    End Sub


#Region "【スプレッド表示等のコントロール適用】"

    Private Sub ControlConfigLoad()

        Try
            Dim PrefixGakusyu As New H2Classes.ViewModel.ViewModel_Path

            ' Settings are stored under ConfigData\H2.Insatu, inside the folder returned for
            ' Global_Protect.ProKubu.
            Me._GakusyuPath = Path.Combine(PrefixGakusyu.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")

            'ユーザー学習デフォルト　及び　ユーザー学習項目の読み込み
            Dim ControlConfig As New ControlConfigManager
            Dim Name As String

            ' Falls back to the type name when the window has no Name. Load, apply and save all
            ' use the same rule, so they read and write the same key.
            If String.IsNullOrEmpty(Me.Name) Then
                Name = Me.GetType().Name
            Else
                Name = Me.Name
            End If

            Dim WindowName As String = ""

            'ユーザー学習デフォルト　及び　ユーザー学習項目の読み込み
            Dim defaultList = ControlConfig.GetDefaultConfig(Name, WindowName, Me._GakusyuPath, "")

            'もしユーザー学習デフォルトの読み込みに失敗したら、現在の項目をユーザー学習デフォルト設定として保存する
            If defaultList.Count = 0 Then
                ControlConfig.ConfigAdd(Name, WindowName, Me)
                defaultList = ControlConfig.configsorce
            End If

            ' ToList makes a separate list, so later changes to the manager's source do not alter
            ' the defaults.
            Me._defultConfigSource = defaultList.ToList()

            ' Loads the user's saved settings, then applies the window-level properties at once.
            ControlConfig.Load(Name, WindowName, Me._GakusyuPath, "")
            Me._ConfigSource = ControlConfig.configsorce

            ControlConfig.WindowPropertySet(Name, WindowName, Me)

        Catch ex As Exception

            ' A failure is only logged. The configuration fields may then stay Nothing, and the
            ' later steps run inside their own Try blocks.
            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 2)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)

        End Try

    End Sub


    Private Sub SSConfigSettei()
        Dim ControlConfig As New ControlConfigManager

        Try

            Dim Name As String

            If String.IsNullOrEmpty(Me.Name) Then
                Name = Me.GetType().Name
            Else
                Name = Me.Name
            End If

            ' Captures the populated grids into the defaults first, then switches to the user
            ' settings and applies them to every control. Applying first would record the user
            ' settings as the defaults.
            ControlConfig.configsorce = Nothing
            ControlConfig.configsorce = Me._defultConfigSource

            ControlConfig.ConfigUpdate(Name, "", Me.gcssPatern)
            ControlConfig.ConfigUpdate(Name, "", Me.GcSSTeigi)

            Me._defultConfigSource = ControlConfig.configsorce

            ControlConfig.configsorce = Me._ConfigSource

            ControlConfig.AllControlPropertySet(Me, "")

        Catch ex As Exception

            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 4)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)

        End Try

    End Sub


    Private Sub ControlConfigSave()

        Try
            Dim Name As String

            If String.IsNullOrEmpty(Me.Name) Then
                Name = Me.GetType().Name
            Else
                Name = Me.Name
            End If

            Dim WindowName As String = ""

            'ユーザー学習項目の読み込み
            Dim ControlConfig As New ControlConfigManager
            ' Updates the loaded user settings with the current state of the window and its
            ' controls, then writes them to _GakusyuPath.
            ControlConfig.configsorce = Me._ConfigSource

            ControlConfig.ConfigUpdate(Name, WindowName, Me)

            ' A grid is recorded only after Loaded has filled it.
            If Me._gcssPatern_Showed Then
                ControlConfig.ConfigUpdate(Name, WindowName, Me.gcssPatern, True)
            End If

            If Me._GcSSTeigi_Showed Then
                ControlConfig.ConfigUpdate(Name, WindowName, Me.GcSSTeigi, True)
            End If

            ControlConfig.ConfigUpdate(Name, WindowName, Me.GridSplitter1, True)
            ControlConfig.ConfigUpdate(Name, WindowName, Me.CheckBox_帳票パターン_標準の並び, True)
            ControlConfig.ConfigUpdate(Name, WindowName, Me.CheckBox_Hyoji, True)

            ControlConfig.SaveAfterLoad(Name, WindowName, Me._GakusyuPath)

        Catch ex As Exception

            myEventlog.WriteEntry(ex.ToString, EventLogEntryType.Warning, 3)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' 　帳票パターン　標準の並び　変更処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_帳票パターン_標準の並び_Click(sender As Object, e As RoutedEventArgs)

        Try
            ' Checking the box asks for confirmation. Yes replaces any sort with the standard one,
            ' and No unticks the box again.
            If CheckBox_帳票パターン_標準の並び.IsChecked = True Then
                If MessageBox.Show("帳票パターンの並び順を、標準に戻します。" & vbCrLf &
                                    "（任意に並び替えた順番はクリアされます。)" & vbCrLf &
                                    "よろしいですか？", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    ' Cleared before adding, because 帳票パターン_標準の並び appends its sort descriptions.
                    gcssPatern.SortDescriptions.Clear()
                    帳票パターン_標準の並び()
                Else
                    CheckBox_帳票パターン_標準の並び.IsChecked = False
                End If
            Else
                ' Unchecking removes the sort and allows rows to be dragged again.
                gcssPatern.SortDescriptions.Clear()
                gcssPatern.RowDragMode = DragMode.AllConditions
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try

    End Sub

    Private Sub 帳票パターン_標準の並び()
        ' Sorts by 分類1 descending, then by 表示順 ascending. Dragging is turned off because a sorted
        ' view sets the row order.
        gcssPatern.SortDescriptions.Add(New SpreadSortDescription() _
                                    With {.ColumnName = "分類1",
                                    .Direction = System.ComponentModel.ListSortDirection.Descending})
        gcssPatern.SortDescriptions.Add(New SpreadSortDescription() _
                                   With {.ColumnName = "表示順",
                                   .Direction = System.ComponentModel.ListSortDirection.Ascending})
        gcssPatern.RowDragMode = DragMode.NoDragging
    End Sub


    ''' <summary>
    ''' 帳票定義　並び順を元に戻す　機能
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_帳票定義_OrderUndo_Click(sender As Object, e As RoutedEventArgs)
        Try
            If MessageBox.Show("帳票定義の並び順を元に戻します。" & vbCrLf &
                                       "（任意に並び替えた順番はクリアされます。)" & vbCrLf & vbCrLf & "よろしいですか？", "確認",
                                       MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                ' Clears the sort and redraws the templates from _dic帳票 for the active pattern
                ' row, which restores the dictionary order.
                GcSSTeigi.SortDescriptions.Clear()

                Dim Model_PaternIti As New H2_Insatu_ViewModelPatern
                Dim strPatternID As String = gcssPatern(gcssPatern.ActiveRowIndex, "パターンID").Value
                Model_PaternIti.gcTeigi_Disp(strPatternID, GcSSTeigi, _dic帳票, CheckBox_Hyoji, CheckBox_Syanai)
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#Region "gcssパターン・定義の共通処理"

    Private Sub gcss_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        Try
            Dim gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            If Not (gcss Is Nothing) Then
                ' The Delete key is swallowed unless the cell is being edited, so cell values
                ' cannot be cleared outside edit mode.
                If gcss.ActiveCell.IsEditing = False AndAlso e.Key = Key.Delete Then
                    e.Handled = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

#End Region

#Region "gcssパターン行、定義行のtooltip表示"

    Private Sub timer_tick(sender As Object, e As EventArgs)
        ' Opens the tooltip when the delay ends. The timer is stopped only by MouseMove.
        If _dtToolTip.IsEnabled = True Then _ToolTip1.IsOpen = True
    End Sub

    ''' <summary>
    ''' Serves both grids. Any position other than a non-blank 備考 or 社内備考 cell stops the timer and
    ''' hides the tooltip.
    ''' </summary>
    Private Sub gcss_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles gcssPatern.MouseMove, GcSSTeigi.MouseMove
        Dim gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        If gcss Is Nothing Then
            _dtToolTip.Stop()
            _ToolTip1.IsOpen = False
            Exit Sub
        End If

        Dim obj = gcss.HitTest(e.GetPosition(gcss))
        Dim hitTest As GrapeCity.Windows.SpreadGrid.CellHitTestInfo = TryCast(obj, CellHitTestInfo)
        If hitTest Is Nothing Then
            _dtToolTip.Stop()
            _ToolTip1.IsOpen = False
            Exit Sub
        End If

        'ヘッダー部分はToolTipを表示しない
        If hitTest.Area <> GrapeCity.Windows.SpreadGrid.SpreadArea.Cell Then
            _dtToolTip.Stop()
            _ToolTip1.IsOpen = False
            Exit Sub
        End If


        ' Only the 備考 and 社内備考 columns show a tooltip.
        If hitTest.ColumnName <> "備考" AndAlso hitTest.ColumnName <> "社内備考" Then
            _dtToolTip.Stop()
            _ToolTip1.IsOpen = False
            Exit Sub
        End If

        ' Uses the cell's displayed text as the tooltip content.
        Dim strText As String = gcss(hitTest.RowIndex, hitTest.ColumnIndex).Text

        If strText = String.Empty Then
            _dtToolTip.Stop()
            _ToolTip1.IsOpen = False
            Exit Sub
        End If

        Dim textBlock As New TextBlock
        textBlock.Text = strText
        _ToolTip1.Content = textBlock
        ' Places the tooltip at the mouse position relative to the grid, then starts the 500 ms
        ' delay.
        _ToolTip1.HorizontalOffset = e.GetPosition(gcss).X
        _ToolTip1.VerticalOffset = e.GetPosition(gcss).Y
        _ToolTip1.PlacementTarget = gcss
        _ToolTip1.Placement = PlacementMode.Relative
        _dtToolTip.Start()
    End Sub

#End Region

#Region " IDisposable 実装コード "

    ' 重複する呼び出しを検出するには
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes a second call a no-op.
        If Not Me.disposedValue Then
            If disposing Then
                ' 明示的に呼び出されたときにマネージ リソースを解放します
            End If

            ' 共有のアンマネージ リソースを解放します
            RemoveHandler _dtToolTip.Tick, AddressOf timer_tick

            ' Removes the handlers attached in gcssPatern_PreviewMouseRightButtonDown, using the
            ' same header matching.
            For Each MenuItems In gcssPatern.ContextMenu_RowsHeader_RightButtonDown.Items '右クリックのメニュー実効処理の付け替え
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    Dim aaa As MenuItem = DirectCast(MenuItems, MenuItem)

                    Select Case MenuItems.Header
                        Case Is = "コピー"
                            RemoveHandler aaa.Click, AddressOf gcssPatern_CopyRowMenuItem_Click
                        Case Is = "切り取り"
                            RemoveHandler aaa.Click, AddressOf gcssPatern_CutRowMenuItem_Click
                        Case Is = "貼り付け"
                            RemoveHandler aaa.Click, AddressOf gcssPatern_PasteRowMenuItem_Click
                        Case Is = "削除"
                            RemoveHandler aaa.Click, AddressOf gcssPatern_RemoveRowMenuItem_Click
                        Case Is = "挿入"
                            RemoveHandler aaa.Click, AddressOf gcssPatern_InsertRowMenuItem_Click
                        Case Is = "切り取ったセルの挿入"
                        Case Else
                            MessageBox.Show("予期しないメニュー項目です")
                    End Select
                End If
            Next

            ' Removes the handlers attached in GcSSTeigi_PreviewMouseRightButtonDown.
            For Each MenuItems In GcSSTeigi.ContextMenu_RowsHeader_RightButtonDown.Items '右クリックのメニュー実効処理の付け替え
                If LCase(MenuItems.GetType.ToString).Contains(LCase("Separator")) = False Then
                    Dim aaa As MenuItem = DirectCast(MenuItems, MenuItem)
                    aaa.IsEnabled = True
                    Select Case aaa.Header
                        Case Is = "コピー"
                            RemoveHandler aaa.Click, AddressOf GcSSTeigi_CopyRowMenuItem_Click
                        Case Is = "切り取り"
                            RemoveHandler aaa.Click, AddressOf GcSSTeigi_CutRowMenuItem_Click
                        Case Is = "貼り付け"
                            RemoveHandler aaa.Click, AddressOf GcSSTeigi_pasteRowMenuItem_Click
                        Case Is = "削除"
                            RemoveHandler aaa.Click, AddressOf GcSSTeigi_RemoveRowMenuItem_Click
                        Case Is = "挿入"
                            RemoveHandler aaa.Click, AddressOf GcSSTeigi_insertRowMenuItem_Click
                        Case Is = "切り取ったセルの挿入"
                    End Select
                End If
            Next

            _lstGcssTeigi_Copy.Clear()
            ' Drops the references to the shared dictionaries and the tooltip objects. Any use of
            ' these fields after Dispose meets Nothing.
            _dic帳票 = Nothing
            _dicコード付替 = Nothing
            _dic設定値 = Nothing
            _dic定数 = Nothing

            _lstGcssTeigi_Copy = Nothing
            _DicMouseHitRow_PatternID = Nothing
            _dtToolTip = Nothing
            _ToolTip1 = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' Tells the runtime that no finalizer run is needed for this object.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
