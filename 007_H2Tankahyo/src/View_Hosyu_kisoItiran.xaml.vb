' A modal editor for saved "一覧定義" search definitions: it loads them into a list grid, shows the
' chosen one's header fields, keyword rows and history, and runs a search over master text with
' it, optionally narrowed by the selected row of a user-edited 発注者階層 grid. Changing the selected
' definition first writes the edited header back into the definition being left, then displays and
' searches the new one. _str一覧定義_Old holds the serialized text of the definition being edited and
' is how most handlers find it by name. _bln定義切替 stops list-selection events raised by the code's
' own rebinding from being handled as user choices. OK writes the settings file, can save search
' results, and bulk-writes every definition. Closing offers to save a changed hierarchy.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports H2.Kiniri
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.ViewModel
Imports SkClasses.WPF.Windows.SpreadGrid
Imports H2Classes.Model
Public Class View_Hosyu_kisoItiran
    Implements IDisposable
    ''' <summary>
    ''' These four shared objects come from Application.Current.Properties through TryCast, so each
    ''' is Nothing when its key is missing or holds another type. Every catch block writes to both
    ''' logs.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    ''' <summary>
    ''' String helper used for PrmGet key lookups and for skReplace when cleaning hierarchy entries.
    ''' </summary>
    Dim skData As New SkClasses.Common.SkStringMath.SkStringData
    ''' <summary>
    ''' Only its Count is read, in Button_OK_Click.
    ''' </summary>
    Property lstKensakuTaisyoMeisai As New List(Of KensakuTaisyoMeisai_Model)
    Property recRow_一覧定義表題 As New H2Classes.Model.Row_一覧定義表題

    Property lstRow_一覧定義履歴 As New List(Of Row_一覧定義履歴)
    Property lstRow_一覧定義詳細 As New List(Of Row_一覧定義詳細)
    Property lst_発注者階層 As New List(Of ListClass)
    ''' <summary>
    ''' Must be set by the caller before the window loads. The Loaded, OK, Closing and save code
    ''' read the keys 一覧定義パス, 検索結果パス, 定義バージョン and 一覧定義のモード from it. VB names the auto-property's
    ''' backing field _dic設定, so both spellings in this class refer to the same dictionary.
    ''' </summary>
    Property dic設定 As Dictionary(Of String, Object)
    Property str一覧定義名 As String
    Property str一覧定義_全 As String
    ''' <summary>
    ''' Holds the latest unfiltered result of 検索. GcSpreadGrid_Itiran_Kaiso_絞込 filters it into a new
    ''' list and leaves it unchanged, so the narrowing can be repeated.
    ''' </summary>
    Dim _lstKensakuTaisyoMeisai_全結果 As New List(Of KensakuTaisyoMeisai_Model)
    ''' <summary>
    ''' Master search targets, read once on Load and passed to every search and save.
    ''' </summary>
    Dim _lst検索対象 As New List(Of 検索対象)
    Dim _dic階層All As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Serialized text of the definition being edited. Its name comes from PrmGet(PrmGet(text,
    ''' "一覧定義表題", vbTab), "一覧定義名"). It is empty until the list has loaded, and the hierarchy
    ''' selection handler checks for that.
    ''' </summary>
    Dim _str一覧定義_Old As String = ""
    ''' <summary>
    ''' While False, the list grid's SelectionChanged handler records the new row but does nothing
    ''' else. Code that rebinds the list grid sets it False first and True afterwards.
    ''' </summary>
    Dim _bln定義切替 As Boolean = True
    ''' <summary>
    ''' GcSpreadGrid_Itiran_List_SelectionChanged　イベント時にこの値が１なら、選択セルがアクティブセルなのか、選択セル群の中のセルなのか、リセットする。
    ''' </summary>
    Dim _Itiran_List_ActiveRowIndex_old As Integer = -1
    ''' <summary>
    ''' All definitions in this window. The 更新 column marks rows as "追" (added), "更" (reused slot)
    ''' or "削" (marked for deletion), and a blank value means unchanged.
    ''' </summary>
    Dim _lst一覧定義リスト As New List(Of Row_一覧定義リスト)

    ''' <summary>
    ''' A value of 1 means the Esc prompt is armed. A value of 2 means the user asked to abort,
    ''' which 検索結果保存 checks after each definition. Only 検索結果保存 sets it back to 1.
    ''' </summary>
    Dim _intEsc As Integer = 1
    ''' <summary>
    ''' Re-entry guard for the hierarchy grid's SelectionChanged, because the search it starts can
    ''' raise the event again.
    ''' </summary>
    Dim _blf階層Window選択F As Boolean = False
    ''' <summary>
    ''' The hierarchy text exactly as read from 発注者階層.txt. Closing compares a rebuilt string against
    ''' it to detect edits.
    ''' </summary>
    Dim _str発注者階層 As String = ""
    ''' <summary>
    ''' The Disp value of the last hierarchy row searched. The initial marker makes the first real
    ''' selection differ from it, unless a row holds that exact text.
    ''' </summary>
    Dim _str発注者指定階層old As String = "未実行"

    ''' <summary>
    ''' Raised by 検索結果保存 after each definition is saved and handled by Progress_Change.
    ''' </summary>
    Public Event ProgressBaer_changed(valuePercent As Integer, ValueText As String)

    ''' <summary>
    ''' The last progress text drawn, so that Progress_Change can skip redraws when nothing changed.
    ''' </summary>
    Private _ProgressBarValueText As String
    ''' <summary>
    ''' After InitializeComponent, the shared brush resource 確定CellBackGroudColor is recoloured
    ''' according to gblnTORLARA. Any element that uses the brush picks up the colour. FindResource
    ''' throws when the key is missing, so the Nothing test only covers a resource that exists but
    ''' is null.
    ''' </summary>
    Sub New()

        ' この呼び出しは、Windowデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim mybrush As System.Windows.Media.SolidColorBrush
        mybrush = FindResource("確定CellBackGroudColor")
        If Not mybrush Is Nothing Then
            If H2_SP_Yobidashi.gblnTORLARA Then
                mybrush.Color = System.Windows.Media.Colors.Yellow
            Else
                mybrush.Color = System.Windows.Media.Color.FromArgb(255, 255, 255, 128)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the root background, gives both buttons a fixed grey, and follows the global
    ''' gblnTopMost flag for Topmost.
    ''' </summary>
    Private Sub Window_Initialized(ByVal sender As Object, ByVal e As EventArgs)
        Me.Grid_Root.Background = Nothing

        Me.Button_OK.Background = New BrushConverter().ConvertFromString("#FFDDDDDD")
        Me.Button_Cancel.Background = New BrushConverter().ConvertFromString("#FFDDDDDD")

        If H2_SP_Yobidashi.gblnTopMost Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the hierarchy as "name:disp" entries joined by ";", skipping blank names and the
    ''' 指定なし placeholder. This is the same format Loaded parses. For example, rows (指定なし), (広島市,
    ''' 広島市,広島県) and (広島県, 神奈川県) give "広島市:広島市,広島県;広島県:神奈川県". If the string differs from the text
    ''' read on load, the user is asked whether to save it before closing.
    ''' </summary>
    Private Sub View_Hosyu_kisoItiran_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Dim strBuf As String = ""
            For Each item In _lst_発注者階層
                If String.IsNullOrWhiteSpace(item.Name) OrElse item.Name.Trim = "指定なし" Then
                Else
                    If Not String.IsNullOrWhiteSpace(strBuf) Then
                        strBuf += ";"
                    End If
                    strBuf += item.Name.Trim + ":" + item.Disp?.Trim
                End If
            Next
            Dim MyDictionaryClass As New SkClasses.Common.Dictionary
            If Not strBuf = _str発注者階層.Trim Then
                Dim path保存場所 As String = MyDictionaryClass.ValueGet(_dic設定, "一覧定義パス", "")
                If MessageBox.Show("発注者階層情報が変更されています。終了する前に保存しますか？" & vbCrLf & path保存場所, "発注者階層情報の保存", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    Dim SkFile As New SkClasses.Common.SkFile.SkFile
                    ' Adds a trailing backslash before the file name is appended. An empty path
                    ' makes Substring throw, and the catch below logs the error without cancelling
                    ' the close.
                    If Not path保存場所.Substring(path保存場所.Length - 1, 1) = "\" Then
                        path保存場所 += "\"
                    End If
                    System.IO.Directory.CreateDirectory(path保存場所)
                    SkFile.Textfile_Output(path保存場所 & "発注者階層.txt", strBuf)
                End If
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Load order matters. Settings paths come first, then the definitions, the hierarchy file, the
    ''' grid cell types, the master text and hierarchy dictionary, and finally the list binding.
    ''' Searches started by later selection events depend on _lst検索対象 and _dic階層All being filled.
    ''' </summary>
    Private Sub View_Hosyu_kisoItiran__Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Try
            Dim skFile As New SkClasses.Common.SkFile.SkFile
            Dim MyDictionaryClass As New SkClasses.Common.Dictionary
            Dim MyViewModel As New H2_ViewModelClass
            MyViewModel.path取得(_dic設定)
            TextBox_ファイル名.Text = MyDictionaryClass.ValueGet(dic設定, "定義バージョン")

            Dim ViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran

            ' Fills _lst一覧定義リスト and _str一覧定義_全 before the list grid is prepared in 一覧定義リストの読込.
            ViewModel_Hosyu_kisoItiran.一覧定義読込(_lst一覧定義リスト, _str一覧定義_全)
            Dim int階層 As Integer = 0
            ' The 指定なし placeholder is always row 1 with an empty Disp. Selecting it searches with
            ' no hierarchy restriction, and Closing leaves it out of the saved text.
            _lst_発注者階層.Add(New ListClass(1, "指定なし", ""))


            ' The file name is appended to 一覧定義パス directly, so this relies on the path already
            ' ending in a backslash. Closing adds one when it saves.
            If System.IO.File.Exists(_dic設定("一覧定義パス").ToString + "発注者階層.txt") Then

                skFile.Textfile_Input(_dic設定("一覧定義パス").ToString + "発注者階層.txt", _str発注者階層)
                ' Each ";" entry is "name:disp". For "広島市:広島市,広島県;;広島県:神奈川県", the blank middle
                ' entry is skipped and rows 2 (広島市, 広島市,広島県) and 3 (広島県, 神奈川県) are added. Line
                ' breaks and tabs are removed from each entry first.
                For Each strBuf As String In Split(_str発注者階層, ";")

                    If Not String.IsNullOrWhiteSpace(strBuf) Then
                        ' The counter rises for every non-blank entry, including malformed ones,
                        ' so a rejected entry leaves a gap in the numbering.
                        int階層 += 1
                        strBuf = skData.skReplace(strBuf, vbCrLf, "")
                        strBuf = skData.skReplace(strBuf, vbTab, "")

                        ' An entry with no colon or with more than one splits into a count other
                        ' than 2. It is reported and dropped, and loading continues.
                        If Split(strBuf, ":").Count = 2 Then


                            _lst_発注者階層.Add(New ListClass(int階層, Split(strBuf.Trim, ":")(0), Split(strBuf.Trim, ":")(1)))
                        Else
                            MessageBox.Show("「発注者階層」データが不正です。例(複数の階層を指定するときは｢,｣で区切ります。) 広島市:広島市,広島県;広島県:神奈川県;神奈川県:横浜市;横浜市　現在の設定→" + _str発注者階層)
                        End If

                    End If
                Next
            End If
            GcSpreadGrid_Itiran_Kaiso.ItemsSource = _lst_発注者階層

            ' Key column 0 offers "" or コード. IsEditable also lets the user type other text.
            Dim ComboBoxCellType1 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            ComboBoxCellType1.ItemsSource = {"", "コード"}
            ComboBoxCellType1.IsEditable = True
            GcSpreadGrid_Itiran_Key.Columns(0).CellType = ComboBoxCellType1

            Dim TextCellType1 As New GrapeCity.Windows.SpreadGrid.TextCellType
            TextCellType1.Multiline = True
            GcSpreadGrid_Itiran_Key.Columns(1).CellType = TextCellType1

            ' Column 6 gets an editable combo with fixed preset strings.
            Dim ComboBoxApplyBookerCellType1 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            ComboBoxApplyBookerCellType1.ItemsSource = {"", "D091 D092 D093 D094 D095 D096 D097 D098", ""}
            ComboBoxApplyBookerCellType1.IsEditable = True
            GcSpreadGrid_Itiran_Key.Columns(6).CellType = ComboBoxApplyBookerCellType1

            Dim MyViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            _lst検索対象 = MyViewModel_Kensaku.マスターテキスト読込("", _lst検索対象)
            ' The hierarchy dictionary is shared through application properties under this key.
            ' Nothing happens if the key is missing, because the assignment stores Nothing.
            _dic階層All = Application.Current.Properties("T116_基礎単価_明細_dic階層")
            一覧定義リストの読込()

            ' Re-enables list-selection handling, which 一覧定義リストの読込 leaves False when it fails.
            _bln定義切替 = True

            If Not H2_SP_Yobidashi.gblnTORLARA Then
                _lst検索対象 = MyViewModel_Kensaku.マスターテキスト読込("", _lst検索対象)
                _dic階層All = Application.Current.Properties("T116_基礎単価_明細_dic階層")
            End If

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the list grid and, in 選択列の一覧定義 mode, appends definitions read from 基準単価.txt. It
    ''' then builds the three category lists, binds everything, and makes the first definition the
    ''' one being edited. It returns False and logs when anything throws, for example when the list
    ''' is empty and index 0 is read.
    ''' </summary>
    Private Function 一覧定義リストの読込() As Boolean
        Try
            _bln定義切替 = False
            Dim MyViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            Dim lst分類１ As New List(Of ListClass)
            Dim lst分類２ As New List(Of ListClass)
            Dim lst分類３ As New List(Of ListClass)
            MyViewModel_Hosyu_kisoItiran.一覧定義リストSpread_準備(Me.GcSpreadGrid_Itiran_List)
            Dim SkFile As New SkClasses.Common.SkFile.SkFile
            ' Adds the mode key with an empty value so that the comparison below cannot throw
            ' KeyNotFoundException.
            If Not dic設定.ContainsKey("一覧定義のモード") Then
                dic設定.Add("一覧定義のモード", "")
            End If
            If dic設定("一覧定義のモード") = "選択列の一覧定義" Then

                Dim strBuf As String = ""
                SkFile.Textfile_Input(dic設定("一覧定義_選択列パス").ToString & "基準単価.txt", strBuf)
                ' Lines are split on the three-character separator "[,]". Field 1 is the name and
                ' field 2 is the note. A line such as "x[,]A1[,]memo" adds A1 with 備考 "memo".
                ' Lines with fewer than three fields, or a name already in the list, are ignored.
                For Each strBuf1 In Split(strBuf, vbCrLf)

                    If Not String.IsNullOrWhiteSpace(strBuf1) Then
                        If Split(strBuf1, "[,]").Count >= 3 AndAlso MyViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, Split(strBuf1, "[,]")(1)) = -1 Then
                            Dim ary As String() = Split(strBuf1, "[,]")
                            Dim rec定義一覧リスト As New Row_一覧定義リスト
                            rec定義一覧リスト.一覧定義名 = ary(1)
                            rec定義一覧リスト.備考 = ary(2)
                            _lst一覧定義リスト.Add(rec定義一覧リスト)
                        End If
                    End If
                Next
                MyViewModel_Hosyu_kisoItiran.一覧分類リスト作成(_lst一覧定義リスト, lst分類１, lst分類２, lst分類３)
            Else
                MyViewModel_Hosyu_kisoItiran.一覧分類リスト作成(_lst一覧定義リスト, lst分類１, lst分類２, lst分類３)
            End If
            _bln定義切替 = False

            ' Rebinding the list grid can raise SelectionChanged. _bln定義切替 stays False here so
            ' that the handler ignores it.
            Me.GcSpreadGrid_Itiran_List.ItemsSource = _lst一覧定義リスト
            ComboBox_分類１.ItemsSource = lst分類１
            ComboBox_分類２.ItemsSource = lst分類２
            ComboBox_分類３.ItemsSource = lst分類３

            ComboBox_検索方法.ItemsSource = {"キーワード分解", "後からカット"}
            TextBox_一覧定義名.Text = _lst一覧定義リスト(0).一覧定義名
            ComboBox_分類１.Text = _lst一覧定義リスト(0).分類１
            ComboBox_分類２.Text = _lst一覧定義リスト(0).分類２
            ComboBox_分類３.Text = _lst一覧定義リスト(0).分類３
            ComboBox_検索方法.Text = _lst一覧定義リスト(0).検索方法
            ComboBox_分類２.ItemsSource = lst分類２
            ComboBox_分類３.ItemsSource = lst分類３
            ' The first definition's serialized text becomes the baseline. Later switches write
            ' edits back into the definition found by this text's name.
            Me._str一覧定義_Old = MyViewModel_Hosyu_kisoItiran.一覧定義ListTo文字列(_lst一覧定義リスト(0))
            Disp(_lst一覧定義リスト(0))
            _bln定義切替 = True

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    Private Sub Button_検索実行_Click(sender As Object, e As RoutedEventArgs)
        検索実行()
    End Sub
    ''' <summary>
    ''' Finds the current definition by the name stored in _str一覧定義_Old and searches with its detail
    ''' rows. It is shared by the search button, Enter in the key grid, and both selection handlers.
    ''' </summary>
    Private Sub 検索実行()
        Dim myViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
        Dim int定義index As Integer = myViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, skData.PrmGet(skData.PrmGet(Me._str一覧定義_Old, "一覧定義表題", vbTab), "一覧定義名"))
        If int定義index = -1 Then
            MessageBox.Show("指定された一覧定義名が有りません。")
            Exit Sub
        End If
        検索(_lst一覧定義リスト(int定義index).lst一覧定義詳細)
    End Sub
    ''' <summary>
    ''' On Enter, the editor's current text is copied into the active cell before searching, so the
    ''' typed keyword is used without leaving the cell. The late-bound .text relies on Option Strict
    ''' being Off.
    ''' </summary>
    Private Sub GcSpreadGrid_Itiran_Key_KeyDown(sender As Object, e As KeyEventArgs)
        Dim mySpreadGrid As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
        mySpreadGrid = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
        If Not mySpreadGrid.ActiveCell Is Nothing Then
            If e.Key = Key.Enter Then
                mySpreadGrid.ActiveCell.Value = e.OriginalSource.text
                検索実行()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs one search for a definition's detail rows within the hierarchy row that is currently
    ''' active. It numbers the results from 1 in L000 and shows them with the effective keywords and
    ''' elapsed time. Errors are logged and the previous results stay on screen.
    ''' </summary>
    Private Sub 検索(lstRow_一覧定義詳細 As List(Of Row_一覧定義詳細))
        Try
            ' Commits any pending edit in the key grid before the search reads the detail rows.
            GcSpreadGrid_Itiran_Key.CommitRowEdit(True)

            Dim mViewModel_Kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim str有効キーワード行 As String = ""
            Dim strフリーキーワード行 As String = ""
            Dim str所用時間 As String = ""
            Dim str対象行Data As String = ""

            ' With no active hierarchy row the target text stays "", which is the same value the
            ' 指定なし row carries.
            If GcSpreadGrid_Itiran_Kaiso.ActiveRow Is Nothing Then
            Else
                str対象行Data = GcSpreadGrid_Itiran_Kaiso.Cells(GcSpreadGrid_Itiran_Kaiso.ActiveRowIndex, GcSpreadGrid_Itiran_Kaiso.Columns("Disp").Index).Value

            End If

            Dim myViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            Dim strFlag As String = ""
            strFlag = "M"
            _lstKensakuTaisyoMeisai_全結果 = myViewModel_Hosyu_kisoItiran.検索実行(_lst検索対象, lstRow_一覧定義詳細, str有効キーワード行, strフリーキーワード行, str所用時間, strFlag, str対象行Data, _dic階層All)
            Dim int行 As Integer = 1
            For Each rec検索結果 In _lstKensakuTaisyoMeisai_全結果
                rec検索結果.L000 = int行
                int行 += 1
            Next
            ' The grid is cleared first so that it fully rebinds to the new list.
            Me.ExDataGrid_検索結果.ItemsSource = Nothing
            Me.ExDataGrid_検索結果.ItemsSource = _lstKensakuTaisyoMeisai_全結果
            TextBox_有効キーワード.Text = str有効キーワード行

            Label_所用時間.Content = str所用時間
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the dialog with success after four steps: validating the name, writing back the
    ''' current definition, saving the settings file, optionally saving results for changed
    ''' definitions, and bulk-writing all definitions. DialogResult is set to True even when the
    ''' bulk update reports failure.
    ''' </summary>
    Private Sub Button_OK_Click(sender As Object, e As RoutedEventArgs)

        ' A name must be non-blank and must not contain a half-width or full-width space. The same
        ' check appears in the update, add and selection-change paths.
        If String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) Then
            MessageBox.Show("一覧定義名を空白にすることはできません。")
            Return
        ElseIf Not String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) AndAlso (TextBox_一覧定義名.Text.Trim.Contains(" ") Or TextBox_一覧定義名.Text.Trim.Contains("　")) Then
            MessageBox.Show("一覧定義名に　全角及び半角のスペースを含めることはできません。")
            Return
        End If
        Dim mViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
        Dim rec定義一覧リスト As New Row_一覧定義リスト
        Dim strPath As String
        Dim L000 As Integer
        Dim strバージョン As String
        Dim strTouSuu As String = lstKensakuTaisyoMeisai.Count
        Dim active一覧定義名 = skData.PrmGet(skData.PrmGet(Me._str一覧定義_Old, "一覧定義表題", vbTab), "一覧定義名")
        ' If no entry matches the current name, rec定義一覧リスト stays a new empty record and is what
        ' 一覧更新 receives.
        For Each item In _lst一覧定義リスト
            If item.一覧定義名.Trim = active一覧定義名.Trim Then
                rec定義一覧リスト = item
                Exit For
            End If
        Next

        mViewModel_Hosyu_kisoItiran.一覧更新("終了", Me._str一覧定義_Old, TextBox_一覧定義名.Text, ComboBox_分類１.Text, ComboBox_分類２.Text, ComboBox_分類３.Text, ComboBox_検索方法.Text, rec定義一覧リスト)


        Dim MyViewModel = New H2_ViewModelClass
        strPath = MyViewModel.GetAppPath
        Dim skFile As New SkClasses.Common.SkFile.SkFile
        Dim MyDictionaryClass As New SkClasses.Common.Dictionary
        Dim strData As String = ""
        strバージョン = TextBox_ファイル名.Text.Trim
        MyDictionaryClass.ValueSet(_dic設定, "定義バージョン", strバージョン)
        ' Writes the settings as key=value pairs joined by ";". For example, {A=1, B=2} becomes
        ' "A=1;B=2". 定義バージョン is set from the file-name box first, so the file records the version
        ' just used.
        For Each item In _dic設定
            If Not String.IsNullOrWhiteSpace(strData) Then
                strData += ";"
            End If
            strData &= item.Key & "=" & item.Value
        Next
        skFile.Textfile_Output(strPath & "\施工P保守_Config.txt", strData)

        ' With mode "更新", only definitions whose 更新 flag is non-blank are searched and saved.
        If MessageBox.Show("検索結果の記録を残しますか。検索結果はファイル名（バージョン）のファイルに追加で保存されます。" & vbCrLf & _dic設定("検索結果パス").ToString & "検索結果_" + strバージョン + ".txt", "検索結果の記録", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
            検索結果保存("更新")
        End If
        ' The mode text "一括" is stored before the bulk update receives it.
        Me._str一覧定義_全 = "一括"
        If Not mViewModel_Hosyu_kisoItiran.一覧定義一括更新(strバージョン, Me._str一覧定義_全, dic設定("一覧定義パス"), _lst一覧定義リスト, dic設定) Then
            MessageBox.Show("一覧定義の更新に失敗しました。")
        End If

        Me.DialogResult = True
    End Sub

    ''' <summary>
    ''' Closes without saving the definitions. Closing still runs and may offer to save the
    ''' hierarchy.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
    End Sub

    Private Sub Button_定義一覧選択_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Opens the manual document through the shell file association.
    ''' </summary>
    Private Sub Button_Help_Click(sender As Object, e As RoutedEventArgs)
        System.Diagnostics.Process.Start("\\fileserver.example\hinkan\土木マスター関連資料\社内文書\検索機能（HK）\一覧定義保守_マニュアル.docx")
    End Sub

    ''' <summary>
    ''' Reruns the search when the user picks a different hierarchy row. It returns early before any
    ''' definition is loaded, when there is no active row, while a previous run is still in
    ''' progress, or when the row's Disp matches the last value searched.
    ''' </summary>
    Private Sub GcSpreadGrid_Itiran_Kaiso_SelectionChanged(sender As Object, e As EventArgs)
        Try
            Dim mySpreadGrid As GrapeCity.Windows.SpreadGrid.GcSpreadGrid
            mySpreadGrid = TryCast(sender, GrapeCity.Windows.SpreadGrid.GcSpreadGrid)
            Dim myViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            If String.IsNullOrWhiteSpace(_str一覧定義_Old) Then
                Exit Sub
            End If

            If mySpreadGrid.ActiveRow Is Nothing Then
                Exit Sub
            End If

            If _blf階層Window選択F Then
                Exit Sub
            End If
            ' Set before the search and cleared after it, so a SelectionChanged raised during the
            ' search returns immediately.
            _blf階層Window選択F = True

            If _str発注者指定階層old = GcSpreadGrid_Itiran_Kaiso.Cells(GcSpreadGrid_Itiran_Kaiso.ActiveRowIndex, GcSpreadGrid_Itiran_Kaiso.Columns("Disp").Index).Value Then
                _blf階層Window選択F = False
                Exit Sub
            End If
            _str発注者指定階層old = GcSpreadGrid_Itiran_Kaiso.Cells(GcSpreadGrid_Itiran_Kaiso.ActiveRowIndex, GcSpreadGrid_Itiran_Kaiso.Columns("Disp").Index).Value


            検索実行()

            _blf階層Window選択F = False
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Narrows the full result by each comma-separated hierarchy keyword in turn and concatenates
    ''' the matches in keyword order. Nothing removes duplicates, so a row matched by two keywords
    ''' is listed twice.
    ''' </summary>
    Private Sub GcSpreadGrid_Itiran_Kaiso_絞込(ByVal str階層KeyWord As String)


        Try
            Dim myViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            Dim lst検索結果 As New List(Of KensakuTaisyoMeisai_Model)
            Dim lst検索結果全部 As New List(Of KensakuTaisyoMeisai_Model)


            For Each item In Split(str階層KeyWord, ",")
                lst検索結果 = myViewModel_Hosyu_kisoItiran.検索結果_階層キーワード絞込(item, _lstKensakuTaisyoMeisai_全結果)
                For Each item2 In lst検索結果
                    lst検索結果全部.Add(item2)
                Next

            Next
            Me.ExDataGrid_検索結果.ItemsSource = Nothing
            Me.ExDataGrid_検索結果.ItemsSource = lst検索結果全部
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a user choosing another definition row. It ignores events when the active row index
    ''' has not changed and while _bln定義切替 is False, and otherwise saves the edits and switches.
    ''' GcSpreadGridItiranListSelectionChanged sets the guard back to True on each of its paths that
    ''' follow a non-empty list check.
    ''' </summary>
    Private Sub GcSpreadGrid_Itiran_List_SelectionChanged(sender As Object, e As EventArgs)
        Try
            If IsNothing(_lst一覧定義リスト) Then
                Exit Sub
            ElseIf _lst一覧定義リスト.Count = 0 Then
                Exit Sub

            End If


            Dim int定義index As Integer = -1


            If GcSpreadGrid_Itiran_List.ActiveRowIndex = _Itiran_List_ActiveRowIndex_old Then
                Exit Sub
            End If
            ' The index is recorded before the guard test. A row reached while the guard is off
            ' counts as already handled, so reselecting that row does nothing.
            _Itiran_List_ActiveRowIndex_old = Me.GcSpreadGrid_Itiran_List.ActiveRowIndex

            int定義index = GcSpreadGrid_Itiran_List.ActiveRowIndex

            If Not Me._bln定義切替 Then
                Exit Sub
            End If
            Me._bln定義切替 = False
            GcSpreadGridItiranListSelectionChanged(int定義index)

            検索実行()
            Return

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("一覧定義の更新に、失敗しました。")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the on-screen header into the definition being left, then loads the definition at
    ''' intActiveRow into the screen and the baseline. It returns False when the definition being
    ''' left cannot be found, and sets _bln定義切替 to True on every non-empty-list path. Button_一覧定義書出
    ''' also calls it to flush pending edits.
    ''' </summary>
    Public Function GcSpreadGridItiranListSelectionChanged(ByVal intActiveRow As Integer) As Boolean

        Try

            If IsNothing(_lst一覧定義リスト) Then
                Return True
            ElseIf _lst一覧定義リスト.Count = 0 Then
                Return True
            End If


            Dim str一覧定義名 As String = ""
            str一覧定義名 = skData.PrmGet(skData.PrmGet(Me._str一覧定義_Old, "一覧定義表題", vbTab), "一覧定義名")
            ' An invalid name in the text box is replaced by the old name instead of blocking the
            ' switch, so the write-back below never stores a blank or spaced name.
            If Not String.IsNullOrWhiteSpace(str一覧定義名) Then
                If String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) Then
                    MessageBox.Show("一覧定義名を空白にすることはできません。")
                    TextBox_一覧定義名.Text = str一覧定義名
                End If
                If Not String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) AndAlso (TextBox_一覧定義名.Text.Trim.Contains(" ") Or TextBox_一覧定義名.Text.Trim.Contains("　")) Then
                    MessageBox.Show("一覧定義名に　全角及び半角のスペースを含めることはできません。")
                    TextBox_一覧定義名.Text = str一覧定義名
                End If
            End If
            Dim rec定義一覧リスト As New Row_一覧定義リスト
            Dim mViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran

            Dim int定義index As Integer = mViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, str一覧定義名.Trim)

            If int定義index = -1 Then
                MessageBox.Show("データが不正です。GcSpreadGrid_Itiran_List_SelectionChanged")
                Me._bln定義切替 = True
                Return False
            End If
            ' The "更新" write-back goes into the definition being left, compared against the
            ' baseline text in _str一覧定義_Old.
            mViewModel_Hosyu_kisoItiran.一覧定義更新("更新", TextBox_一覧定義名.Text, ComboBox_分類１.Text, ComboBox_分類２.Text, ComboBox_分類３.Text, ComboBox_検索方法.Text, _lst一覧定義リスト(int定義index), Me._str一覧定義_Old, _lst一覧定義リスト)
            ' A blank name in the target row shows an empty new record. The baseline is not
            ' changed in that case.
            If String.IsNullOrWhiteSpace(GcSpreadGrid_Itiran_List(intActiveRow, "一覧定義名").Value) Then
                Disp(rec定義一覧リスト)
                Me._bln定義切替 = True
                Return True
            End If
            str一覧定義名 = GcSpreadGrid_Itiran_List(intActiveRow, "一覧定義名").Value
            int定義index = mViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, str一覧定義名)
            If Not int定義index = -1 Then
                rec定義一覧リスト = _lst一覧定義リスト(int定義index)
            End If
            ' The target's serialized text becomes the new baseline, so later handlers find it by
            ' name.
            Me._str一覧定義_Old = mViewModel_Hosyu_kisoItiran.一覧定義ListTo文字列(rec定義一覧リスト)
            If String.IsNullOrWhiteSpace(rec定義一覧リスト.一覧定義表題) And String.IsNullOrWhiteSpace(rec定義一覧リスト.一覧定義履歴) And String.IsNullOrWhiteSpace(rec定義一覧リスト.一覧定義詳細) Then
                Me._str一覧定義_Old = mViewModel_Hosyu_kisoItiran.一覧定義ListTo文字列(rec定義一覧リスト)
            End If
            Me._str一覧定義名 = str一覧定義名
            Disp(rec定義一覧リスト)
            Me._bln定義切替 = True
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("一覧定義の更新に、失敗しました。")
            Me._bln定義切替 = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the header controls from the record's 表題 part, then binds the key and history grids to
    ''' the list entry whose name equals the record's. When several entries share the name, the last
    ''' one wins. When none match, the grids bind to a new empty record. The entry used takes the
    ''' record's 更新 flag.
    ''' </summary>
    Private Sub Disp(rec定義一覧リスト As Row_一覧定義リスト)
        Try
            ' recRow_一覧定義表題 starts as a new object, so the header is filled unless a caller has
            ' set that property to Nothing.
            If Not recRow_一覧定義表題 Is Nothing Then


                TextBox_一覧定義名.Text = rec定義一覧リスト.rec一覧定義表題.一覧定義名
                ComboBox_分類１.Text = rec定義一覧リスト.rec一覧定義表題.分類１
                ComboBox_分類２.Text = rec定義一覧リスト.rec一覧定義表題.分類２
                ComboBox_分類３.Text = rec定義一覧リスト.rec一覧定義表題.分類３
                ComboBox_検索方法.Text = rec定義一覧リスト.rec一覧定義表題.検索方法
            End If
            Dim rec一覧定義 As New Row_一覧定義リスト
            For Each item In Me._lst一覧定義リスト
                If rec定義一覧リスト.一覧定義名 = item.一覧定義名 Then
                    rec一覧定義 = item
                    rec一覧定義.更新 = rec定義一覧リスト.更新
                End If
            Next
            Me.GcSpreadGrid_Itiran_Key.ItemsSource = Nothing
            Me.GcSpreadGrid_Itiran_Key.ItemsSource = rec一覧定義.lst一覧定義詳細

            Me.GcSpreadGrid_履歴.ItemsSource = Nothing
            Me.GcSpreadGrid_履歴.ItemsSource = rec一覧定義.lst一覧定義履歴

            ' Rebinding the list grid would otherwise start a definition switch. The guard is True
            ' again when this method returns, even if the caller had turned it off.
            Me._bln定義切替 = False
            Me.GcSpreadGrid_Itiran_List.ItemsSource = Nothing
            Me.GcSpreadGrid_Itiran_List.ItemsSource = Me._lst一覧定義リスト
            Me._bln定義切替 = True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub


    Private Sub GcSpreadGrid_Itiran_Kaiso_GotFocus(sender As Object, e As RoutedEventArgs)
        ' Shows the hierarchy text format while that grid has focus. The other grids clear the
        ' hint.
        Me.TextBox_説明.Text = "例(複数の階層を指定するときは｢|｣で区切ります。) 広島市:広島市|広島県;広島県:神奈川県;神奈川県:横浜市;横浜市"
    End Sub

    Private Sub GcSpreadGrid_Itiran_Key_GotFocus(sender As Object, e As RoutedEventArgs)
        Me.TextBox_説明.Text = ""
    End Sub

    Private Sub GcSpreadGrid_履歴_GotFocus(sender As Object, e As RoutedEventArgs)
        Me.TextBox_説明.Text = ""
    End Sub

    Private Sub ExDataGrid_検索結果_GotFocus(sender As Object, e As RoutedEventArgs)
        Me.TextBox_説明.Text = ""
    End Sub

    ''' <summary>
    ''' Writes the header edits into the current definition without switching. The current
    ''' definition is found by a trimmed name match against the baseline, and the handler does
    ''' nothing if that name is not in the list.
    ''' </summary>
    Private Sub Button_更新_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim rec定義一覧リスト As New Row_一覧定義リスト
            Dim str一覧定義名 As String = skData.PrmGet(skData.PrmGet(Me._str一覧定義_Old, "一覧定義表題", vbTab), "一覧定義名")
            Dim blf有り As Boolean = False

            For Each item1 In _lst一覧定義リスト
                If str一覧定義名.Trim = item1.一覧定義名.Trim Then
                    rec定義一覧リスト = item1
                    blf有り = True
                    Exit For
                End If
            Next
            If Not blf有り Then
                MessageBox.Show("指定された一覧定義名が有りません。")
                Exit Sub
            End If

            If String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) Then
                MessageBox.Show("一覧定義名を空白にすることはできません。")
                Return
            ElseIf Not String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) AndAlso (TextBox_一覧定義名.Text.Trim.Contains(" ") Or TextBox_一覧定義名.Text.Trim.Contains("　")) Then
                MessageBox.Show("一覧定義名に　全角及び半角のスペースを含めることはできません。")
                Return
            End If
            Dim mViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran

            Dim Result As String = "更新"
            mViewModel_Hosyu_kisoItiran.一覧更新(Result, Me._str一覧定義_Old, TextBox_一覧定義名.Text, ComboBox_分類１.Text, ComboBox_分類２.Text, ComboBox_分類３.Text, ComboBox_検索方法.Text, rec定義一覧リスト)

            ' The message and redisplay only happen while Result still reads "更新" after the call.
            ' Any other value ends the handler.
            If Result = "更新" Then
                MessageBox.Show("更新しました。")
            Else
                Exit Sub
            End If

            Disp(rec定義一覧リスト)

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a definition named from the text box as a copy of the current one. A name already
    ''' used by a non-deleted entry is refused. A blank 更新 is normalised to "" first so that Trim
    ''' cannot fail.
    ''' </summary>
    Private Sub Button_追加_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim mViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            Dim int初期行 As Integer = 0
            For Each item In _lst一覧定義リスト
                If IsNothing(item.更新) Then
                    item.更新 = ""
                End If
                If item.一覧定義名.Trim = TextBox_一覧定義名.Text.Trim AndAlso Not item.更新.Trim = "削" Then
                    MessageBox.Show("既にこの一覧定義名は使用されれています。画面上部の一覧定義名を変更してください。")
                    Exit Sub
                End If
            Next

            If String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) Then
                MessageBox.Show("一覧定義名を空白にすることはできません。")
                Return
            ElseIf Not String.IsNullOrWhiteSpace(TextBox_一覧定義名.Text) AndAlso (TextBox_一覧定義名.Text.Trim.Contains(" ") Or TextBox_一覧定義名.Text.Trim.Contains("　")) Then
                MessageBox.Show("一覧定義名に　全角及び半角のスペースを含めることはできません。")
                Return
            End If

            Dim rec定義一覧リスト As Row_一覧定義リスト
            ' Finds the slot to use. It is the first entry with this name flagged 削, otherwise the
            ' count. For [A, B(削), C] and the name B, the index is 1 and that slot is reused. For
            ' the name D, the index is 3, which equals the count, so a new entry is appended.
            For Each item In _lst一覧定義リスト
                If item.一覧定義名.Trim = TextBox_一覧定義名.Text.Trim Then
                    If Not IsNothing(item.更新) AndAlso item.更新.Trim = "削" Then
                        Exit For
                    End If

                End If
                int初期行 += 1
            Next

            Dim str更新結果 As String
            rec定義一覧リスト = New Row_一覧定義リスト

            Dim int既存定義index As Integer = mViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, skData.PrmGet(skData.PrmGet(Me._str一覧定義_Old, "一覧定義表題", vbTab), "一覧定義名"))

            str更新結果 = mViewModel_Hosyu_kisoItiran.一覧定義ListTo文字列(_lst一覧定義リスト(int既存定義index))

            ' Serializing the current definition and parsing it back gives an independent copy,
            ' which carries over its detail and history rows.
            rec定義一覧リスト = mViewModel_Hosyu_kisoItiran.一覧定義文字列ToList(str更新結果)


            If int初期行 = _lst一覧定義リスト.Count Then
                mViewModel_Hosyu_kisoItiran.一覧定義更新実行(TextBox_一覧定義名.Text, ComboBox_分類１.Text, ComboBox_分類２.Text, ComboBox_分類３.Text, ComboBox_検索方法.Text, rec定義一覧リスト)
                rec定義一覧リスト.更新 = "追"
                ' Appended entries are flagged 追. A reused deleted slot is flagged 更 and gets the
                ' header values, but not this copy.
                _lst一覧定義リスト.Add(rec定義一覧リスト)
            Else
                mViewModel_Hosyu_kisoItiran.一覧定義更新実行(TextBox_一覧定義名.Text, ComboBox_分類１.Text, ComboBox_分類２.Text, ComboBox_分類３.Text, ComboBox_検索方法.Text, _lst一覧定義リスト(int初期行))
                _lst一覧定義リスト(int初期行).更新 = "更"
            End If

            rec定義一覧リスト = _lst一覧定義リスト(int初期行)
            ' When the new entry took another slot, the current definition is rebuilt from its
            ' baseline text, because the header now in the text box belongs to the new entry. The
            ' screen keeps showing the original definition, and the list scrolls to the new row.
            If Not int初期行 = int既存定義index Then
                _lst一覧定義リスト(int既存定義index) = mViewModel_Hosyu_kisoItiran.一覧定義文字列ToList(Me._str一覧定義_Old)
            End If
            Disp(_lst一覧定義リスト(int既存定義index))
            Me.GcSpreadGrid_Itiran_List.ShowRow(int初期行, VerticalPosition.Nearest)
            MessageBox.Show("最終行に追加しました。")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    ''' <summary>
    ''' Only flags the first entry whose name exactly equals the untrimmed text box value with 削 and
    ''' makes it the baseline. Removal is left to the bulk update run from OK. If no name matches,
    ''' int行 ends equal to the count and an empty record is shown.
    ''' </summary>
    Private Sub Button_削除_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim rec定義一覧リスト As New Row_一覧定義リスト
            Dim mViewModel_Hosyu_kisoItiran As New ViewModel_Hosyu_kisoItiran
            Dim int行 As Integer = 0

            For int行 = 0 To _lst一覧定義リスト.Count - 1
                If TextBox_一覧定義名.Text = _lst一覧定義リスト(int行).一覧定義名 Then
                    _lst一覧定義リスト(int行).更新 = "削"
                    Me._str一覧定義_Old = mViewModel_Hosyu_kisoItiran.一覧定義ListTo文字列(_lst一覧定義リスト(int行))
                    rec定義一覧リスト = _lst一覧定義リスト(int行)
                    Exit For
                End If
            Next

            Disp(rec定義一覧リスト)
            Me.GcSpreadGrid_Itiran_List.ShowRow(int行, VerticalPosition.Nearest)
            MessageBox.Show("削除フラグを付けましたが、まだ削除されていません。" & vbCrLf & "終了時に削除されます。")

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub

    Private Sub Button_検索結果保存_Click(sender As Object, e As RoutedEventArgs)
        検索結果保存("")

    End Sub

    ''' <summary>
    ''' For each definition, saves search results over all hierarchy rows into files named by the
    ''' version text. It reports progress through ProgressBaer_changed, and Esc can stop it between
    ''' definitions. When a run is aborted, the completion message is not shown.
    ''' </summary>
    Private Sub 検索結果保存(strMode As String)

        Try

            Dim pathSave As String

            pathSave = ""
            If String.IsNullOrWhiteSpace(TextBox_ファイル名.Text) Then
                MessageBox.Show("ファイル名(バージョン)を指定してください。")
                Exit Sub
            End If
            pathSave = TextBox_ファイル名.Text
            Dim skFile As New SkClasses.Common.SkFile.SkFile
            Dim MyViewModel_Hosyu_kisoItiran = New ViewModel_Hosyu_kisoItiran
            Dim int項目 As Integer = 0
            ' The total is definitions × hierarchy rows, and the placeholder row counts. Skipped
            ' definitions still advance the counter. With 4 definitions and 3 rows, the total is
            ' 12 and finishing the second definition shows 6/12 and 50%. Because "/" divides as
            ' Double, 1/3×100 = 33.3 is stored as 33.
            Dim int項目全部 As Integer = _lst一覧定義リスト.Count * _lst_発注者階層.Count
            ' Removing the handler before adding it keeps exactly one subscription, however many
            ' times this method runs.
            RemoveHandler ProgressBaer_changed, AddressOf Progress_Change
            AddHandler ProgressBaer_changed, AddressOf Progress_Change
            Dim int件数 As Integer = 0
            _intEsc = 1

            For Each item In _lst一覧定義リスト
                int項目 += 1 * _lst_発注者階層.Count
                If strMode = "更新" AndAlso String.IsNullOrWhiteSpace(item.更新) Then
                Else
                    MyViewModel_Hosyu_kisoItiran.検索結果保存_実行(_lst検索対象, item.一覧定義詳細, _lst_発注者階層, pathSave, item.更新, item.一覧定義名, item.検索方法, _dic設定, int件数, _dic階層All)
                    Dim int進行 As Integer = int項目 / int項目全部 * 100
                    RaiseEvent ProgressBaer_changed(int進行, int項目 & "/" & int項目全部 & " " & int進行 & "%　" & item.一覧定義名)
                    ' Progress_Change pumps the dispatcher, which is what lets the Esc prompt run
                    ' during this loop. After an abort, _intEsc stays at 2, and the Esc prompt
                    ' stays off until the next save.
                    If _intEsc = 2 Then
                        Exit Sub
                    End If
                End If

            Next
            MessageBox.Show("検索結果の保存が終わりました。件数=" & int件数 & "　（定義×発注者）")

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("Button_検索結果保存_Click　に失敗しました")
        End Try
    End Sub

    Private Sub Button_検索結果チェック_Click(sender As Object, e As RoutedEventArgs)
        ' Opens the check window modally with the same settings dictionary and disposes it after
        ' it closes.
        Dim win As New View_Hosyu_kisoItiran_check()
        win.dic設定 = _dic設定
        win.ShowDialog()
        win.Dispose()
    End Sub

    Private Sub H2_Insatu_PreviewKeyDown1(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        ' PreviewKeyDown tunnels down from the window, so Esc is seen whichever control has focus.
        ' The prompt appears even when no save is running, but only 検索結果保存 acts on the value 2.
        If e.Key = Key.Escape And _intEsc = 1 Then
            If MessageBox.Show("ESCキーが押されました。処理を中断しますか", "処理の中止", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                _intEsc = 2
            End If
        End If


    End Sub

    ''' <summary>
    ''' Skips the redraw when both the value and the text are unchanged. Otherwise it updates the
    ''' bar and the text and pumps the dispatcher so that they paint inside the save loop. Errors
    ''' are logged and rethrown to the save loop's catch.
    ''' </summary>
    Private Sub Progress_Change(valuePercent As Integer, ValueText As String)

        Try
            If ProgressBar1.Value = valuePercent AndAlso _ProgressBarValueText = ValueText Then

            Else

                _ProgressBarValueText = ValueText
                Dim SK_StringMath1 As New SkClasses.Common.SkStringMath.SkStringMath
                ProgressBar1.Value = valuePercent
                ProgressBar1.UpdateLayout()

                TextBlock_ProgressText.Text = ValueText
                TextBlock_ProgressText.UpdateLayout()
                DoEvents()
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Runs a nested dispatcher frame until a callback queued at Background priority clears
    ''' Continue. Input, layout and render work all run at higher priority, so pending redraws and
    ''' key presses such as Esc are processed first.
    ''' </summary>
    Private Sub DoEvents()
        Dim frame As New System.Windows.Threading.DispatcherFrame()
        Dim cbDelegate As New System.Windows.Threading.DispatcherOperationCallback(Function(obj)
                                                                                       DirectCast(obj, System.Windows.Threading.DispatcherFrame).Continue = False
                                                                                       Return Nothing
                                                                                   End Function)
        Dim oper As System.Windows.Threading.DispatcherOperation = System.Windows.Threading.Dispatcher.CurrentDispatcher.
            BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, cbDelegate, frame)
        System.Windows.Threading.Dispatcher.PushFrame(frame)
    End Sub
    Private Sub Button_Config_Click(sender As Object, e As RoutedEventArgs)
        Dim myViewModel_Hosyu_kisoItiran = New H2_ViewModelClass
        Dim strPath As String = myViewModel_Hosyu_kisoItiran.GetAppPath
        ' The text explains the two path settings before the settings file that Button_OK_Click
        ' writes is opened in Notepad.
        MessageBox.Show("検索結果パス:一覧定義×階層定義によって作成された検索結果を書き出すフォルダーを指定します。終了時に、更新した定義があったとき、更新後の定義による結果を書き出すかどうか確認メッセージを表示します。" & vbCrLf & "一覧定義パス:一覧定義に関するパラメータを保存します。発注者階層のデータもこのフォルダーに保存されます。保存ファイル名は「検索結果_(定義バージョンの値).txt」となります。")
        Process.Start("Notepad", strPath & "\施工P保守_Config.txt")

    End Sub

    ''' <summary>
    ''' Imports the chosen .itg files. Each file is parsed into a definition, which replaces an
    ''' existing entry with the same name or is appended. The list is then reloaded, which rebinds
    ''' it and shows the first definition. Errors appear in a message box instead of the logs.
    ''' </summary>
    Private Sub Button_一覧定義読込_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim SKFile As New SkClasses.Common.SkFile.SkFile
            Dim myViewModel_Hosyu_kisoItiran = New H2_ViewModelClass

            Dim strPath As String = dic設定("一覧定義パス")
            Dim strFiles As String() = myViewModel_Hosyu_kisoItiran.File選択(strPath, "itg", True)

            Dim myViewModel As New ViewModel_Hosyu_kisoItiran
            Dim strData = ""
            Dim str重複確認 As String = ""
            For Each strFile In strFiles

                If Not String.IsNullOrWhiteSpace(strFile) Then
                    SKFile.Textfile_Input(strFile, strData)
                    ' The header section is found here with vbCrLf as the separator. Text held in
                    ' memory uses vbTab.
                    Dim str一覧定義名 As String = skData.PrmGet(strData, "一覧定義表題", vbCrLf)
                    Dim rec一覧定義 As Row_一覧定義リスト = myViewModel.一覧定義文字列ToList(strData)
                    Dim lst一覧定義name = _lst一覧定義リスト.ToList
                    Dim int一覧定義 As Integer = myViewModel.一覧定義リスト_index(_lst一覧定義リスト, skData.PrmGet(str一覧定義名, "一覧定義名"))
                    If int一覧定義 > -1 Then
                        ' After the first confirmed replacement, the user decides whether to keep
                        ' asking. Choosing しない replaces later duplicates silently. Answering No to
                        ' a replacement skips that file and leaves the choice unset, so the
                        ' question comes up again.
                        If str重複確認 = "" OrElse str重複確認 = "する" Then
                            If MessageBox.Show("一覧定義は存在しています。置き換えますか？", "", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                                Continue For
                            ElseIf str重複確認 = "" Then
                                If MessageBox.Show("今後も重複のチェックをしますか？", "定義の重複確認", MessageBoxButton.YesNo) = MessageBoxResult.No Then
                                    str重複確認 = "しない"
                                Else
                                    str重複確認 = "する"
                                End If
                            End If
                        End If
                        _lst一覧定義リスト(int一覧定義) = rec一覧定義
                    Else
                        _lst一覧定義リスト.Add(rec一覧定義)

                    End If
                End If
            Next
            一覧定義リストの読込()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exports every row of every selected range to 一覧定義パス\name.itg. It first flushes the current
    ''' edits through GcSpreadGridItiranListSelectionChanged for the active row, which also displays
    ''' that row. A selection starting at row 2 with RowCount 3 exports rows 2, 3 and 4. There is no
    ''' catch, so errors propagate to the caller.
    ''' </summary>
    Private Sub Button_一覧定義書出_Click(sender As Object, e As RoutedEventArgs)
        Dim myViewModel_Hosyu_kisoItiran = New ViewModel_Hosyu_kisoItiran
        If Not IsNothing(GcSpreadGrid_Itiran_List.ActiveRow) Then
            GcSpreadGridItiranListSelectionChanged(GcSpreadGrid_Itiran_List.ActiveRowIndex)
        Else
            MessageBox.Show("書出を中止します。")
            Exit Sub
        End If
        Dim SKFile As New SkClasses.Common.SkFile.SkFile

        Dim pathSave As String = dic設定("一覧定義パス")
        If Not pathSave.Substring(pathSave.Length - 1, 1) = "\" Then
            pathSave += "\"
        End If
        For Each selectedRange In GcSpreadGrid_Itiran_List.SelectedRanges
            For int行 = selectedRange.Row To selectedRange.Row + selectedRange.RowCount - 1
                Dim str定義名 As String = GcSpreadGrid_Itiran_List(int行, "一覧定義名").Value
                Dim strFilename = pathSave & str定義名 & ".itg"
                Dim int一覧定義 As Integer = myViewModel_Hosyu_kisoItiran.一覧定義リスト_index(_lst一覧定義リスト, str定義名)

                If int一覧定義 > -1 Then

                    ' An existing file is overwritten unless the user answers No.
                    If Not IO.File.Exists(strFilename) OrElse MessageBox.Show("既にファイルが存在します。上書きしますか？ →" & strFilename, "", MessageBoxButton.YesNo) <> MessageBoxResult.No Then
                        Dim rec一覧定義 As Row_一覧定義リスト = _lst一覧定義リスト(int一覧定義)
                        Dim strData As String = myViewModel_Hosyu_kisoItiran.一覧定義_Lstto文字列(rec一覧定義)
                        SKFile.Textfile_Output(strFilename, strData)
                    End If
                End If

            Next
        Next


    End Sub


#Region "IDisposable Support"
    ''' <summary>
    ''' Dispose releases nothing held by this window. It only sets this flag, which
    ''' Button_検索結果チェック_Click relies on when it disposes the check window after use.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
