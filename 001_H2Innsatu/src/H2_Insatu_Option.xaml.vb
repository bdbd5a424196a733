' A WPF dialog that edits print options for one of four modes, chosen by the mode string given to
' the constructor. "枠" mode edits frame assignments held in the constants dictionary. The three
' "その他_..." modes rewrite individual keys inside the "定義情報" parameter string of a form-definition
' dictionary. On Loaded, the dialog builds a definition string
' ("key=default[:]celltype[:]choices[:]description;" entries) and a data string ("key=value;"
' pairs), and passes both to H2_Insatu_ViewModelSettei.gcSSSetei_Option to fill that mode's grid;
' only that mode's tab stays visible. OK runs the matching Hozon_* routine, which writes grid
' values back into the caller's dictionary; _intClose tells Closing whether a button or the title
' bar started the close. A 500 ms timer shows the 備考 text as a tooltip on hover.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Gakusyu
Imports SkProtection.SkProtection

''' <summary>
''' Edits go straight into the dictionary object the caller passed in, so the caller sees the
''' changes through that same reference; DialogResult tells it whether OK completed.
''' </summary>
Public Class H2_Insatu_Option
    Inherits Window
    Implements IDisposable

    ''' <summary>
    ''' Selects the tab, the fill routine in Loaded and the save routine in Button_OK_Click; it must
    ''' be one of the four Case strings, otherwise no grid is filled on load.
    ''' </summary>
    Private _strMode As String
    ''' <summary>
    ''' Used only in "枠" mode and set only by the (strMode, dic定数) constructor; its keys read here
    ''' are 表示モード, 積算名_n, 基準枠, 積算枠1 and 積算枠2.
    ''' </summary>
    Public Property _dic定数 As Dictionary(Of String, Object)
    ''' <summary>
    ''' 0 means the close came from the window's own close box, so Closing asks for confirmation; 1
    ''' means OK or Cancel started it. Closing resets it to 0.
    ''' </summary>
    Private _intClose As Object = 0

    ''' <summary>
    ''' Used by the three その他 modes; its "定義情報" entry is the parameter string that set_Teigi reads
    ''' with PrmGet and the Hozon_* routines rewrite with PrmSet.
    ''' </summary>
    Public Property _dic帳票定義 As Dictionary(Of String, Object)

    ''' <summary>
    ''' Shared by gcSS_MouseMove, which fills and positions it, and timer_tick, which opens it.
    ''' </summary>
    Private _tip As New ToolTip
    ''' <summary>
    ''' Started only by gcSS_MouseMove; its Tick handler is attached in Loaded and removed in
    ''' Dispose.
    ''' </summary>
    Private _timer As New DispatcherTimer

    ''' <summary>
    ''' Both loggers come from application-wide properties and are written to in every catch block
    ''' of this class; TryCast leaves them Nothing if the property is missing or of another type.
    ''' </summary>
    Private myEventlog As SKEventLog = TryCast(Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = TryCast(Application.Current.Properties("filelog"), SKFileLog)
    ''' <summary>
    ''' ProKubu from this object selects the OEM folder under which ControlConfigLoad builds the
    ''' layout config path.
    ''' </summary>
    Private Global_Protect As SkProtection_GI
    Private Global_Variable As Global_Variable
    Private Global_CultureInfo As System.Globalization.CultureInfo


    ''' <summary>
    ''' Shared datasets fetched from application properties by both constructors.
    ''' </summary>
    Private _dsSys As DataSet_Sys
    Public _dsSagyo As DataSet_Sagyo
    Private _dsHyoujyun As DataSet_Hyoujyun
    Private _dsUser As DataSet_User
    Private _dsSonota As DataSet_Sonota
    Private _intSortF As Integer = 0

    ''' <summary>
    ''' Folder for stored window and grid layout: the OEM folder combined with ConfigData\H2.Insatu.
    ''' ControlConfigLoad sets it and ControlConfigSave writes there, so a failed load leaves the
    ''' save without a path.
    ''' </summary>
    Private _GakusyuPath As String
    ''' <summary>
    ''' Default layout snapshot: either what is stored as defaults, or the window's own properties
    ''' captured on first use.
    ''' </summary>
    Private _defultConfigSource As List(Of ControlPropertyConfig)
    ''' <summary>
    ''' User layout loaded from _GakusyuPath; ControlConfigSave updates it and writes it back.
    ''' </summary>
    Private _ConfigSource As List(Of ControlPropertyConfig)
    ''' <summary>
    ''' When True, ControlConfigSave also records GcSS_Waku's grid layout.
    ''' </summary>
    Private _gcssPatern_Showed As Boolean
    Private _GcSSTeigi_Showed As Boolean


    ''' <summary>帳票定義（定義上書き時に利用するかもしれない）</summary>
    Public Sub New(dic帳票定義 As Dictionary(Of String, Object), strMode As String)

        ' Constructor for the その他 modes: only _dic帳票定義 is set and _dic定数 stays Nothing, so "枠"
        ' mode needs the other overload. The overloads differ only by parameter order.
        MyBase.New()

        Global_Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
        Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
        Global_CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)


        Me._dsSys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
        Me._dsSagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
        Me._dsHyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
        Me._dsUser = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
        Me._dsSonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

        InitializeComponent()

        _strMode = strMode

        _dic帳票定義 = dic帳票定義
        ' Set after InitializeComponent so it overrides the XAML width; window properties applied
        ' by ControlConfigLoad on Loaded come after this.
        Width = 970

    End Sub

    Public Sub New(strMode As String, dic定数 As Dictionary(Of String, Object))

        ' Constructor for "枠" mode: only _dic定数 is set and _dic帳票定義 stays Nothing.
        MyBase.New()

        Global_Protect = TryCast(Application.Current.Properties("protect"), SkProtection_GI)
        Global_Variable = TryCast(Application.Current.Properties("variable"), Global_Variable)
        Global_CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)


        Me._dsSys = TryCast(Application.Current.Properties("dataset_sys"), DataSet_Sys)
        Me._dsSagyo = TryCast(Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
        Me._dsHyoujyun = TryCast(Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
        Me._dsUser = TryCast(Application.Current.Properties("dataset_user"), DataSet_User)
        Me._dsSonota = TryCast(Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

        InitializeComponent()

        _strMode = strMode

        _dic定数 = dic定数
        Width = 970
    End Sub

    ''' <summary>
    ''' Layout config is saved on every close that is not cancelled. A button close arrives with
    ''' _intClose = 1 and skips the prompt; a close-box close asks first, and choosing Cancel keeps
    ''' the window open with nothing saved.
    ''' </summary>
    Private Sub H2_Insatu_Option_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim IntAsk As MessageBoxResult
        If _intClose = 0 Then '正常にコントロールメニューから閉じようとした時のみの処理の時は、現在の定義値を取得して、定義文字列を更新
            IntAsk = MessageBox.Show("編集内容を破棄して、画面を閉じてもよろしいですか。", "確認", MessageBoxButton.OKCancel, MessageBoxImage.Warning)
            If IntAsk = MessageBoxResult.OK Then
                ' Only window and grid layout is saved here; the option values in the grid are
                ' discarded because no Hozon_* routine runs on this path.
                ControlConfigSave()
                DialogResult = False
            Else
                e.Cancel = True
            End If
        Else
            ControlConfigSave()
            ' Reset so that a later close of this same instance goes through the confirmation
            ' again.
            _intClose = 0
        End If
    End Sub


    Private Sub H2_Insatu_Option_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded

        ' Runs before any grid is filled, so stored window properties are applied first.
        ControlConfigLoad()

        '帳票定義中のcsvファイルから各プロパティを取得
        Select Case _strMode

            Case "枠"

                Dim intSekisanNo(1) As Integer

                ' set_Waku may add missing 積算名_n keys with an empty value, so the caller's
                ' dictionary can gain entries just by opening the dialog.
                set_Waku(GcSS_Waku, _dic定数, intSekisanNo)
                TabItemVisibleChange(TabItem_Waku)

            Case "その他_工種別内訳"
                set_その他_工種別内訳(_dic帳票定義, GcSS_Kosyubetu)
                TabItemVisibleChange(TabItem_Kosyubetu)

            Case "その他_内訳表_単価表"
                set_その他_内訳表_単価表(_dic帳票定義, GcSS_UtiwakeTankahyo)
                TabItemVisibleChange(TabItem_UtiwakeTankahyo)

            Case "その他_一覧表"
                set_その他_一覧表(_dic帳票定義, GcSS_Itiranhyo)
                TabItemVisibleChange(TabItem_Itiranhyo)

        End Select

        '貼り付け中にタイマーで表示を制御している
        _timer.Interval = TimeSpan.FromMilliseconds(500) '500msでイベントハンドラが呼び出され
        ' The handler is attached on every Loaded event and removed once in Dispose.
        AddHandler _timer.Tick, AddressOf timer_tick '_timer.Isisenabledの時、貼り付け中
    End Sub

    ''' <summary>
    ''' Precondition: 表示モード must be a non-empty string of digits. Only its last one or two
    ''' characters are used, and each digit n becomes the choice "積算(n+1)". Example "01": the last
    ''' char 1 gives "積算2" labelled with 積算名_1, the second-last 0 gives "積算1" labelled with 積算名_0,
    ''' and "使用しない" is always added last.
    ''' </summary>
    Private Sub set_Waku(ByRef GcSpreadGrid1 As GcSpreadGrid, dic定数 As Dictionary(Of String, Object), ByRef intSekisanNo() As Integer)

        Dim strHyoujiMode As String = Trim(dic定数.Item("表示モード"))
        Dim strItem As String = ""
        Dim ithem As New List(Of AtaiProperty)
        ' A single digit yields one selectable 積算; any longer string yields two, taken from its
        ' last two characters.
        If strHyoujiMode.Length = 1 Then
            strItem = strItem & "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)) + 1) & "_"
            strItem += dic定数.Item("積算名_" & strHyoujiMode) & ","
            ithem.Add(New AtaiProperty With {.Index = dic定数.Item("積算名_" & strHyoujiMode), .値 = "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)) + 1)})
        Else
            strItem = strItem & "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)) + 1) & "_"
            ' A missing 積算名 key is added to the dictionary with an empty value, so the ithem
            ' lookups below cannot hit a missing key.
            If dic定数.ContainsKey("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)))) Then
                strItem += dic定数.Item("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)))) & ","
            Else
                strItem += ","
                dic定数.Add("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1))), "")
            End If
            strItem = strItem & "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)) + 1) & "_"
            If dic定数.ContainsKey("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)))) Then
                strItem += dic定数.Item("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)))) & ","
            Else
                strItem += ","
                dic定数.Add("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1))), "")
            End If
            strItem += dic定数.Item("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)))) & ","
            ' ithem drives the 出力枠 combo boxes: Index is the displayed name and 値 is the stored
            ' value. With "01" the order is 積算2, then 積算1, then 使用しない.
            ithem.Add(New AtaiProperty With {.Index = dic定数.Item("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)))), .値 = "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 1, 1)) + 1)})
            ithem.Add(New AtaiProperty With {.Index = dic定数.Item("積算名_" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)))), .値 = "積算" & Trim(CInt(strHyoujiMode.Substring(strHyoujiMode.Length - 2, 1)) + 1)})
        End If
        strItem += "使用しない"
        ithem.Add(New AtaiProperty With {.Index = "使用しない", .値 = "使用しない"})

        'Setteiの検索データ名の取得
        Dim str定義文字列 As String = ""
        ' Entries have the form key=default[:]celltype[:]choices[:]description and are separated
        ' by ';'. The 出力枠 choices from strItem are later replaced by the ithem-based combo boxes.
        GcSpreadGrid1.RowHeader.IsVisible = False 'MV表示は行頭を非表示にする

        str定義文字列 = "基準枠=出力枠1[:]text[:][:]変更できません。基準枠は変更設計であれば変更側が、当初設計では当初設計が基準枠に指定します。;"
        str定義文字列 += "出力枠1=積算2[:]combobox[:]" & strItem & "[:]枠番号は帳票の詳細設定画面で指定した「枠」。2段書の時上下に対して指定します。;"
        str定義文字列 += "出力枠2=積算1[:]combobox[:]" & strItem & "[:]変更設計の時当初「枠2」、変更「枠1」等と指定して帳票は定義されています。"
        ' Index 0 is the 枠 tab; the その他 modes use 1 to 3.
        Me.TabControlSettei.SelectedIndex = 0
        Dim ViewModelSettei As New H2_Insatu_ViewModelSettei
        Dim strデータ As String = ""
        ' Data string for the grid. A numeric 積算枠 is shown one-based ("0" becomes "積算1"), the
        ' inverse of Hozon_Waku, which strips "積算" and subtracts 1. Non-numeric values such as
        ' "使用しない" pass through unchanged.
        strデータ += "基準枠=出力枠" & dic定数("基準枠") & ";"
        If IsNumeric(dic定数("積算枠1")) Then
            strデータ += "出力枠1=積算" & CInt(dic定数("積算枠1")) + 1 & ";"
        Else
            strデータ += "出力枠1=" & dic定数("積算枠1") & ";"
        End If
        If IsNumeric(dic定数("積算枠2")) Then
            strデータ += "出力枠2=積算" & CInt(dic定数("積算枠2")) + 1 & ";"
        Else
            strデータ += "出力枠2=" & dic定数("積算枠2") & ";"
        End If

        '表題の設定
        Dim blnFlag As Boolean = ViewModelSettei.gcSSSetei_Option(GcSS_Waku, str定義文字列, strデータ, Nothing)
        ' gcSSSetei_Option is called on GcS_Waku, not on the parameter; Loaded passes GcSS_Waku,
        ' so both name the same grid. On failure a message is shown and the combo box setup below
        ' still runs.
        If blnFlag = False Then
            MessageBox.Show("Option設定の表題の表示に失敗しました")
        End If
        ' After the view model fills the grid, this loop replaces the cell type of the 設定 column
        ' row by row according to 項目名; the inner loop only locates the column named 設定.
        For intRowIndex As Integer = 0 To GcSpreadGrid1.RowCount - 1
            For intColumnIndex As Integer = 0 To GcSpreadGrid1.ColumnCount - 1
                'D…Seteiのコンボボックス
                If GcSpreadGrid1.Columns(intColumnIndex).Name = "設定" Then
                    ' A new combo cell type is created for each 設定 cell; rows whose 項目名 matches no
                    ' Case keep the type the view model gave them.
                    Dim cmb1 As New ComboBoxCellType
                    Select Case GcSpreadGrid1(intRowIndex, "項目名").Value
                        Case "基準枠"
                            With cmb1
                                .Items.Add("出力枠1")
                                .Items.Add("出力枠2")
                            End With
                            GcSpreadGrid1(intRowIndex, "設定").CellType = cmb1
                            '基準枠決定とデフォルトコンボボックス設定
                            If IsNumeric(dic定数("基準枠")) Then
                                ' A numeric 基準枠 such as "2" selects "出力枠2". The row is then locked
                                ' and tinted, so the base frame cannot be changed from this grid.
                                GcSpreadGrid1(intRowIndex, intColumnIndex).Value = "出力枠" & CInt(dic定数("基準枠")).ToString
                                GcSpreadGrid1.Rows(intRowIndex).Locked = True '書き込み不可にする
                                GcSpreadGrid1.Rows(intRowIndex).Background = New SolidColorBrush(Colors.LightYellow) 'セルの背景色
                            End If

                        Case "出力枠1"
                            ' Both 出力枠 rows share the same ithem list; the cell stores 値 ("積算n" or
                            ' "使用しない") and displays Index, the 積算名.
                            cmb1.ItemsSource = ithem
                            'comboboxのデータセットを作る
                            cmb1.ContentPath = "Index"  'コンボボックスに表示されるデータの項目
                            cmb1.SelectedValuePath = "値"    '初期値となるデータを持つ項目
                            GcSpreadGrid1(intRowIndex, "設定").CellType = cmb1
                            If IsNumeric(dic定数("積算枠1")) Then
                                ' The addition happens before CInt, so a stored "0" gives "積算1".
                                ' The text must equal a 値 in ithem for the combo box to show a
                                ' selection.
                                GcSpreadGrid1(intRowIndex, intColumnIndex).Value = "積算" & CInt(dic定数("積算枠1") + 1).ToString
                            End If

                        Case "出力枠2"
                            cmb1.ItemsSource = ithem
                            'comboboxのデータセットを作る
                            cmb1.ContentPath = "Index"  'コンボボックスに表示されるデータの項目
                            cmb1.SelectedValuePath = "値"    '初期値となるデータを持つ項目
                            GcSpreadGrid1(intRowIndex, "設定").CellType = cmb1
                            If IsNumeric(dic定数("積算枠2")) Then
                                GcSpreadGrid1(intRowIndex, intColumnIndex).Value = "積算" & CInt(dic定数("積算枠2") + 1).ToString
                            End If
                    End Select
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills GcSS_Kosyubetu. Every setting appears once in the definition string and once as a
    ''' set_Teigi call, so a new setting must be added to both and also to Hozon_その他_工種別内訳, or it
    ''' will not be shown or saved.
    ''' </summary>
    Private Sub set_その他_工種別内訳(dic帳表定義 As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid)

        '定義文字列を取得
        Dim sks As New SkStringData
        'Setteiのコンボボックスcomboboxプロパティ
        'Setteiの検索データ名の取得
        Dim str定義文字列 As String = ""
        ' The grid's row header is hidden.
        gcss.RowHeader.IsVisible = False 'MV表示は行頭を非表示にする

        str定義文字列 += "経費明細の出力=True[:]checkbox[:][:]経費明細を出力するかどうかを指定します。;"
        str定義文字列 += "直接工事費金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。;"
        str定義文字列 += "経費明細金額0円行の出力=出力しない[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。;"
        str定義文字列 += "経費明細の追加明細出力初期値=出力する[:]combobox[:]出力する,出力しない[:]経費区分で経費明細が追加される、もしくは　オリジナル名称が変更されたときの出力フラグの初期値を設定する。;"

        str定義文字列 += "メモ行の出力=True[:]CheckBox[:][:]メモ行を表示する、しないを指定します。;"
        str定義文字列 += "運転単価表を除いて出力する=False[:]CheckBox[:][:]運転単価表行を出力しません。;"
        str定義文字列 += "指定文字を名称に含む行を非表示=[:]Text[:][:]「契約保証費」行を出力しないときは　契約保証費　または　契約保証　とします。複数の行を指定したいときは、 契約保証費,工事価格　のようにカンマで区切ります。定義で名称を置換しているときは実際に表示される文字と照合する文字が異なることがあります。;"
        str定義文字列 += "指定文字に一致の名称行を非表示=[:]Text[:][:]　上記の指定が、部分一致に対して、この設定は名称と、登録した指定文字の完全一致で対象行を特定します。「工事費計」と「直接工事費計」の行がある時、指定文字「工事費計」の部分一致では2行が選択されますが、こちらの完全一致を使えば、「工事費計」行のみを選択して非表示にすることができます。;"

        str定義文字列 += "経費率式を出力する=True[:]CheckBox[:][:]経費明細の率計算式を表示するかどうか指定します。表示しない場合は経費明細の規格が表示されないことになります。;"
        str定義文字列 += "直接工事費で小計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直接工事費で小計をとるレベルを指定します。;"
        str定義文字列 += "経費明細で小計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費明細で小計をとるレベルを指定します。;"
        str定義文字列 += "直接工事費で中計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直接工事費で中計をとるレベルを指定します。;"
        str定義文字列 += "経費明細で中計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費明細で中計をとるレベルを指定します。;"
        str定義文字列 += "直接工事費で大計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直接工事費で大計をとるレベルを指定します。;"
        str定義文字列 += "経費明細で大計をとるレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費明細で大計をとるレベルを指定します。;"

        str定義文字列 += "直接工事費でグループ化のレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直接工事費でグループ化して合計行を作るレベルを指定します。※合算にも対応するときは「合算時の特殊な処理」に⇒『｢経費詳細｣定義を個別・合算の両方に使用する』を指定してください。;"
        str定義文字列 += "経費積上でグループ化のレベル=指定しない[:]combobox[:]指定しない[:]注意」：この項目は、未対応です。経費積上でグループ化して合計行を作るレベルを指定します。;"

        str定義文字列 += "直接工事費で改ページするレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで改ページします。;"
        str定義文字列 += "直接工事費で改ページする上位のレベル=0[:]combobox[:]0,1,2,3,4[:]直工で改ページを指定したときに出力するそれより上位のレベルの指定したレベルの出力の有無「1」で1つ上のレベルまで出力します。;"
        str定義文字列 += "経費明細で改ページするレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで改ページします。;"
        str定義文字列 += "経費明細で改ページする上位のレベル=0[:]combobox[:]0,1,2,3,4[:]経費で改ページを指定したときに出力するそれより上位のレベルの指定したレベルの出力の有無「1」で1つ上のレベルまで出力します。;"

        str定義文字列 += "直接工事費で行間に空白行を追加するレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]直工の指定したレベルで行間に空白行を追加します。;"
        str定義文字列 += "経費明細で行間に空白行を追加するレベル=指定しない[:]combobox[:]指定しない,0,1,2,3,4[:]経費の指定したレベルで行間に空白行を追加します。;"

        str定義文字列 += "工事費単位で改ページする=True[:]checkbox[:][:]複数工事(本体附帯工事を合わせた設計書など)のとき、工事単位での改頁を指定します。最終工事の後には全工事の合計行を表示します。;"

        str定義文字列 += "前の工種別内訳の設定を引き継ぐ=True[:]checkbox[:][:]パターン内に複数の工種別内訳があるとき、前（最左）の「経費明細」の名称編集、規格編集等の設定を引き継ぎます。レベル指定など引き継がない設定もあります。;"

        ' Tab index 1; TabItemVisibleChange, called afterwards by Loaded, collapses the other
        ' tabs.
        Me.TabControlSettei.SelectedIndex = 1

        Dim ViewModelSettei As New H2_Insatu_ViewModelSettei
        ' Filled by set_Teigi with the values currently stored in 定義情報, so the grid opens showing
        ' the saved settings.
        Dim strデータ As String = ""

        set_Teigi(strデータ, "経費明細の出力", dic帳表定義, gcss)

        set_Teigi(strデータ, "直接工事費金額0円行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細の追加明細出力初期値", dic帳表定義, gcss)

        set_Teigi(strデータ, "経費明細金額0円行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "メモ行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "運転単価表を除いて出力する", dic帳表定義, gcss)
        set_Teigi(strデータ, "指定文字を名称に含む行を非表示", dic帳表定義, gcss)
        set_Teigi(strデータ, "指定文字に一致の名称行を非表示", dic帳表定義, gcss)

        set_Teigi(strデータ, "経費率式を出力する", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で小計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で小計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で中計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で中計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で大計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で大計をとるレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費でグループ化のレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費積上でグループ化のレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で改ページするレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で改ページする上位のレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で改ページするレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で改ページする上位のレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "直接工事費で行間に空白行を追加するレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細で行間に空白行を追加するレベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "工事費単位で改ページする", dic帳表定義, gcss)
        set_Teigi(strデータ, "前の工種別内訳の設定を引き継ぐ", dic帳表定義, gcss)

        '表題の設定
        Dim blnFlag As Boolean = ViewModelSettei.gcSSSetei_Option(gcss, str定義文字列, strデータ, Nothing)
        If blnFlag = False Then
            MessageBox.Show("Option設定 枠　の表示に失敗しました")
        End If
    End Sub

    ''' <summary>
    ''' Fills GcSS_UtiwakeTankahyo the same way, with its own setting list; 出力順 uses an editable
    ''' combo box, so free text such as a custom code order can be typed in.
    ''' </summary>
    Private Sub set_その他_内訳表_単価表(dic帳表定義 As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid)

        '定義文字列を取得
        Dim sks As New SkStringData
        'Setteiのコンボボックスcomboboxプロパティ
        'Setteiの検索データ名の取得
        Dim str定義文字列 As String = ""
        gcss.RowHeader.IsVisible = False 'MV表示は行頭を非表示にする

        str定義文字列 = "諸雑費表示単位=式[:]Combobox[:]式,%[:]単価表等の諸雑費行の単位を選択します。%を選択した場合、単位は%　数量は1⇒8　等の率が表示されます。;"
        str定義文字列 += "諸雑費対象行を出力する=False[:]checkbox[:][:]諸雑費に明細の合計にかかる率が指定されているとき、帳票によっては諸雑費の対象行をa b　などで　諸雑費行にΣa　などと表示する場合があります。これを非表示にすることができます。;"
        str定義文字列 += "直接工事費金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。;"
        str定義文字列 += "経費明細金額0円行の出力=出力する[:]combobox[:]出力する,出力しない,出力する(数量0は出力しない(諸雑費でも出力する)),出力する(数量0は出力しない),出力する(支給品費は出力しない),出力しない(支給品費もしない),出力する(数量0、支給品費は出力しない(諸雑費でも出力する)),出力する(数量0、支給品費は出力しない)[:]金額0円行の出力する、しないを指定します。「出力する(数量0は出力しない(諸雑費でも出力する))」は、数量が0以外の場合に出力します。「出力する(数量0は出力しない)」は、支給品の場合など金額表示は表示しているが数量を0にして金額の積み上げ対象にしない行を表示する場合に使用します。;"

        str定義文字列 += "メモ行の出力=True[:]CheckBox[:][:]メモ行として入力された明細の出力する、しないを指定します。;"
        str定義文字列 += "編集コード同一時の出力=する[:]combobox[:]する,しない[:]編集コードに同じコードが設定され、名称、規格、単位、単価が同じとき、重複して出力するかどうかを指定します。;"

        str定義文字列 += "出力順=コード順[:]EditableCombobox[:]コード順,コード順　内訳表_明細書_代価表_単価表_機械運転単価表,階層順,レベル順[:]出力順を指定します。階層順とは設計書階層の順、コード順とはコード番号順です。9号内訳表と11号内訳表では9号内訳表が先に表示されます。コード順の時「コード順　特単表_内訳表_単価表」等とすれば、特単表⇒内訳表⇒単価表の順で出力します。「コード順　_内訳表[6]_代価表_機械運転[8]」または「コード順 [6]」の様にすればコードの文字数を指定できます。;"
        str定義文字列 += "直工積上レベル=指定しない[:]combobox[:]指定しない,0,1,1-2,1-3,1-4,2,2-3,2-4,3,3-4,4,5,6,工事,種目,科目,中科目,細目,別紙明細,代価表,費目,工種,種別,内訳書,下位内訳書[:]指定したレベルが出力の対象になります。;"
        str定義文字列 += "経費積上レベル=指定しない[:]combobox[:]指定しない,0,1,1-2,1-3,1-4,2,2-3,2-4,3,3-4,4,5,6,工事,種目,科目,中科目,細目,別紙明細,代価表,費目,工種,種別,内訳書,下位内訳書[:]指定したレベルが出力の対象になります。;"
        str定義文字列 += "工事費単位で改ページする=False[:]checkbox[:][:]本体、付帯工事等のように経費が複数含まれる設計書で、工事費の単位での改頁を指定します。この指定は、1ページに複数の内訳表、単価表を出力する帳票でのみ意味があります。"

        Dim strデータ As String = ""
        set_Teigi(strデータ, "諸雑費表示単位", dic帳表定義, gcss)

        set_Teigi(strデータ, "諸雑費対象行を出力する", dic帳表定義, gcss)

        set_Teigi(strデータ, "直接工事費金額0円行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費明細金額0円行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "メモ行の出力", dic帳表定義, gcss)
        set_Teigi(strデータ, "編集コード同一時の出力", dic帳表定義, gcss)

        set_Teigi(strデータ, "出力順", dic帳表定義, gcss)
        set_Teigi(strデータ, "直工積上レベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "経費積上レベル", dic帳表定義, gcss)
        set_Teigi(strデータ, "工事費単位で改ページする", dic帳表定義, gcss)
        ' Tab index 2 for this mode.
        Me.TabControlSettei.SelectedIndex = 2
        'Setteiの検索データの取得
        Dim ViewModelSettei As New H2_Insatu_ViewModelSettei
        ' The view model builds the grid rows from the definition string and the data string.
        Dim blnFlag As Boolean = ViewModelSettei.gcSSSetei_Option(gcss, str定義文字列, strデータ, Nothing)

        '表題の設定
        If blnFlag = False Then
            MessageBox.Show("Option設定の表題の表示に失敗しました")
        End If
    End Sub

    ''' <summary>
    ''' Fills GcSS_Itiranhyo with the single 出力順 setting; its choices are fewer than in the 内訳表_単価表
    ''' mode.
    ''' </summary>
    Private Sub set_その他_一覧表(dic帳表定義 As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid)

        '定義文字列を取得
        Dim sks As New SkStringData
        'Setteiのコンボボックスcomboboxプロパティ
        'Setteiの検索データ名の取得
        Dim str定義文字列 As String = ""
        gcss.RowHeader.IsVisible = False 'MV表示は行頭を非表示にする
        str定義文字列 += "出力順=コード順[:]EditableCombobox[:]コード順,コード順　内訳表_明細書_代価表_単価表_機械運転単価表,階層順[:]出力順を指定します。階層順とは設計書階層の順、コード順とはコード番号順です。9号内訳表と11号内訳表では9号内訳表が先に表示されます。コード順の時「コード順　特単表_内訳表_単価表」等とすれば、特単表⇒内訳表⇒単価表の順で出力します。「コード順　_内訳表[6]_代価表_機械運転[8]」または「コード順 [6]」の様にすればコードの文字数を指定できます。"

        Dim strデータ As String = ""
        set_Teigi(strデータ, "出力順", dic帳表定義, gcss)
        ' Tab index 3 for this mode.
        Me.TabControlSettei.SelectedIndex = 3
        Dim ViewModelSettei As New H2_Insatu_ViewModelSettei
        Dim blnFlag As Boolean = ViewModelSettei.gcSSSetei_Option(gcss, str定義文字列, strデータ, Nothing)
        '表題の設定
        If blnFlag = False Then
            MessageBox.Show("Option設定の表題の表示に失敗しました")
        End If
    End Sub

    ''' <summary>
    ''' Shows only the given tab. Equals here compares TabItem references, so the argument must be
    ''' one of TabControlSettei's own items.
    ''' </summary>
    Private Sub TabItemVisibleChange(tabitem As TabItem)

        For Each ti As TabItem In TabControlSettei.Items.Cast(Of TabItem)
            If ti.Equals(tabitem) Then
                ti.Visibility = Windows.Visibility.Visible
            Else
                ti.Visibility = Windows.Visibility.Collapsed
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends "key=value;" to the running data string, where the value is PrmGet's result for that
    ''' key in 定義情報; for example メモ行の出力 stored as True appends "メモ行の出力=True;". The dictionary must
    ''' contain "定義情報", otherwise the indexer throws KeyNotFoundException.
    ''' </summary>
    Private Sub set_Teigi(ByRef strArrayKomokuTeigi As String, strKeyWord As String, dic帳表定義 As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid)
        Dim sks As New SkStringData
        strArrayKomokuTeigi += strKeyWord & "=" & sks.PrmGet(dic帳表定義("定義情報"), strKeyWord) & ";"
    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        ' Set first so Closing skips the discard prompt and only saves layout. Setting
        ' DialogResult assumes the window was shown with ShowDialog; WPF throws for a window that
        ' is not modal.
        _intClose = 1
        DialogResult = False
        Close()
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)
        'Option設定画面の情報保存

        Select Case _strMode

            ' Each save routine returns False after showing a message or logging an exception;
            ' Return then leaves the dialog open so the user can correct the input.
            Case "枠"

                ' Hozon_Waku writes into _dic定数 before validating, so after a failed check the
                ' caller's dictionary already holds the edited values while the dialog stays open.
                If Me.Hozon_Waku(GcSS_Waku, _dic定数) = False Then Return
            Case "その他_工種別内訳"
                If Me.Hozon_その他_工種別内訳(GcSS_Kosyubetu, _dic帳票定義) = False Then Return
            Case "その他_内訳表_単価表"
                If Me.Hozon_その他_内訳表_単価表(GcSS_UtiwakeTankahyo, _dic帳票定義) = False Then Return
            Case "その他_一覧表"
                If Me.Hozon_その他_一覧表(GcSS_Itiranhyo, _dic帳票定義) = False Then Return
            Case Else
                MessageBox.Show("起動モードが正しくありません。⇒" & _strMode)
        End Select
        ' Marks this as a button close so Closing does not prompt.
        _intClose = 1
        DialogResult = True
        Close()
    End Sub

    ''' <summary>
    ''' Maps grid values back to the stored form: "出力枠2" becomes "2" in 基準枠, "積算3" becomes "2", and
    ''' a non-numeric choice such as "使用しない" is stored as is. WakuCheck then validates the result.
    ''' </summary>
    Private Function Hozon_Waku(GcSpreadGrid1 As GcSpreadGrid, dic定数 As Dictionary(Of String, Object)) As Boolean

        Try
            For intRowIndex As Integer = 0 To GcSpreadGrid1.RowCount - 1
                'D…Seteiのコンボボックス
                Dim str As String = ""
                ' Rows are matched by 項目名, so their order in the grid does not matter.
                Select Case GcSpreadGrid1(intRowIndex, "項目名").Value
                    Case "基準枠"
                        dic定数("基準枠") = Replace(GcSpreadGrid1(intRowIndex, "設定").Value, "出力枠", "")
                    Case "出力枠1"
                        str = Replace(GcSpreadGrid1(intRowIndex, "設定").Value, "積算", "")
                        If IsNumeric(str) Then
                            str = (CInt(str) - 1).ToString
                        End If
                        dic定数("積算枠1") = str
                    Case "出力枠2"
                        str = Replace(GcSpreadGrid1(intRowIndex, "設定").Value, "積算", "")
                        If IsNumeric(str) Then
                            str = (CInt(str) - 1).ToString
                        End If
                        dic定数("積算枠2") = str
                End Select
            Next
            ' 基準枠 is passed to an Integer parameter, so the stored string is converted implicitly;
            ' a non-numeric value throws InvalidCastException, which the catch below logs before
            ' returning False.
            If WakuCheck(dic定数("基準枠"), dic定数("積算枠1"), dic定数("積算枠2"), dic定数) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Set_HozenData_Sub gathers the grid into str as key=value pairs. Each PrmSet rewrites one key
    ''' in 定義情報, leaving all other keys in the string as they were.
    ''' </summary>
    Private Function Hozon_その他_工種別内訳(GcSS As GcSpreadGrid, ByRef dic帳票定義 As Dictionary(Of String, Object)) As Boolean

        Try
            '定義文字列を取得
            Dim SkDic As New SkClasses.Common.Dictionary
            Dim sks As New SkStringData
            Dim viewModel_Setteı_option As New H2_Insatu_ViewModelSettei
            Dim str As String = ""
            viewModel_Setteı_option.Set_HozenData_Sub(GcSS, str)
            ' Each line reads the edited value for one key from str and writes it into 定義情報; the
            ' key must match the name used in the definition string.
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細の出力=" & sks.PrmGet(str, "経費明細の出力"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費金額0円行の出力=" & sks.PrmGet(str, "直接工事費金額0円行の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細金額0円行の出力=" & sks.PrmGet(str, "経費明細金額0円行の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細の追加明細出力初期値=" & sks.PrmGet(str, "経費明細の追加明細出力初期値"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "メモ行の出力=" & sks.PrmGet(str, "メモ行の出力"))
            ' This key is not in this grid; its value is read from 定義情報 itself and written back.
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "編集コード同一時の出力=" & sks.PrmGet(dic帳票定義("定義情報"), "編集コード同一時の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "運転単価表を除いて出力する=" & sks.PrmGet(str, "運転単価表を除いて出力する"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "指定文字を名称に含む行を非表示=" & sks.PrmGet(str, "指定文字を名称に含む行を非表示"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "指定文字に一致の名称行を非表示=" & sks.PrmGet(str, "指定文字に一致の名称行を非表示"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費率式を出力する=" & sks.PrmGet(str, "経費率式を出力する"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で小計をとるレベル=" & sks.PrmGet(str, "直接工事費で小計をとるレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で小計をとるレベル=" & sks.PrmGet(str, "経費明細で小計をとるレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で中計をとるレベル=" & sks.PrmGet(str, "直接工事費で中計をとるレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で中計をとるレベル=" & sks.PrmGet(str, "経費明細で中計をとるレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で大計をとるレベル=" & sks.PrmGet(str, "直接工事費で大計をとるレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で大計をとるレベル=" & sks.PrmGet(str, "経費明細で大計をとるレベル"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費でグループ化のレベル=" & sks.PrmGet(str, "直接工事費でグループ化のレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費積上でグループ化のレベル=" & sks.PrmGet(str, "経費積上でグループ化のレベル"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で改ページするレベル=" & sks.PrmGet(str, "直接工事費で改ページするレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で改ページする上位のレベル=" & sks.PrmGet(str, "直接工事費で改ページする上位のレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で改ページするレベル=" & sks.PrmGet(str, "経費明細で改ページするレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で改ページする上位のレベル=" & sks.PrmGet(str, "経費明細で改ページする上位のレベル"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費で行間に空白行を追加するレベル=" & sks.PrmGet(str, "直接工事費で行間に空白行を追加するレベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細で行間に空白行を追加するレベル=" & sks.PrmGet(str, "経費明細で行間に空白行を追加するレベル"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "工事費単位で改ページする=" & sks.PrmGet(str, "工事費単位で改ページする"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "前の工種別内訳の設定を引き継ぐ=" & sks.PrmGet(str, "前の工種別内訳の設定を引き継ぐ"))
            ' Also read from 定義情報 itself and written back, not from the grid.
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "工事の点在=" & sks.PrmGet(dic帳票定義("定義情報"), "工事の点在"))

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as the 工種別内訳 save, limited to this mode's keys, all taken from the grid.
    ''' </summary>
    Private Function Hozon_その他_内訳表_単価表(GcSS As GcSpreadGrid, ByRef dic帳票定義 As Dictionary(Of String, Object)) As Boolean

        Try
            '定義文字列を取得
            Dim SkDic As New SkClasses.Common.Dictionary
            Dim sks As New SkStringData
            Dim viewModel_Setteı_option As New H2_Insatu_ViewModelSettei
            Dim str As String = ""
            viewModel_Setteı_option.Set_HozenData_Sub(GcSS, str)
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "諸雑費表示単位=" & sks.PrmGet(str, "諸雑費表示単位"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "諸雑費対象行を出力する=" & sks.PrmGet(str, "諸雑費対象行を出力する"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直接工事費金額0円行の出力=" & sks.PrmGet(str, "直接工事費金額0円行の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費明細金額0円行の出力=" & sks.PrmGet(str, "経費明細金額0円行の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "メモ行の出力=" & sks.PrmGet(str, "メモ行の出力"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "編集コード同一時の出力=" & sks.PrmGet(str, "編集コード同一時の出力"))

            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "出力順=" & sks.PrmGet(str, "出力順"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "直工積上レベル=" & sks.PrmGet(str, "直工積上レベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "経費積上レベル=" & sks.PrmGet(str, "経費積上レベル"))
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "工事費単位で改ページする=" & sks.PrmGet(str, "工事費単位で改ページする"))

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Saves only 出力順, the one setting this mode shows.
    ''' </summary>
    Private Function Hozon_その他_一覧表(GcSS As GcSpreadGrid, ByRef dic帳票定義 As Dictionary(Of String, Object)) As Boolean

        Try
            '定義文字列を取得
            Dim SkDic As New SkClasses.Common.Dictionary
            Dim sks As New SkStringData
            Dim viewModel_Setteı_option As New H2_Insatu_ViewModelSettei
            Dim str As String = ""
            viewModel_Setteı_option.Set_HozenData_Sub(GcSS, str)
            dic帳票定義("定義情報") = sks.PrmSet(dic帳票定義("定義情報"), "出力順=" & sks.PrmGet(str, "出力順"))

            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rules: the base frame must be 1 or 2, and the 積算枠 of that frame must be numeric and occur in
    ''' 表示モード. Example: 表示モード "01", 基準枠 1, 積算枠1 "1" passes; 積算枠1 "2" fails. The frame that is not
    ''' the base is not checked.
    ''' </summary>
    Private Function WakuCheck(int基準枠 As Integer, str積算枠1 As String, str積算枠2 As String, dic定数 As Dictionary(Of String, Object)) As Boolean

        '１．基準枠の指定の有無と指定文字のチェック

        Try
            ' Values outside 1 to 2 are rejected before any 積算 check.
            If int基準枠 < 1 Or int基準枠 > 2 Then
                MessageBox.Show("基準枠の設定が正しくありません")
                Return False
            Else
                '● 出力枠1が選択された時の場合の分岐
                If int基準枠 = 1 Then
                    '　　基準枠＝1の時、出力枠1を選択しなければならない
                    If str積算枠1 = "設定しない" Or Not IsNumeric(str積算枠1) Then
                        ' A non-numeric value such as "使用しない" fails here through IsNumeric.
                        MessageBox.Show("基準枠[出力枠" & int基準枠 & "]に、積算を指定しなければなりません。")
                        Return False
                    Else
                        ' A late-bound String.Contains on 表示モード, so it does a substring test
                        ' against the digits listed there.
                        If dic定数("表示モード").contains(Trim(str積算枠1)) = False Then
                            MessageBox.Show("出力枠1の設定が正しくありません")
                            Return False
                        End If
                    End If
                End If
            End If

            ' Reached with 2 only after the range check above has passed; for 1 this block is
            ' skipped.
            If int基準枠 = 2 Then
                '● 出力枠2が選択された時の場合の分岐
                '　　基準枠＝2の時、出力枠2を選択しなければならない
                If str積算枠2 = "設定しない" Or Not IsNumeric(str積算枠2) Then
                    MessageBox.Show("基準枠[出力枠" & int基準枠 & "]に、積算を指定しなければなりません。")
                    Return False
                Else
                    If dic定数("表示モード").contains(Trim(str積算枠2)) = False Then
                        MessageBox.Show("出力枠2の設定が正しくありません")
                        Return False
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    Private Sub timer_tick(sender As Object, e As EventArgs)
        ' While the pointer stays over the grid the tooltip is reopened every 500 ms until
        ' MouseMove stops it. Once the pointer is off the grid, Tick stops the timer itself.
        If _tip.PlacementTarget IsNot Nothing AndAlso Not _tip.PlacementTarget.IsMouseOver Then
            ' Stopping here ends the repeated re-opening when the pointer has left the grid
            ' between mouse moves.
            _timer.Stop()
            _tip.IsOpen = False
            Return
        End If
        ' Tick only fires while the timer runs; after MouseMove starts it, the tooltip opens on
        ' the next tick, about 500 ms later.
        If _timer.IsEnabled Then
            _tip.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' sender is assigned to a GcSpreadGrid variable, so it must be a GcSpreadGrid. Any position
    ''' other than a non-empty cell of the 備考 column stops the timer and closes the tooltip.
    ''' </summary>
    Private Sub gcSS_MouseMove(sender As Object, e As MouseEventArgs)
        Dim gcss As GcSpreadGrid = sender
        ' HitTest takes a point relative to the grid, which is why GetPosition is given the grid
        ' itself.
        Dim ht As HitTestInfo = gcss.HitTest(e.GetPosition(gcss))
        If TypeOf ht IsNot CellHitTestInfo Then
            _timer.Stop()
            _tip.IsOpen = False
            Return
        End If
        Dim ci = TryCast(ht, CellHitTestInfo)
        ' Headers and other non-cell areas also return hit-test info, so the area is checked as
        ' well.
        If ci.Area <> SpreadArea.Cells Then
            _timer.Stop()
            _tip.IsOpen = False
            Return
        End If
        Dim strText As String = gcss(ci.RowIndex, ci.ColumnIndex).Text
        If strText = String.Empty Then
            _timer.Stop()
            _tip.IsOpen = False
            Return
        End If
        ' The tooltip only appears for the 備考 column, where the long descriptions from the
        ' definition strings are shown.
        If (ci.ColumnName <> "備考") Then
            _timer.Stop()
            _tip.IsOpen = False
            Return
        End If
        ' A new TextBlock each time replaces the previous tooltip content.
        Dim tblock As TextBlock = New TextBlock
        tblock.Text = strText
        _tip.Content = tblock

        ' With Relative placement these offsets are measured from the grid's top-left corner, so
        ' the tooltip opens at the pointer.
        _tip.HorizontalOffset = e.GetPosition(gcss).X
        _tip.VerticalOffset = e.GetPosition(gcss).Y

        _tip.PlacementTarget = gcss
        _tip.Placement = PlacementMode.Relative
        ' The tooltip is not opened here; timer_tick opens it.
        _timer.Start()
    End Sub

    '-------------------------------------------
    'Window表示時にコントロールすべてに対して、CSVからプロパティ値を設定する
    'AllControlPropertySetでコントロールすべてに対してCSVからの設定をしています
    Private Sub ControlConfigLoad()

        ' Loads layout settings and applies them to the window: defaults come from the stored
        ' default config, or are captured from the window itself on first use; then the user
        ' config is loaded into _ConfigSource and applied. Errors are only logged, so the dialog
        ' still opens with its XAML layout.
        Try
            Dim vmPath = New ViewModel_Path
            ' Global_Protect must be set by the constructor; if it is Nothing this throws, and the
            ' exception is caught and logged below.
            _GakusyuPath = Path.Combine(vmPath.getOEM_Registry_Name_Folder(Global_Protect.ProKubu), "ConfigData", "H2.Insatu")
            Dim manager As New ControlConfigManager()
            Dim strName As String
            ' Falls back to the type name when XAML gives no Name; ControlConfigSave and
            ' SSConfigSettei use the same rule, so all of them use one config key.
            If String.IsNullOrEmpty(Me.Name) Then
                strName = Me.GetType.Name
            Else
                strName = Me.Name
            End If

            Dim _group As String = ""
            Dim settings = manager.GetDefaultConfig(strName, _group, _GakusyuPath, "")
            ' Nothing stored as defaults yet, so the window's current properties are registered
            ' and become the defaults.
            If settings.Count = 0 Then
                manager.ConfigAdd(strName, _group, Me)
                settings = manager.configsorce
            End If
            ' ToList makes a separate list, so later changes to manager.configsorce do not alter
            ' this snapshot.
            _defultConfigSource = settings.ToList()

            manager.Load(strName, _group, _GakusyuPath, "")
            ' Kept so ControlConfigSave can update and write the same settings on close.
            _ConfigSource = manager.configsorce

            Call manager.WindowPropertySet(strName, _group, Me)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 2, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 2)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the default config with GcSS_Waku's current layout, then applies the user config
    ''' in _ConfigSource to every control in the window.
    ''' </summary>
    Private Sub SSConfigSettei()

        ' DataGridの場合は、少し特殊（見出しがないから）
        Dim manager As New ControlConfigManager()
        Try
            Dim strName As String
            If String.IsNullOrEmpty(Me.Name) Then
                strName = Me.GetType.Name
            Else
                strName = Me.Name
            End If

            manager.configsorce = Nothing
            ' The manager is pointed at the defaults first so ConfigUpdate records the grid into
            ' the default list rather than the user list.
            manager.configsorce = _defultConfigSource
            manager.ConfigUpdate(strName, "", GcSS_Waku)
            _defultConfigSource = manager.configsorce

            ' Switches back to the user settings before applying them to every control.
            manager.configsorce = _ConfigSource
            Call manager.AllControlPropertySet(Me, "")

            'プロパティの設定反映処理


        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 4, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 4)
        End Try
    End Sub

    ''' <summary>
    ''' Updates _ConfigSource with the window's current properties, optionally also GcSS_Waku's, and
    ''' writes it to _GakusyuPath. Closing calls it on every close that is not cancelled.
    ''' </summary>
    Private Sub ControlConfigSave()
        Try
            Dim strName As String
            If String.IsNullOrEmpty(Me.Name) Then
                strName = Me.GetType.Name
            Else
                strName = Me.Name
            End If
            Dim _group As String = ""
            Dim manager As New ControlConfigManager()
            manager.configsorce = _ConfigSource
            manager.ConfigUpdate(strName, _group, Me)
            If _gcssPatern_Showed Then
                ' Adds the grid layout only when the flag is set.
                manager.ConfigUpdate(strName, _group, GcSS_Waku, True)
            End If
            ' Errors here, including a missing path after a failed load, are logged and do not
            ' stop the window from closing.
            manager.SaveAfterLoad(strName, _group, _GakusyuPath)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.ToString(), EventLogEntryType.Warning, 3, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 3)
        End Try
    End Sub

    '書式１
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' Stops the tooltip timer and drops references; the caller's dictionaries themselves are not
    ''' cleared. Afterwards _tip and _timer are Nothing, so the grid mouse handlers must not run again.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The guard makes a second call do nothing, which matters because _timer and _tip are
        ' Nothing after the first.
        If Not Me.disposedValue Then
            Me._dic定数 = Nothing
            Me._dic帳票定義 = Nothing
            Me._dic定数 = Nothing
            Me._dic帳票定義 = Nothing
            Me._timer.Stop()
            RemoveHandler Me._timer.Tick, AddressOf timer_tick
            Me._tip.IsOpen = False
            Me._tip = Nothing
            Me._timer = Nothing
        End If
        ' Set even when the guard skipped the body, so the state after any call is the same.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    '書式１
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the cleanup, then suppresses finalization as in the usual IDisposable pattern.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
