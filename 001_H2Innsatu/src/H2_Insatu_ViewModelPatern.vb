' Builds and refreshes two spread grids on the print screen: the list of report patterns and the
' list of templates inside the selected pattern. It also keeps a nested dictionary in step with
' edits in those grids. That dictionary maps each pattern ID to its pattern-level string fields
' plus one sub-dictionary per template, and every loop here tells templates apart from pattern
' fields by the value's type. The Set methods define columns and bind them by name. The Disp
' methods turn dictionary entries into row objects, bind them as ItemsSource and then colour and
' lock each row. The Update methods copy edited grid rows back into the dictionary. Copy, delete,
' paste and import/export of pattern files (zip archives holding Pattern.dat plus template files)
' go through H2_Insatu_ViewModel for template storage.
Imports H2Classes.Model.H2Classes_Enum
Imports System.IO
Imports Microsoft.Win32
Imports System.Text
Imports H2Classes.Model
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports H2Classes.Win
Imports H2.Select
Imports SkClasses.Common
Public Class H2_Insatu_ViewModelPatern
    ''' <summary>
    ''' Shared services are looked up once, when the instance is built, from
    ''' Application.Current.Properties; TryCast leaves a field Nothing when its key is missing or
    ''' holds another type.
    ''' </summary>
    Dim myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(System.Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
    Dim myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(System.Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
    Dim Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    ''' <summary>
    ''' Program_Mode 1 is the mode in which this class shows normally hidden columns such as
    ''' template IDs and in-house notes; every other value hides them.
    ''' </summary>
    Dim Global_Variable As Global_Variable = TryCast(System.Windows.Application.Current.Properties("variable"), Global_Variable)
    Dim Global_CultureInfo As System.Globalization.CultureInfo = TryCast(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)

    Dim _dsSys As DataSet_Sys = TryCast(System.Windows.Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = TryCast(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Dim _dsHyoujyun As DataSet_Hyoujyun = TryCast(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Dim _dsUser As DataSet_User = TryCast(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    ''' <summary>
    ''' CreateComboboxCell uses this dataset's T400 table as a cache; because the dataset comes from
    ''' application properties, a fill here is seen by other users of the same object.
    ''' </summary>
    Dim _dsSonota As DataSet_Sonota = TryCast(System.Windows.Application.Current.Properties("dataset_sonota"), DataSet_Sonota)

    ''' <summary>
    ''' Governs duplicate IDs in ReadPatternFile. ShowMessage asks before overwriting and
    ''' StrictOverWrite overwrites silently; ReadPatternFile itself may switch this to
    ''' StrictOverWrite, and the change persists on the instance for later calls.
    ''' </summary>
    Private _ReadPatternFileMode As PatternFileMode = PatternFileMode.ShowMessage
    Public Enum PatternFileExtension
        CPT = 0
        CTT = 1
    End Enum
    ''' <summary>
    ''' ShowMessage means interactive with dialogs; StrictOverWrite means proceed without asking;
    ''' any other value makes the file methods raise an ApplicationException.
    ''' </summary>
    Public Enum PatternFileMode
        ShowMessage
        StrictOverWrite
    End Enum
    Public Property ReadPatternFileMode As PatternFileMode
        Get
            Return _ReadPatternFileMode
        End Get
        Set(value As PatternFileMode)
            _ReadPatternFileMode = value
        End Set
    End Property

    ''' <summary>
    ''' ShowMessage makes SavePatternFile open a save dialog; StrictOverWrite builds the archive
    ''' name from ID and name without asking.
    ''' </summary>
    Private _SavePatternFileMode As PatternFileMode = PatternFileMode.ShowMessage
    Public Property SavePatternFileMode As PatternFileMode
        Get
            Return _SavePatternFileMode
        End Get
        Set(value As PatternFileMode)
            _SavePatternFileMode = value
        End Set
    End Property

    ''' <summary>
    ''' 定義ＳＳに内容をセット
    ''' </summary>
    Public Function gcSSTeigiSentaku_Set(ByRef GcSSTeigi As GcSpreadGrid, ByVal strパターンID As String, ByRef dic帳票 As Dictionary(Of String, Object), ByVal TabControl1 As System.Windows.Controls.TabControl, strPpath As String, lstTemplateProperty As List(Of TemplateProperty)) As Boolean

        ' Rebuilds the template grid from scratch for one pattern: fifteen fixed columns, then one
        ' row for each template sub-dictionary of dic帳票(strパターンID), each filled by
        ' gcSSTeigiSentaku_Set_sub. Any exception, such as a missing pattern key, is logged and
        ' returns False.
        Try
            GcSSTeigi.CanCellOverflow = True '文字が長い場合にスピル表示を許可する
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dic As New SkClasses.Common.Dictionary
            ' Reset drops the previous columns, rows and cell types, so the settings below start
            ' from an empty grid.
            GcSSTeigi.Reset()
            GcSSTeigi.ColumnCount = 15
            GcSSTeigi.ColumnHeader.IsVisible = True
            GcSSTeigi.RowHeader.IsVisible = False
            ' The ID column gets width 0 outside Program_Mode 1; the loop below then turns off
            ' resizing for zero-width columns, so users cannot drag the column open.
            Dim intWidth1 As Integer = 0
            If Global_Variable.Program_Mode = 1 Then
                intWidth1 = 100
            Else
                intWidth1 = 0
            End If
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(0), "テンプレートID", "帳票定義ID", "text", intWidth1, Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(1), "テンプレート名", "帳票定義名", "text", "300", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(2), "帳票種類", "帳票種類", "text", "150", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(3), "出力", "出力", "text", "30", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(4), "直工積上レベル", "直工積上レベル", "text", "100", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(5), "経費積上レベル", "経費積上レベル", "text", "100", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(6), "内訳", "内訳", "text", "30", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(7), "標単", "標単", "text", "30", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(8), "特単", "特単", "text", "30", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(9), "機械", "機械", "text", "30", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(10), "開始ページ", "開始ページ", "text", "75", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(11), "その他", "その他", "text", "50", Split(""))
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(12), "詳細設定", "詳細設定", "text", "70", Split(""))
            ' Blue header text marks the two columns whose cells become buttons in
            ' gcSSTeigiSentaku_Set_sub.
            GcSSTeigi.ColumnHeader(0, "詳細設定").Foreground = New SolidColorBrush(Colors.Blue)
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(13), "経費明細", "経費明細", "text", "70", Split(""))
            GcSSTeigi.ColumnHeader(0, "経費明細").Foreground = New SolidColorBrush(Colors.Blue)
            objH2Model.gcss_TypeColumn(GcSSTeigi.Columns(14), "備考", "備考", "text", "300", Split(""))

            For ii As Integer = 0 To GcSSTeigi.ColumnCount - 1
                ' Membership is tested by wrapping the column name in brackets and searching the
                ' list string. "帳票種類" matches "[帳票種類]", but a partial name such as "帳票" does not.
                ' These four columns are display-only, so they lose focus and get a yellow
                ' background.
                If "[テンプレートID] [テンプレート名] [帳票種類] [備考]".Contains("[" & Trim(GcSSTeigi.Columns(ii).Name) & "]") Then
                    GcSSTeigi.Columns(ii).Focusable = False
                    GcSSTeigi.Columns(ii).Background = New SolidColorBrush(Colors.LightYellow)
                Else
                    GcSSTeigi.Columns(ii).Focusable = True
                    GcSSTeigi.Columns(ii).Background = New SolidColorBrush(Colors.White)
                End If
                If GcSSTeigi.Columns(ii).Width = 0 Then
                    GcSSTeigi.Columns(ii).CanUserResize = False
                End If
            Next
            Dim recH2_Insatu As New H2_InsatuDataSet
            Dim dicCopy As New Dictionary(Of String, Object)
            ' String-valued entries of the copied pattern (pattern-level fields) and Nothing
            ' values are skipped below; every other value is treated as a template sub-dictionary.
            dic.dicCopy(dicCopy, dic帳票(strパターンID))
            Dim row As Integer = 0

            Dim objComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            For Each element As KeyValuePair(Of String, Object) In dicCopy
                If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                ' RowCount grows by one per template, so the row index always equals the number of
                ' templates placed so far.
                GcSSTeigi.RowCount = row + 1
                Dim recDic As New Dictionary(Of String, Object)
                recDic = CType(element.Value, Dictionary(Of String, Object))
                ' lstTemplateProperty is indexed by the same counter. It must therefore hold at
                ' least one entry per template, in dictionary order; a shorter list throws and the
                ' method returns False.
                gcSSTeigiSentaku_Set_sub(row, lstTemplateProperty(row), GcSSTeigi, recDic)
                row = row + 1
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function gcSSTeigiSentaku_Set_sub(ByVal intGyo As Integer, recTemplateProperty1 As TemplateProperty, ByRef GcSSTeigi As GcSpreadGrid, ByRef dic帳票定義 As Dictionary(Of String, Object)) As Boolean
        ' Fills one row of the template grid from a single template dictionary. It chooses cell
        ' types by report kind: combo boxes for levels, check boxes for table targets, and buttons
        ' for detail dialogs. It also rewrites 帳票種類 and 出力 in the dictionary it was given.
        Try
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dic As New SkClasses.Common.Dictionary
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            ' Outside Program_Mode 1, templates whose ID contains "標準_経費_" get height 0 and
            ' disappear from view. Other rows copy row 0's height when that row is visible.
            If Global_Variable.Program_Mode <> 1 AndAlso dic帳票定義("テンプレートID").contains("標準_経費_") = True Then
                GcSSTeigi.Rows(intGyo).Height = 0
            Else
                If GcSSTeigi.Rows(0).Height > 0 Then GcSSTeigi.Rows(intGyo).Height = GcSSTeigi.Rows(0).Height
            End If
            GcSSTeigi(intGyo, 0).Text = dic帳票定義("テンプレートID")
            If dic帳票定義.ContainsKey("テンプレート名") = True Then
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, 1), "テンプレート名=" & dic帳票定義("テンプレート名") & "[:]Text")
            Else
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, 1), "テンプレート名=" & dic.ValueGet(dic帳票定義, "テンプレート名", "") & "[:]Text")
            End If
            Dim kk As Integer = 0
            ' 帳票種類 may arrive as an enum name. The loop replaces it with its position in GetNames
            ' order, so a stored "一覧表形式" becomes that name's index, and the number is written back
            ' into the dictionary.
            For Each i As String In [Enum].GetNames(GetType(H2Classes_Enum.PrintType))
                If dic帳票定義("帳票種類") = i Then
                    dic帳票定義("帳票種類") = kk
                    Exit For
                End If
                kk += 1
            Next i
            ' Anything still non-numeric after the loop, such as an unknown name or an empty
            ' value, falls back to 表紙形式, so the lookup below always gets a number.
            If IsNumeric(dic帳票定義("帳票種類")) = False Then dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.表紙形式
            ' The kind number indexes this fixed four-name list (0 to 3); a stored number outside
            ' that range throws, and the method returns False.
            GcSSTeigi(intGyo, 2).Value = Split("表紙形式,工種別内訳形式,内訳表_単価表形式,一覧表形式", ",")(dic帳票定義("帳票種類"))
            GcSSTeigi(intGyo, 2).Focusable = False
            ' 出力 is read with an empty default and written straight back, so the entry is set in
            ' the dictionary before the check box shows it.
            Dim fg1 As String = dic.ValueGet(dic帳票定義, "出力", "")
            GcSSTeigi(intGyo, 3).CellType = New GrapeCity.Windows.SpreadGrid.CheckBoxCellType
            dic.ValueSet(dic帳票定義, "出力", fg1)
            GcSSTeigi(intGyo, 3).Value = dic.ValueGet(dic帳票定義, "出力", "")

            Dim strParam1 As String = dic帳票定義("定義情報")
            ' Only 工種別内訳形式 rows get level combo boxes. Their choices are levels 0 to 6 and 100,
            ' each also offered with "_のみ" and "_内訳表" suffixes. The spec string handed to
            ' gcss_TypeCell has the form name=value[:]celltype[:]choices; here the value comes
            ' from the 出力レベル parameter of 定義情報, and the cell Value is then set from the 積上レベル
            ' parameter.
            If dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.工種別内訳形式 Then
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, 4), "直工積上レベル=" & sd.PrmGet(dic帳票定義("定義情報"), "直工出力レベル") & "[:]ComboBox[:]0,1,2,3,4,5,6,100,1_のみ,2_のみ,3_のみ,4_のみ,5_のみ,6_のみ,1_内訳表,2_内訳表,3_内訳表,4_内訳表,5_内訳表,6_内訳表,100_内訳表")
                GcSSTeigi(intGyo, 4).Value = sd.PrmGet(strParam1, "直工積上レベル")
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, 5), "経費積上レベル=" & sd.PrmGet(dic帳票定義("定義情報"), "経費出力レベル") & "[:]ComboBox[:]0,1,2,3,4,5,6,100,1_のみ,2_のみ,3_のみ,4_のみ,5_のみ,6_のみ,1_内訳表,2_内訳表,3_内訳表,4_内訳表,5_内訳表,6_内訳表,100_内訳表")
                GcSSTeigi(intGyo, 5).Value = sd.PrmGet(strParam1, "経費積上レベル")
            Else
                ' Other kinds have no levels, so both cells are emptied, set back to plain text
                ' and made unfocusable.
                GcSSTeigi(intGyo, 4).CellType = New GrapeCity.Windows.SpreadGrid.TextCellType
                GcSSTeigi(intGyo, 4).Value = ""
                GcSSTeigi(intGyo, 4).Focusable = False
                GcSSTeigi(intGyo, 5).CellType = New GrapeCity.Windows.SpreadGrid.TextCellType
                GcSSTeigi(intGyo, 5).Value = ""
                GcSSTeigi(intGyo, 5).Focusable = False
            End If

            ' Columns 6 to 9 map in order to these four table names. For 内訳表_単価表形式 each one
            ' becomes a check box, ticked when 対象表 contains that name: 対象表 "内訳表,特別単価表" ticks
            ' columns 6 and 8 only.
            Dim strKubunName() As String = Split("内訳表,標準単価表,特別単価表,機械運転単価表", ",")
            Dim strSS_taisyou As String = dic帳票定義("対象表")
            For ii As Integer = 0 To strKubunName.Count - 1
                Dim colmun_i As Integer = 6 + ii
                If dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.内訳表_単価表形式 Then
                    Dim tt1 As String = strKubunName(ii)
                    If strSS_taisyou IsNot Nothing AndAlso strSS_taisyou.Contains(tt1) Then
                        objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, colmun_i), tt1 & "=true[:]CheckBox")
                    Else
                        objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, colmun_i), tt1 & "=false[:]CheckBox")
                    End If
                Else
                    ' For every other kind these four cells are turned back into plain unfocusable
                    ' text, so nothing can be ticked.
                    GcSSTeigi.Cells(intGyo, colmun_i).Focusable = False
                    GcSSTeigi(intGyo, colmun_i).CellType = New TextCellType
                End If
            Next
            ' Start page is parsed out of the 定義情報 parameter string; cells here are addressed by
            ' column name, which works because gcSSTeigiSentaku_Set named them.
            objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "開始ページ"), "開始ページ=" & sd.PrmGet(dic帳票定義("定義情報"), "開始ページ") & "[:]Text")
            objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "詳細設定"), "詳細設定=" & "[:]Button")
            ' The button set depends on the kind. 工種別内訳形式 gets both 経費明細 and その他. 内訳表_単価表形式 and
            ' 一覧表形式 get その他 only. 表紙形式 gets neither, and its cells stay as plain text.
            If dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.工種別内訳形式 Then
                GcSSTeigi(intGyo, 11).Focusable = True
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "経費明細"), "経費明細" & "=" & "[:]Button")
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "その他"), "その他" & "=" & "[:]Button")
            ElseIf dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.内訳表_単価表形式 Then
                GcSSTeigi(intGyo, "経費明細").Focusable = False
                GcSSTeigi(intGyo, "経費明細").CellType = New TextCellType
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "その他"), "その他" & "=" & "[:]Button")
            ElseIf dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.表紙形式 Then
                GcSSTeigi(intGyo, "経費明細").Focusable = False
                GcSSTeigi(intGyo, "経費明細").CellType = New TextCellType
                GcSSTeigi(intGyo, "その他").Focusable = False
                GcSSTeigi(intGyo, "その他").CellType = New TextCellType
            ElseIf dic帳票定義("帳票種類") = H2Classes_Enum.PrintType.一覧表形式 Then
                GcSSTeigi(intGyo, "経費明細").Focusable = False
                GcSSTeigi(intGyo, "経費明細").CellType = New TextCellType
                objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "その他"), "その他" & "=" & "[:]Button")
            Else
                ' Reached only for a numeric kind that matches none of the four PrintType cases;
                ' the row is still finished and True returned.
                MessageBox.Show("帳票種類が不正です")
            End If
            objH2Model.gcss_TypeCell(GcSSTeigi(intGyo, "備考"), "備考=" & dic帳票定義("備考") & "[:]Text")

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' パターン一覧のセル編集モードが終了後の再フォマット
    ''' </summary>
    Public Sub gcssPatern_Disp(dic帳票_ｺｰﾄﾞ付替 As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid, CheckBox_Hyoji As CheckBox, CheckBox_Syanai As CheckBox)
        ' Re-applies visibility, colour and locking to every row through a new instance of this
        ' class, using the current check box states.
        Dim objInsatu As New H2_Insatu_ViewModelPatern()
        For ii As Integer = 0 To gcss.RowCount - 1
            objInsatu.gcssPaternitiran_Disp_Row(gcss, ii, CheckBox_Hyoji, CheckBox_Syanai)
        Next
    End Sub

    ''' <summary>
    ''' 一覧小項目一覧 スプレッドシート設定
    ''' </summary>
    Public Function gcSSPaternitiran_Set(ByVal strTeigimei As String, ByVal strTeigimeiHyoji As String, ByRef GcSS_Pattern As GcSpreadGrid) As Boolean
        ' Defines the fourteen columns of the pattern list and binds them by name to properties of
        ' the row objects built in gcssPaternitiran_Disp. strTeigimei forms the ID and name column
        ' keys: "パターン" gives "パターンID" and "パターン名", the names later lookups in this class use.
        Try
            Dim objUser As New H2_Insatu_ViewModel()

            '一覧
            With GcSS_Pattern
                .CanUserAddRows = True  '行追加を有効にする
                .CanCellOverflow = True  '文字が長い場合にスピル表示を許可する
                ' With the grid protected, the Locked flags that gcssPaternitiran_Disp_Row sets on
                ' rows and cells take effect.
                .Protected = True ' ロックを有効にする
                .ColumnCount = 14
                .ColumnHeader.IsVisible = True
                .RowHeader.IsVisible = True
            End With
            ' 表示順 starts at width 0; gcssPaternitiran_Disp_Row later sets it to 80 on each
            ' refresh.
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(0), "表示順", "表示順", "Numberカンマ無し", 0, Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(1), strTeigimei & "ID", strTeigimeiHyoji & "ID", "text", "150", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(2), strTeigimei & "名", strTeigimeiHyoji & "名", "text", "200", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(3), "表示", "表示", "CheckBox", "50", Split(""))
            ' ボタン1 opens pattern information. It gets no data field below, so it is not bound to
            ' the row objects.
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(4), "ボタン1", "パターン情報", "Button", "90", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(5), "分類1", "管理", "ComboBox", "100", Split("ユーザー,標準", ","))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(6), "分類2", "地域_発注者", "ComboBox", "130", Split("広島県,神奈川県,岡山", ","))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(7), "分類3", "目的", "ComboBox", "100", Split("提出用,確認用", ","))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(8), "備考", "備考", "text", "200", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(9), "社内備考", "社内備考", "text", "0", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(10), "更新日", "更新日", "date", "128", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(11), "作成日", "作成日", "date", "128", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(12), "バージョン日付", "バージョン日付", "date", "128", Split(""))
            objUser.gcss_TypeColumn(GcSS_Pattern.Columns(13), "動作モード", "動作モード", "ComboBox", "100", Split(",標準,高速", ","))

            ' Lists of code-reassignment patterns have no pattern-information button, so the
            ' column is turned to text and hidden.
            If Trim(strTeigimeiHyoji) = "コード付替パターン" Then
                GcSS_Pattern.Columns("ボタン1").CellType = New TextCellType
                GcSS_Pattern.Columns("ボタン1").Width = 0
            End If

            '********************
            '**** DataField 設定 ****
            '********************

            set_DataFieldToColumn(GcSS_Pattern, "表示順")
            ' Each call binds a column to the row-object property with exactly the column's name;
            ' a name with no matching column throws inside set_DataFieldToColumn and is logged
            ' there.
            set_DataFieldToColumn(GcSS_Pattern, strTeigimei & "ID")
            set_DataFieldToColumn(GcSS_Pattern, strTeigimei & "名")
            set_DataFieldToColumn(GcSS_Pattern, "表示")
            set_DataFieldToColumn(GcSS_Pattern, "分類1")
            set_DataFieldToColumn(GcSS_Pattern, "分類2")
            set_DataFieldToColumn(GcSS_Pattern, "分類3")
            set_DataFieldToColumn(GcSS_Pattern, "備考")
            set_DataFieldToColumn(GcSS_Pattern, "社内備考")
            set_DataFieldToColumn(GcSS_Pattern, "更新日")
            set_DataFieldToColumn(GcSS_Pattern, "作成日")
            set_DataFieldToColumn(GcSS_Pattern, "バージョン日付")
            set_DataFieldToColumn(GcSS_Pattern, "動作モード")

            ' The fixed choices given to columns 6 and 7 above are replaced by lists from the code
            ' master. The combos are editable, so values not in the list can also be typed.
            Dim objComboBoxCell2 As GrapeCity.Windows.SpreadGrid.ComboBoxCellType = CreateComboboxCell("印刷帳票_目的")
            Dim objComboBoxCell3 As GrapeCity.Windows.SpreadGrid.ComboBoxCellType = CreateComboboxCell("印刷帳票_地域_発注者")
            objComboBoxCell2.IsEditable = True
            objComboBoxCell2.DropDownWidth = 100
            objComboBoxCell3.IsEditable = True
            objComboBoxCell3.DropDownWidth = 150
            GcSS_Pattern.Columns(7).CellType = objComboBoxCell2
            GcSS_Pattern.Columns(6).CellType = objComboBoxCell3
            ' One multiline text type is shared by both note columns; AcceptsReturn lets Enter
            ' insert a line break instead of leaving the cell.
            Dim TextCell1 As New TextCellType
            TextCell1.Multiline = True
            TextCell1.AcceptsReturn = True
            GcSS_Pattern.Columns("備考").CellType = TextCell1
            GcSS_Pattern.Columns("社内備考").CellType = TextCell1
            If Global_Variable.Program_Mode = 1 Then
                GcSS_Pattern.Columns("社内備考").Width = 200
            Else
                GcSS_Pattern.Columns("社内備考").Width = 0
            End If
            ' Outside Program_Mode 1, columns hidden with width 0 cannot be resized, so they stay
            ' hidden.
            If Global_Variable.Program_Mode <> 1 Then
                For ii As Integer = 0 To GcSS_Pattern.ColumnCount - 1
                    If GcSS_Pattern.Columns(ii).Width = 0 Then
                        GcSS_Pattern.Columns(ii).CanUserResize = False
                    End If
                Next
            End If


            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 定義一覧を設定
    ''' </summary>
    Public Function gcSSTeigi_Set(ByRef GcSS_Teigi As GcSpreadGrid) As Boolean
        ' Defines the ten columns of the template list and binds them by name to the row objects
        ' that gcTeigi_Disp_sub builds.
        Try
            GcSS_Teigi.CanUserAddRows = True  '行追加を有効にする
            GcSS_Teigi.CanCellOverflow = True '文字が長い場合にスピル表示を許可する
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dic As New SkClasses.Common.Dictionary
            Dim objComboBoxCell1 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            objComboBoxCell1.ContentPath = "Index"
            objComboBoxCell1.SelectedValuePath = "Index"
            objComboBoxCell1.UseMultipleColumn = True
            objComboBoxCell1.AutoGenerateColumns = False
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(0), "テンプレートID", "帳票定義ID", "text", "100", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(1), "テンプレート名", "帳票定義名", "text", "250", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(2), "出力", "出力", "CheckBox", "50", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(3), "分類1", "管理", "ComboBox", "100", Split("ユーザー,標準", ","))
            Dim objComboBoxCellType As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
            Dim lstAtaiProperty As New List(Of AtaiProperty)
            Dim jj As Integer = 0
            ' Builds one combo item for each PrintType value from 0 through 一覧表形式, with Index set
            ' to the number as text and 値 to the enum name. GetName needs every value in that
            ' range to be defined.
            Do
                Dim strTmp1 As String = [Enum].GetName(GetType(H2Classes_Enum.PrintType), jj).ToString
                Dim recAtai As New AtaiProperty(CStr(jj), [Enum].GetName(GetType(H2Classes_Enum.PrintType), jj).ToString)
                lstAtaiProperty.Add(recAtai)
                jj = jj + 1
            Loop Until jj > H2Classes_Enum.PrintType.一覧表形式

            ' The combo shows 値 but stores Index, so the cell holds the numeric kind;
            ' gcTeigi_Disp_sub fills 帳票種類 only when the stored value is numeric.
            objComboBoxCellType.ItemsSource = lstAtaiProperty
            objComboBoxCellType.ContentPath = "値"
            objComboBoxCellType.SelectedValuePath = "Index"
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(4), "帳票種類", "帳票種類", "ComboBox", "150", Split(""))
            GcSS_Teigi.Columns(4).CellType = objComboBoxCellType
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(5), "分類2", "目的", "ComboBox", "100", Split("提出用,確認用,一覧", ","))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(6), "備考", "備考", "text", "100", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(7), "社内備考", "社内備考", "text", "100", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(8), "更新日", "更新日", "date", "128", Split(""))
            objH2Model.gcss_TypeColumn(GcSS_Teigi.Columns(9), "作成日", "作成日", "date", "128", Split(""))

            '********************
            '**** DataField 設定 ****
            '********************

            set_DataFieldToColumn(GcSS_Teigi, "テンプレートID")
            set_DataFieldToColumn(GcSS_Teigi, "テンプレート名")
            set_DataFieldToColumn(GcSS_Teigi, "出力")
            set_DataFieldToColumn(GcSS_Teigi, "帳票種類")
            set_DataFieldToColumn(GcSS_Teigi, "分類1")
            set_DataFieldToColumn(GcSS_Teigi, "分類2")
            set_DataFieldToColumn(GcSS_Teigi, "備考")
            set_DataFieldToColumn(GcSS_Teigi, "社内備考")
            set_DataFieldToColumn(GcSS_Teigi, "更新日")
            set_DataFieldToColumn(GcSS_Teigi, "作成日")

            ' The purpose column gets an editable list from the code master, replacing the fixed
            ' choices given to gcss_TypeColumn.
            Dim objComboBoxCell2 As GrapeCity.Windows.SpreadGrid.ComboBoxCellType = CreateComboboxCell("印刷帳票_目的")
            objComboBoxCell2.IsEditable = True
            objComboBoxCell2.DropDownWidth = 100

            GcSS_Teigi.Columns(5).CellType = objComboBoxCell2
            Dim TextCell1 As New TextCellType
            TextCell1.Multiline = True
            TextCell1.AcceptsReturn = True
            GcSS_Teigi.Columns("備考").CellType = TextCell1
            GcSS_Teigi.Columns("社内備考").CellType = TextCell1
            ' In other modes 社内備考 keeps its width of 100 here; gcTeigi_Disp_Row then sets it to
            ' 200 or 0 from the in-house check box.
            If Global_Variable.Program_Mode = 1 Then
                GcSS_Teigi.Columns("社内備考").Width = 200
            End If

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Function set_DataFieldToColumn(ByRef GcSpreadGrid1 As GcSpreadGrid, ByVal strColumn As String) As Boolean
        ' A PropertyDataField named after the column binds that column to the row property of the
        ' same name; a column missing from the grid throws, which is logged and returns False.
        Dim DataField1 As GrapeCity.Windows.SpreadGrid.DataField = New GrapeCity.Windows.SpreadGrid.PropertyDataField
        Try
            DirectCast(DataField1, PropertyDataField).Property = strColumn
            GcSpreadGrid1.Columns(strColumn).DataField = DataField1
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Function CreateComboboxCell(strA000Kubun As String) As GrapeCity.Windows.SpreadGrid.ComboBoxCellType
        ' Returns a combo cell type listing code-master texts for one category, each item with
        ' Index 0 and the text in 値. After a logged failure the function ends without a Return and
        ' yields Nothing.
        Dim dsCodeMei As List(Of DataSet_Sonota.T400Row) = New List(Of DataSet_Sonota.T400Row)
        Dim objCodeMeimasterComboboxCell As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType
        Dim objH2DataManager As New H2Classes.Model.DataManager_Sonota(Global_Variable.CS_Sonota)

        Dim lstAtaiProperty1 As New List(Of AtaiProperty)
        Try
            ' T400 is loaded only while the shared table is empty, so later calls reuse the rows
            ' already filled.
            If _dsSonota.T400.Count = 0 Then
                If objH2DataManager.T400_Fill(_dsSonota) = False Then
                    Throw New ApplicationException("T400_Fillに失敗しました。")
                End If
            End If
            ' Rows are first narrowed to categories matching "印刷帳票*"; the loop below then keeps
            ' only rows whose category equals strA000Kubun exactly.
            If objH2DataManager.GetList_T400_Like_A000(_dsSonota, dsCodeMei, "印刷帳票*") = False Then
                Throw New ApplicationException("GetList_T400_Like_A000に失敗しました。")
            End If
            For ii As Integer = 0 To dsCodeMei.Count - 1
                If dsCodeMei(ii).A000_名称_区分 = strA000Kubun Then
                    lstAtaiProperty1.Add(New AtaiProperty(0, dsCodeMei(ii).A010_リストデータ))
                End If
            Next
            objCodeMeimasterComboboxCell.ItemsSource = lstAtaiProperty1.ToList
            objCodeMeimasterComboboxCell.ContentPath = "値"
            Return objCodeMeimasterComboboxCell
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            myEventlog.WriteEntry(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, System.Diagnostics.EventLogEntryType.Warning)
        Finally
            dsCodeMei = Nothing
        End Try
    End Function

    Public Function gcssPaternitiran_Disp(dic As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid, CheckBox_Hyoji1 As CheckBox, CheckBox_Syanai1 As CheckBox) As Boolean
        ' Converts each pattern entry of dic into an ItiranPaternClaas row, binds the list to the
        ' pattern grid, then styles every row. Timing lines go to Trace.
        Try
            Dim dic1 As New SkClasses.Common.Dictionary
            Dim lstItiranPatern As New List(Of ItiranPaternClaas)

            Dim sw1 As DateTime = DateTime.Now
            Trace.WriteLine(sw1.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":gcssPaternitiran_Disp")
            For Each i As KeyValuePair(Of String, Object) In dic
                ' Only dictionary values are patterns; string entries and Nothing are skipped, so
                ' the grid order follows the dictionary's enumeration order.
                If TypeOf i.Value Is String Or i.Value Is Nothing Then Continue For
                Dim recItiranPatern As New ItiranPaternClaas
                Dim z1 As Double
                ' 表示順 is parsed as Double and rounded by CInt with banker's rounding: "2.5" gives
                ' 2 and "3.5" gives 4. Missing or non-numeric text gives 0.
                If Double.TryParse(dic1.ValueGet(i.Value, "表示順", ""), z1) = True Then
                    recItiranPatern.表示順 = CInt(z1)
                Else
                    recItiranPatern.表示順 = 0
                End If
                ' The dictionary key, not a stored field, becomes the row's ID, so the grid always
                ' shows the key the other methods look up.
                recItiranPatern.パターンID = i.Key
                recItiranPatern.パターン名 = dic1.ValueGet(i.Value, "パターン名", "")
                recItiranPatern.表示 = dic1.ValueGet(i.Value, "表示", "")
                recItiranPatern.分類1 = dic1.ValueGet(i.Value, "分類1", "")
                recItiranPatern.分類2 = dic1.ValueGet(i.Value, "分類2", "")
                recItiranPatern.分類3 = dic1.ValueGet(i.Value, "分類3", "")
                recItiranPatern.備考 = dic1.ValueGet(i.Value, "備考", "")
                recItiranPatern.社内備考 = dic1.ValueGet(i.Value, "社内備考", "")
                ' Dates are copied only when IsDate accepts them; otherwise the property keeps its
                ' default.
                If IsDate(dic1.ValueGet(i.Value, "更新日", "")) Then recItiranPatern.更新日 = dic1.ValueGet(i.Value, "更新日", "")
                If IsDate(dic1.ValueGet(i.Value, "作成日", "")) Then recItiranPatern.作成日 = dic1.ValueGet(i.Value, "作成日", "")
                If IsDate(dic1.ValueGet(i.Value, "バージョン日付", "")) Then recItiranPatern.バージョン日付 = dic1.ValueGet(i.Value, "バージョン日付", "")
                recItiranPatern.動作モード = dic1.ValueGet(i.Value, "動作モード", "")

                lstItiranPatern.Add(recItiranPatern)
            Next
            sw1 = DateTime.Now
            Trace.WriteLine(sw1.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":gcssPaternitiran_Disp")
            ' The old source is detached before the new list is bound.
            If gcss.ItemsSource IsNot Nothing Then gcss.ItemsSource = Nothing
            gcss.ItemsSource = lstItiranPatern
            ' Styling has to follow binding, because RowCount is known only once the list is
            ' bound.
            For ii As Integer = 0 To gcss.RowCount - 1
                gcssPaternitiran_Disp_Row(gcss, ii, CheckBox_Hyoji1, CheckBox_Syanai1)
            Next
            sw1 = DateTime.Now
            Trace.WriteLine(sw1.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & ":ItemsSource セット")
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    Public Function gcssPaternitiran_Disp(dic As Dictionary(Of String, Object), ByRef gcss As GcSpreadGrid, CheckBox_Hyoji1 As CheckBox, CheckBox_Syanai1 As CheckBox, ByRef コード付替パターンID As String) As Boolean
        ' Rebinds the pattern list, then moves the active cell to the row whose ID equals
        ' コード付替パターンID. If no row matches, the ByRef ID is cleared to "", which tells the caller
        ' the pattern is gone.
        Try
            gcssPaternitiran_Disp(dic, gcss, CheckBox_Hyoji1, CheckBox_Syanai1)
            '以下　一度同じレコードを再度表示する
            Dim intBackupRow As Integer = gcss.ActiveRowIndex
            Dim intAtaraPaternRow As Integer = -1
            For ii As Integer = 0 To gcss.RowCount - 1
                If gcss(ii, "パターンID").Value = コード付替パターンID Then
                    gcss.ActiveCellPosition = New CellPosition(ii, "パターンID")
                    intAtaraPaternRow = ii
                    Exit For
                End If
            Next
            If intAtaraPaternRow > -1 Then
                gcssPaternitiran_Disp_Row(gcss, intBackupRow, CheckBox_Hyoji1, CheckBox_Syanai1)
            Else
                コード付替パターンID = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Sub gcssPaternitiran_Disp_Row(ByRef gcss As GcSpreadGrid, intRow As Integer, CheckBox_Hyoji1 As CheckBox, CheckBox_Syanai1 As CheckBox)
        ' Styles one pattern row. Rows whose 表示 value is False get height 0 unless the 表示 check
        ' box is checked. Standard or agency rows are yellow, user rows azure, and the in-house
        ' check box decides which cells stay editable.
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            If gcss(intRow, "表示").Value = "False" And Not CheckBox_Hyoji1.IsChecked Then
                gcss.Rows(intRow).Height = 0
            Else
                gcss.Rows(intRow).Height = 25
            End If
            ' Both branches set 表示順 to 80; only the in-house note column depends on the check box.
            If CheckBox_Syanai1.IsChecked = True Then
                gcss.Columns("社内備考").Width = 200
                gcss.Columns("表示順").Width = 80
            Else
                gcss.Columns("社内備考").Width = 0
                gcss.Columns("表示順").Width = 80
            End If

            ' A row counts as protected data when 分類1 is "標準" or the 代理店 parameter in 社内備考 equals
            ' "data".
            If gcss(intRow, "分類1").Value = "標準" OrElse sd.PrmGet(gcss(intRow, "社内備考").Value, "代理店") = "data" Then
                CType(gcss.Rows(intRow), SpreadBand).Background = New SolidColorBrush(Colors.LightYellow)
                '標準pは編集化する
                If Not CheckBox_Syanai1.IsChecked Then
                    CType(gcss.Rows(intRow), SpreadBand).Locked = True
                    CType(gcss(intRow, "表示"), SpreadElement).Locked = False
                Else
                    CType(gcss.Rows(intRow), SpreadBand).Locked = False
                End If
            ElseIf gcss(intRow, "分類1").Value = "ユーザー" Then
                CType(gcss.Rows(intRow), SpreadBand).Locked = False
                CType(gcss.Rows(intRow), SpreadBand).Background = New SolidColorBrush(Colors.Azure)
                ' User rows stay editable, but their class cannot be changed unless the in-house
                ' check box is checked.
                If Not CheckBox_Syanai1.IsChecked Then
                    CType(gcss(intRow, "分類1"), SpreadElement).Locked = True
                Else
                    CType(gcss(intRow, "分類1"), SpreadElement).Locked = False
                End If
            Else
                CType(gcss.Rows(intRow), SpreadBand).Background = New SolidColorBrush(Colors.White)
            End If
            ' The grid's new-row placeholder is always locked, whatever the branches above set.
            If gcss.NewRowIndex = intRow Then CType(gcss.Rows(intRow), SpreadBand).Locked = True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
        End Try
    End Sub



    ''' <summary>
    ''' 定義一覧表示
    ''' </summary>
    Public Function gcTeigi_Disp(ByVal strパターンID As String, ByRef GcSSTeigi As GcSpreadGrid,
                                 ByRef dic帳票 As Dictionary(Of String, Object),
                                 CheckBox_Hyoji1 As CheckBox, CheckBox_Syanai1 As CheckBox) As Boolean
        ' Shows the templates of one pattern. Each template sub-dictionary is first synced into a
        ' TemplateProperty, then turned into an ItiranteigiClass row, and the list is bound before
        ' pattern-level styling. A Nothing ID binds an empty list and returns at once.
        Try
            Dim objInsatuPatern As New H2_Insatu_ViewModelPatern
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dic As New SkClasses.Common.Dictionary
            Dim dt39 As New H2_InsatuDataSet
            Dim dic帳票定義 As New Dictionary(Of String, Object)
            Dim lstTemplateProperty As New List(Of TemplateProperty)
            Dim x1 As Integer = 0
            Dim lstTeigi As New List(Of ItiranteigiClass)
            If strパターンID Is Nothing Then
                lstTeigi.Clear()
                If GcSSTeigi.ItemsSource IsNot Nothing Then GcSSTeigi.ItemsSource = Nothing
                GcSSTeigi.ItemsSource = lstTeigi
                Return True
            End If

            ' A missing or blank ID leaves an empty list and an empty pattern dictionary, so the
            ' styling below treats the pattern as neither standard nor agency data.
            If dic帳票.ContainsKey(strパターンID) And Trim(strパターンID) <> "" Then
                dic帳票定義 = dic帳票(strパターンID)
                For Each element As KeyValuePair(Of String, Object) In dic帳票定義
                    Dim dic単票定義 As New Dictionary(Of String, Object)
                    If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                    dic単票定義 = CType(element.Value, Dictionary(Of String, Object))
                    Dim recTemplatePro As New TemplateProperty
                    lstTemplateProperty.Add(recTemplatePro)
                    ' A failed sync is reported but the row is still added, using whatever the
                    ' TemplateProperty holds.
                    If objH2Model.set帳票パターン同期(dic単票定義, CType(lstTemplateProperty(x1), TemplateProperty)) = False Then
                        MessageBox.Show(" dic定義 とTemplatePropertyの同期に失敗しました")
                    End If
                    ' x1 keeps each row's TemplateProperty index in step with the templates, since
                    ' string entries are skipped without incrementing it.
                    gcTeigi_Disp_sub(GcSSTeigi, lstTemplateProperty(x1), lstTeigi, dic単票定義, CheckBox_Hyoji1)
                    x1 += 1
                Next element
            Else
                lstTeigi.Clear()
            End If


            If GcSSTeigi.ItemsSource IsNot Nothing Then GcSSTeigi.ItemsSource = Nothing
            GcSSTeigi.ItemsSource = lstTeigi
            ' Row styling runs after binding, and it needs the pattern dictionary to decide
            ' whether rows may be added.
            gcTeigi_Disp_Row(GcSSTeigi, dic帳票定義, CheckBox_Syanai1)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    Public Sub gcTeigi_Disp_Row(ByRef gcssTeigi As GcSpreadGrid, dic帳票パターン As Dictionary(Of String, Object), CheckBox_Syanai1 As CheckBox)
        ' Applies pattern-level rules to the template grid. Standard or agency patterns cannot
        ' gain rows. Each row is coloured by its own class, and the 出力 column is left unlocked for
        ' every pattern.
        Dim dic As New SkClasses.Common.Dictionary
        Dim sd As New SkClasses.Common.SkStringMath.SkStringData
        If CheckBox_Syanai1.IsChecked = True Then
            gcssTeigi.Columns("社内備考").Width = 200
        Else
            gcssTeigi.Columns("社内備考").Width = 0
        End If
        gcssTeigi.CanUserAddRows = True '行追加を有効にする
        ' Adding rows is allowed first and then switched off for standard or agency patterns, so
        ' the switch can be turned back on after a user pattern is selected.
        If dic.ValueGet(dic帳票パターン, "分類1", "") = "標準" OrElse sd.PrmGet(dic.ValueGet(dic帳票パターン, "社内備考", ""), "代理店") = "data" Then
            gcssTeigi.CanUserAddRows = False
        End If
        gcssTeigi.Locked = False
        For ii As Integer = 0 To gcssTeigi.RowCount - 1
            Dim col1 As SolidColorBrush = New SolidColorBrush
            If gcssTeigi(ii, "分類1").Value = "標準" OrElse sd.PrmGet(gcssTeigi(ii, "社内備考").Value, "代理店") = "data" Then
                col1.Color = Colors.LightYellow
            ElseIf gcssTeigi(ii, "分類1").Value = "ユーザー" Then
                col1.Color = Colors.Azure
            Else
                col1.Color = Colors.White
            End If
            CType(gcssTeigi.Rows(ii), SpreadBand).Background = col1
        Next
        gcssTeigi.Columns("出力").Locked = False
    End Sub

    Public Function gcTeigi_Disp_sub(gcss As GcSpreadGrid, recTemplateProperty As TemplateProperty, ByRef lstItiranteigiClass As List(Of ItiranteigiClass), ByRef dic帳票定義 As Dictionary(Of String, Object), check_Hyoji1 As CheckBox) As Boolean
        ' Builds one ItiranteigiClass row. ID and name come from the synced TemplateProperty;
        ' every other field comes from the dictionary with an empty default.
        Try
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dic As New SkClasses.Common.Dictionary
            Dim recItiranteigi As New ItiranteigiClass
            recItiranteigi.テンプレートID = recTemplateProperty.テンプレートID
            recItiranteigi.テンプレート名 = recTemplateProperty.テンプレート名
            recItiranteigi.出力 = dic.ValueGet(dic帳票定義, "出力", "")
            ' 帳票種類 is copied only when numeric, because the kind combo stores the Index value set
            ' up in gcSSTeigi_Set.
            If IsNumeric(dic.ValueGet(dic帳票定義, "帳票種類", "")) Then recItiranteigi.帳票種類 = dic.ValueGet(dic帳票定義, "帳票種類", "")
            recItiranteigi.分類1 = dic.ValueGet(dic帳票定義, "分類1", "")
            recItiranteigi.分類2 = dic.ValueGet(dic帳票定義, "分類2", "")
            recItiranteigi.分類3 = dic.ValueGet(dic帳票定義, "分類3", "")
            recItiranteigi.備考 = dic.ValueGet(dic帳票定義, "備考", "")
            recItiranteigi.社内備考 = dic.ValueGet(dic帳票定義, "社内備考", "")
            If IsDate(dic.ValueGet(dic帳票定義, "更新日", "")) Then recItiranteigi.更新日 = dic.ValueGet(dic帳票定義, "更新日", "")
            If IsDate(dic.ValueGet(dic帳票定義, "作成日", "")) Then recItiranteigi.作成日 = dic.ValueGet(dic帳票定義, "作成日", "")
            lstItiranteigiClass.Add(recItiranteigi)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' パターン選択したときにその内容を定義一覧に更新する 概成 202004032
    ''' </summary>
    Public Function ChyohyoPaternUpdate(ByVal strパターンID As String, gcssPatern As GcSpreadGrid, ByVal GcSSTeigi As GcSpreadGrid, ByRef dic帳票 As Dictionary(Of String, Object), intOldPattern_ActiveRowIndex As Integer) As Boolean
        ' Writes the template grid back into the selected pattern's dictionary, reorders it to the
        ' grid's order, stores it in dic帳票, and then copies the pattern's own grid row into it. It
        ' returns True without changes when the ID is empty or not shown in the pattern grid.
        Try
            If strパターンID = "" Then Return True
            Dim dic As New SkClasses.Common.Dictionary
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim objH2Model2 As New H2_Insatu_ViewModelCodeTukekae()
            Dim dic1 As New Dictionary(Of String, Object)
            Dim dicPatemplate As New Dictionary(Of String, Object)
            ' 202004033
            Dim intActiveRow As Integer = -1
            For ii As Integer = 0 To gcssPatern.RowCount - 1
                If gcssPatern(ii, "パターンID").Value = strパターンID Then
                    intActiveRow = ii
                    Exit For
                End If
            Next
            If intActiveRow = -1 Then Return True
            ' For an ID with no entry yet, an empty dictionary is filled and then stored under
            ' that ID by ValueSet below.
            If dic帳票.ContainsKey(strパターンID) = True Then
                dicPatemplate = dic帳票(strパターンID)
            End If

            '定義ＳＳから ID一覧をすべて項目を取得し、dic_copyを作成する
            For ii As Integer = 0 To GcSSTeigi.RowCount - 1
                ' Blank-ID rows, such as the add-row placeholder, are skipped. Each template's
                ' grid row is located again by ID, so with duplicate IDs only the first matching
                ' row's values are written.
                If Trim(GcSSTeigi(ii, "テンプレートID").Value) <> "" Then
                    Dim dicTemplateInfo As New Dictionary(Of String, Object)
                    Dim strTemplateID As String = GcSSTeigi(ii, "テンプレートID").Value
                    PaternItiranUpdate(dicPatemplate, GcSSTeigi, strTemplateID, "テンプレートID")
                End If
            Next
            '順番並び替え処理  (2017.12.07) ver3.0.1
            If objH2Model.dicHyojijyunUpdate(dicPatemplate, "テンプレートID", GcSSTeigi) = False Then
                MessageBox.Show("dic帳票の並び替えに失敗しました。")
            End If

            ' dicPatemplate is stored back after reordering. The pattern row is then synced, so
            ' every pattern-list column, including 表示 and dates, overwrites the same-named keys as
            ' text.
            dic.ValueSet(dic帳票, strパターンID, dicPatemplate)
            PaternItiranUpdate(dic帳票, gcssPatern, strパターンID, "パターンID")

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    '''  パターン一覧表 を更新する
    ''' </summary>
    Public Function PaternItiranUpdate(ByRef dic対象 As Dictionary(Of String, Object), GcSSPatern As GcSpreadGrid, ByVal strID As String, ByVal strIDName As String) As Boolean
        ' Copies one grid row into dic対象(strID) as strings keyed by column name, creating the
        ' entry when absent. If no row in the strIDName column matches, the entry is removed
        ' instead, so a row deleted from the grid also disappears from the dictionary.
        Try
            Dim dic1 As New Dictionary(Of String, Object)
            If strID = "" Then Return True  ' 一覧にデータがない場面での例外を飛ばす。
            Dim dic As New SkClasses.Common.Dictionary
            Dim intActiveRow As Integer = -1
            For ii As Integer = 0 To GcSSPatern.RowCount - 1
                If GcSSPatern(ii, strIDName).Value = strID Then
                    intActiveRow = ii
                    Exit For
                End If
            Next

            If intActiveRow = -1 Then
                dic対象.Remove(strID)
                Return True
            End If
            If dic対象.ContainsKey(strID) = True Then
                dic1 = dic対象(strID)
            End If
            '一覧のIndex一覧を取得
            For jj As Integer = 0 To GcSSPatern.ColumnCount - 1
                Dim strTemp1 As String = ""
                ' Values become text: a ticked check box is stored as "True", and an empty cell as
                ' "".
                If GcSSPatern(intActiveRow, jj).Value IsNot Nothing Then
                    strTemp1 = GcSSPatern(intActiveRow, jj).Value.ToString
                Else
                    strTemp1 = ""
                End If
                If dic1.ContainsKey(GcSSPatern.Columns(jj).Name) = True Then
                    dic1(GcSSPatern.Columns(jj).Name) = strTemp1
                Else
                    dic1.Add(GcSSPatern.Columns(jj).Name, strTemp1)
                End If
            Next
            '一覧のIndexをdic帳票パターンにSET
            dic対象(strID) = dic1

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function



    ''' <summary>
    ''' 該当パターンをコピー
    ''' </summary>
    Public Function CodeTukekae_PaternCopy(ByRef dicコード付替 As Dictionary(Of String, Object), strFromPaternID As String, strToPaternID As String, strFrom管理区分 As String, strTo管理区分 As String, gcssPatern_ActiveRowIndex As Integer) As Boolean

        ' Copies a code-reassignment pattern to a new ID. Every template is re-saved under the
        ' target pattern and class, and the copy goes into a rebuilt dictionary at the grid
        ' position of the active row. strToPaternID must not already be a key, or the Add below
        ' throws and the method returns False.
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic As New SkClasses.Common.Dictionary
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim jsonstrTemplate As String
            'ソース高速化
            Dim dicPatern As New Dictionary(Of String, Object)
            If dic.dicCopy(dicPatern, dicコード付替(strFromPaternID)) = False Then
                MessageBox.Show("gcssPatern dictinaryのコピーに失敗しました")
            End If
            ' The copy's name gets " コピー" appended, so the two patterns can be told apart in the
            ' list.
            If dicPatern.ContainsKey("パターン名") Then dicPatern("パターン名") &= " コピー"
            For Each element As KeyValuePair(Of String, Object) In dicPatern
                If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                ' A mismatch between the pattern's class and a template's class is only reported;
                ' the template is still saved.
                If element.Value("分類1") <> strFrom管理区分 Then
                    MessageBox.Show("複写元パターン管理区分[" & strFrom管理区分 & "]と複写元テンプレートの管理区分[" & element.Value("分類1") & "]が違います。")
                End If
                Dim strTemplate_ID1 As String = element.Value("テンプレートID")
                Dim strTo_ID1 As String = element.Value("テンプレートID") ' 左項目は整理
                Dim strFrom_管理区分 As String = element.Value("分類1")
                Dim strTo_管理区分 As String = strTo管理区分
                Dim strTemplate1 As String = ""
                Dim strParamlist As New Dictionary(Of String, Object)
                ' Each template is wrapped under the key "定義" and serialized, then saved under the
                ' target class and pattern ID with its template ID unchanged.
                strParamlist.Add("定義", element.Value)
                dic.dicserialize(0, strParamlist, strTemplate1)
                jsonstrTemplate = strTemplate1  '2020年2月12日 Ver1.0.8.1とｔemplateのjson項目順は一致させる。ソースをみやすくする。
                If objH2Model.TemplateSave_toField_fromObj(strTo_管理区分, strToPaternID, strTemplate_ID1, Nothing, Nothing, Nothing, Nothing, jsonstrTemplate) = False Then
                    MessageBox.Show("テンプレートデータの保存に失敗しました")
                End If
            Next
            Dim dicコピー As New Dictionary(Of String, Object)
            Dim k0 As Integer = 0
            dic.ValueSet(dicPatern, "パターンID", strToPaternID)
            dic.ValueSet(dicPatern, "分類1", strTo管理区分)
            ' The class change is applied to the pattern and to every template, so the whole copy
            ' belongs to the target class.
            For Each element As KeyValuePair(Of String, Object) In dicPatern
                If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                dic.ValueSet(element.Value, "分類1", strTo管理区分)
            Next
            ' The dictionary is rebuilt because insertion position matters. k0 counts only pattern
            ' entries, and the copy goes in before the entry at the active row index. With
            ' patterns A, B, C and index 1 the result is A, copy, B, C; an index equal to the
            ' count appends at the end.
            For Each element As KeyValuePair(Of String, Object) In dicコード付替
                If TypeOf element.Value Is Dictionary(Of String, Object) Then
                    If gcssPatern_ActiveRowIndex = k0 Then
                        dicコピー.Add(strToPaternID, dicPatern)
                        k0 += 1
                    End If
                    dicコピー.Add(element.Key, element.Value)
                    k0 += 1
                Else
                    dicコピー.Add(element.Key, element.Value)
                End If
            Next
            If k0 = gcssPatern_ActiveRowIndex Then
                dicコピー.Add(strToPaternID, dicPatern)
            End If
            dicコード付替 = dicコピー
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 該当パターンをコピー
    ''' </summary>
    Public Function TemplateCopy_Patern(ByRef dic帳票 As Dictionary(Of String, Object), strExcelFolderPath As String, strFromPaternID As String, strToPaternID As String, strFrom管理区分 As String, strTo管理区分 As String, gcssPatern_ActiveRowIndex As Integer) As Boolean

        ' Copies a report pattern to a new ID, including its template files under
        ' strExcelFolderPath. It clears agency markers, asks about expense-linked settings when
        ' going from standard to user, and inserts the copy at the active row position. As above,
        ' the target ID must not already exist in dic帳票.
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic As New SkClasses.Common.Dictionary
            Dim objH2Model As New H2_Insatu_ViewModel()
            Dim dicPatern As New Dictionary(Of String, Object)
            If dic.dicCopy(dicPatern, dic帳票(strFromPaternID)) = False Then
                MessageBox.Show("gcssPatern dictinaryのコピーに失敗しました")
            End If
            If dicPatern.ContainsKey("パターン名") Then dicPatern("パターン名") &= " コピー"
            Dim dicCopy As New Dictionary(Of String, Object)
            ' The loop enumerates a second copy because it writes into dicPatern, so the
            ' dictionary being enumerated never changes.
            dic.dicCopy(dicCopy, dicPatern)
            For Each element As KeyValuePair(Of String, Object) In dicCopy
                ' PrmSet with "代理店=" blanks the agency parameter in the pattern's and each
                ' template's in-house notes, so a copy is never treated as agency data.
                If element.Key.Trim = "社内備考" Then dicPatern(element.Key) = sd.PrmSet(dicPatern(element.Key), "代理店=")
                If TypeOf element.Value Is Dictionary(Of String, Object) Then
                    Dim strS1 As String = dic.ValueGet(element.Value, "社内備考", "")
                    strS1 = sd.PrmSet(strS1, "代理店=")
                    dic.ValueSet(dicPatern(element.Key), "社内備考", strS1)
                    If element.Value("分類1") <> strFrom管理区分 Then
                        MessageBox.Show("複写元パターン管理区分[" & strFrom管理区分 & "]と複写元テンプレートの管理区分[" & element.Value("分類1") & "]が違います。")
                    End If
                    Dim strTemplate_ID1 As String = element.Value("テンプレートID")
                    Dim strTo_ID1 As String = element.Value("テンプレートID") ' 左項目は整理
                    Dim strFrom_管理区分 As String = element.Value("分類1")
                    Dim strTo_管理区分 As String = strTo管理区分
                    ' Template files are physically copied from the source pattern and class to
                    ' the target ones; the template ID stays the same.
                    objH2Model.TemplateCopy(strExcelFolderPath, strFrom_管理区分, strFromPaternID, strTemplate_ID1, strTo_管理区分, strToPaternID, strTo_ID1)
                End If
            Next
            Dim dicコピー As New Dictionary(Of String, Object)
            Dim k0 As Integer = 0
            dic.ValueSet(dicPatern, "パターンID", strToPaternID)
            dic.ValueSet(dicPatern, "分類1", strTo管理区分)
            For Each element As KeyValuePair(Of String, Object) In dicPatern
                If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                Dim str定義 As String = dic.ValueGet(element.Value, "定義情報", "")
                Dim st_経費 As String = sd.PrmGet(str定義, "経費区分_経費帳票対応")
                Dim str分類1 As String = element.Value("分類1")
                Dim strTo区分 As String = strTo管理区分
                ' Only standard-to-user copies carrying an 経費区分_経費帳票対応 value ask for confirmation;
                ' Yes blanks that parameter in 定義情報, and No keeps it.
                If Not String.IsNullOrWhiteSpace(st_経費) Then
                    If str分類1 = "標準" AndAlso strTo区分 = "ユーザー" Then
                        If MessageBox.Show("この帳票定義には「経費区分_経費帳票対応」の値が設定されています。" & vbCrLf _
                                            & "この設定を削除します。" & vbCrLf _
                                            & "※「経費区分_経費帳票対応」の指定は、経費計算に使用される経費区分に合" & vbCrLf _
                                            & "   わせて、経費明細の出力を調整する機能です。この指定が有効な時、経費明細" & vbCrLf _
                                            & "   の編集結果が、印刷結果に反映されないことがあります。" & vbCrLf _
                                            & "   この機能は複雑な指定が必要なため、通常設定を削除されることを推奨します。",
                                            "定義名:" & dic.ValueGet(element.Value, "テンプレート名", ""),
                                            MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                            str定義 = sd.PrmSet(str定義, "経費区分_経費帳票対応=")
                            dic.ValueSet(element.Value, "定義情報", str定義)
                        End If
                    End If
                End If
                dic.ValueSet(element.Value, "分類1", strTo管理区分)
            Next
            ' Same position rule as CodeTukekae_PaternCopy: the copy goes in before the pattern
            ' entry at the active row index, or at the end when the index equals the pattern
            ' count.
            For Each element As KeyValuePair(Of String, Object) In dic帳票
                If TypeOf element.Value Is Dictionary(Of String, Object) Then
                    If gcssPatern_ActiveRowIndex = k0 Then
                        dicコピー.Add(strToPaternID, dicPatern)
                        k0 += 1
                    End If
                    dicコピー.Add(element.Key, element.Value)
                    k0 += 1
                Else
                    dicコピー.Add(element.Key, element.Value)
                End If
            Next
            If k0 = gcssPatern_ActiveRowIndex Then
                dicコピー.Add(strToPaternID, dicPatern)
            End If
            dic帳票 = dicコピー
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' パターン削除
    ''' </summary>
    Public Function TemplateDelete_Patern(Dic帳票パターン As Dictionary(Of String, Object), strPaternID As String) As Boolean
        ' Deletes the stored template of each entry of one pattern through TemplateDelete_Rec. A
        ' failure is reported and the loop goes on; the dictionary itself is left unchanged.
        Try
            For Each element As KeyValuePair(Of String, Object) In Dic帳票パターン
                Dim strBunrui1 As String = element.Value("分類1")
                Dim strTemplate_ID1 As String = element.Value("テンプレートID")
                Dim objX1 As New H2_Insatu_ViewModel
                If objX1.TemplateDelete_Rec(strBunrui1, strPaternID, strTemplate_ID1) = False Then
                    MessageBox.Show("テンプレートの削除に失敗しました。⇒管理区分:" & strBunrui1 & "　パターンID:" & strPaternID & "　テンプレートID:" & strTemplate_ID1)
                End If
            Next
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 定義ファイルからパターンデータを読み込む
    ''' </summary>
    Public Function ReadPatternFile(strWorkDir As String,
                             ByRef dic帳票_コード付替 As Dictionary(Of String, Object),
                             ByRef strResult As String) As Boolean
        '変数定義

        Dim PatternDots As List(Of AtaiProperty) = New List(Of AtaiProperty)
        ' Imports one or more zipped pattern files chosen by the user. Each archive is extracted
        ' into strWorkDir, its Pattern.dat is deserialized, every pattern in it is merged into
        ' dic帳票_コード付替 under the duplicate rules, and each template is saved from the extracted
        ' files. strResult collects imported names, or is Nothing when nothing was imported.
        Dim cnt As Integer = 0
        strResult = "読み込み結果:" & vbCr & vbCr
        Dim onceonly As Boolean = False
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            ' The dialog opens in the folder of the Data Source found in the user connection
            ' string, after double quotes are removed.
            Dim strWork As String = IO.Path.GetDirectoryName(sd.PrmGet(Replace(Global_Variable.CS_User, """", ""), "Data Source", ";"))

            Dim ofd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
            ofd.Filter = "帳票パターンファイル(*.cpt)|*.cpt|すべてのファイル(*.*)|*.*"
            ofd.Title = "ファイルを選択指定してください。複数ファイルの選択が可能です。"
            ofd.InitialDirectory = strWork
            ofd.RestoreDirectory = True
            ofd.Multiselect = True
            ' Cancelling is not an error: strResult becomes Nothing and True is returned.
            If ofd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                strResult = Nothing
                Return True
            End If
            For Each file As String In ofd.FileNames
                Dim strFname As String = IO.Path.GetFileName(file)
                '圧縮ファイルの初期化処理
                For Each FI As String In IO.Directory.GetFiles(strWorkDir)
                    IO.File.Delete(FI)
                Next
                '帳票パターンを圧縮ファイル(ZIP)から作業フォルダーに展開
                Call IO.Compression.ZipFile.ExtractToDirectory(file, strWorkDir)
                '作業用機能定義のRead
                Dim dic As New SkClasses.Common.Dictionary
                Dim dic定義 As New Dictionary(Of String, Object)

                Dim str定義 As String = ""
                Dim objH2Model As New H2_Insatu_ViewModel()
                Dim strPatternDatFname As String = Path.Combine(strWorkDir, "Pattern.dat")
                ' An archive without Pattern.dat raises an ApplicationException, which is shown as
                ' a message without logging and stops any remaining files.
                If IO.File.Exists(strPatternDatFname) = False Then
                    Throw New ApplicationException(strFname & "は正常な帳票パターンファイルではありません。" & vbCr &
                                                        "定義ファイル Pattern.dat が見つかりませんでした。")
                End If

                ' Only the first line of Pattern.dat is read; SavePatternFile writes the
                ' serialized definition without line breaks.
                Using sw As New StreamReader(strPatternDatFname)
                    str定義 = sw.ReadLine()
                End Using
                '読み込んだファイルのデシリアライズ
                If dic.dicserializeReverce(0, dic定義, str定義) = False Then
                    Throw New ApplicationException("Pattern.dat から読み込んだ定義情報の復元に失敗しました")
                End If
                For Each KeyID As String In dic定義.Keys
                    If dic帳票_コード付替.ContainsKey(KeyID) Then
                        If ReadPatternFileMode = PatternFileMode.ShowMessage Then
                            If MessageBox.Show("帳票パターンID：" & KeyID & vbCr &
                                            "帳票パターン名：" & dic.ValueGet(dic帳票_コード付替(KeyID), "パターン名", "") & vbCr &
                                            "はすでに存在します。上書きしますか。", "確認", MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No) = MessageBoxResult.Yes Then
                                ' With two or more files, the first Yes also asks once (onceonly)
                                ' whether later duplicates should be overwritten without asking;
                                ' Yes switches the instance to StrictOverWrite.
                                If ofd.FileNames.Length >= 2 AndAlso onceonly = False Then
                                    If MessageBox.Show("選択されている残りの帳票パターンファイルが、" & vbCr &
                                                       "すでに存在しているパターンと重複している場合にも上書きしますか？", "確認", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                                        ReadPatternFileMode = PatternFileMode.StrictOverWrite
                                    Else
                                        ReadPatternFileMode = PatternFileMode.ShowMessage
                                    End If
                                    onceonly = True
                                End If
                                dic.ValueSet(dic帳票_コード付替, KeyID, dic定義(KeyID))
                                strResult += dic.ValueGet(dic帳票_コード付替(KeyID), "パターン名", "") & vbCr
                                cnt += 1
                            Else
                                ' Declining with several files skips the rest of the patterns in
                                ' this archive, including their templates, and moves on to the
                                ' next file. With a single file it returns right away, and since
                                ' cnt is 0 the Finally block sets strResult to Nothing.
                                If ofd.FileNames.Length >= 2 Then
                                    Exit For
                                Else
                                    cnt = 0
                                    Return True
                                End If
                            End If
                        ElseIf ReadPatternFileMode = PatternFileMode.StrictOverWrite Then
                            dic.ValueSet(dic帳票_コード付替, KeyID, dic定義(KeyID))
                            strResult += dic.ValueGet(dic帳票_コード付替(KeyID), "パターン名", "") & vbCr
                            cnt += 1
                        Else
                            Throw New ApplicationException("動作モードが不正です")
                        End If
                    Else
                        dic.ValueSet(dic帳票_コード付替, KeyID, dic定義(KeyID))
                        strResult += dic.ValueGet(dic帳票_コード付替(KeyID), "パターン名", "") & vbCr
                        cnt += 1
                    End If
                    ' Templates are saved only for patterns that were actually merged. Each one is
                    ' passed as "定義" together with the extraction folder holding its file.
                    For Each recValue In dic定義(KeyID)
                        If TypeOf recValue.Value Is Dictionary(Of String, Object) Then
                            Dim strTemplateID As String = recValue.Value("テンプレートID")
                            Dim strBunrui1 As String = recValue.Value("分類1")
                            Dim strPatternID As String = KeyID
                            Dim strCsvData As New Dictionary(Of String, Object)
                            strCsvData.Add("定義", recValue.Value)
                            objH2Model.TemplateSave_toField_FromFile(strWorkDir, strBunrui1, strPatternID, strTemplateID, strCsvData)
                        End If
                    Next
                Next
            Next

            Return True
        Catch ae As ApplicationException
            MessageBox.Show(ae.Message, "確認")
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ReadPatternFile")

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            Return False
        Finally
            '以下　読み込み結果の表示
            If cnt > 0 Then
                ' Finally runs even after a Return, so the ByRef result always ends in the count
                ' line. Two imported patterns give two names on separate lines followed by
                ' "2件読み込みました。".
                strResult += vbCr & cnt & "件読み込みました。"
            Else
                strResult = Nothing
            End If
            Try
                If PatternDots.Count >= 1 Then
                    For Each file As AtaiProperty In PatternDots
                        IO.File.Delete(file.値)
                    Next
                End If
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            End Try
        End Try
    End Function


    ''' <summary>
    ''' パターンファイルの保存処理
    ''' </summary>
    Public Function SavePatternFile(strWorkDir As String,
                             strパターンID As String, strパターン名 As String,
                             ByRef dic帳票定義_コード付替 As Dictionary(Of String, Object)) As String

        ' Exports one pattern as a zip archive: Pattern.dat holds the serialized pattern, one file
        ' is written per template, and the whole work folder is zipped. It returns the archive
        ' path, or Nothing on cancel or failure, and deletes the temporary files in every case.
        Dim objh2model = New H2_Insatu_ViewModel()
        Dim dic As New SkClasses.Common.Dictionary
        Dim dic帳票定義_コード付替_出力対象 As New Dictionary(Of String, Object)
        Dim DefineString As String = ""
        Dim strFname_zip As String = ""
        Dim FileDots As List(Of AtaiProperty) = New List(Of AtaiProperty)
        Dim TemplateString As String = ""
        Dim strPatternDatFname As String = Path.Combine(strWorkDir, "Pattern.dat")
        Try
            ' ShowMessage asks for the path with the name "ID_name" suggested. StrictOverWrite
            ' uses "ID_name" with no folder or extension, which resolves against the current
            ' directory.
            If SavePatternFileMode = PatternFileMode.ShowMessage Then
                Dim Sd As New SkClasses.Common.SkStringMath.SkStringData()
                Dim strWork As String = IO.Path.GetDirectoryName(Sd.PrmGet(Replace(Global_Variable.CS_User, """", ""), "Data Source", ";"))


                Dim sfd_zip As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
                sfd_zip.Filter = "帳票パターンファイル(*.cpt)|*.cpt|すべてのファイル(*.*)|*.*"
                sfd_zip.Title = "帳票パターンファイルの保存先を指定してください。"
                sfd_zip.FileName = strパターンID & "_" & strパターン名
                sfd_zip.InitialDirectory = strWork
                sfd_zip.RestoreDirectory = True
                If sfd_zip.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    Return Nothing
                End If
                strFname_zip = sfd_zip.FileName
            Else
                If SavePatternFileMode = PatternFileMode.StrictOverWrite Then
                    strFname_zip = strパターンID & "_" & strパターン名
                Else
                    Throw New ApplicationException("動作モードが不正です")
                End If
            End If

            'パターンファイルの保存処理
            Call dic.ValueSet(dic帳票定義_コード付替_出力対象, strパターンID, dic帳票定義_コード付替(strパターンID))

            '↓単一ID時のデータ作成処理
            '機能定義のシリアライズ
            If dic.dicserialize(0, dic帳票定義_コード付替_出力対象, DefineString) = False Then
                Throw New ApplicationException("データのシリアライズに失敗しました")
            End If

            Using sw As New StreamWriter(strPatternDatFname)
                sw.Write(DefineString)
            End Using

            'テンプレートIDの取得
            Dim bunrui1 As String = dic帳票定義_コード付替(strパターンID)("分類1")
            Dim pattern_id As String = ""

            For Each recValue In dic帳票定義_コード付替(strパターンID)
                If TypeOf recValue.value Is Dictionary(Of String, Object) Then
                    Dim TemplateID As String = recValue.value("テンプレートID")
                    ' Whatever pattern_id holds after the call is recorded as a temporary file
                    ' path and deleted in Finally.
                    objh2model.TemplateRead_fromField_toFile(strWorkDir, pattern_id, bunrui1, strパターンID, TemplateID, "最小ページ")
                    '一時作成した定義ファイルのパスを取得して後で一時削除する
                    FileDots.Add(New AtaiProperty With {.Index = CStr(0), .値 = pattern_id})
                End If
            Next
            FileDots.Add(New AtaiProperty With {.Index = CStr(0), .値 = strPatternDatFname})

            '圧縮ファイルの作成
            If IO.File.Exists(strFname_zip) Then IO.File.Delete(strFname_zip)
            ' An existing archive is deleted first, because CreateFromDirectory throws when the
            ' destination exists. Files are zipped at the archive root with Shift_JIS entry names,
            ' so ReadPatternFile finds Pattern.dat directly in its extraction folder.
            Call IO.Compression.ZipFile.CreateFromDirectory(strWorkDir, strFname_zip, IO.Compression.CompressionLevel.Optimal, False, Encoding.GetEncoding("Shift_JIS"))
            TemplateString = TemplateString & strFname_zip

            Return TemplateString
        Catch ae As ApplicationException
            MessageBox.Show(ae.Message, "確認")
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "SavePatternFile")

            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            Return Nothing
        Finally
            ' Temporary files are deleted in Finally on every path; the first delete that throws
            ' ends the loop and is logged.
            Try
                '一時的に作成されたファイルの削除
                For Each file As AtaiProperty In FileDots
                    IO.File.Delete(file.値)
                Next
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Finally
                FileDots = Nothing
            End Try
        End Try
    End Function

    ''' <summary>
    ''' gcpatern のキー重複チェック
    ''' </summary>
    Public Function GcSSIDCheck(ByRef dicID As Dictionary(Of String, Object), ByRef strID As String, gcssValue As String, strKubun As String) As Integer
        ' Validates a pattern ID typed by the user. It returns 1 when the value is unchanged, 2
        ' when rejected (a message is shown), and 0 when accepted. strID is ByRef and may come
        ' back with the "標準" prefix added.
        Try
            ' Re-entering the current value counts as no change, so it is not reported as a
            ' duplicate of itself.
            If (gcssValue = strID) Then Return 1
            If strID Is Nothing AndAlso Trim(strID) = "" Then Return 2 ' 処理なし  Noting 禁止
            If Trim(strID) = "" Then
                MessageBox.Show("空白です。再度登録してください。")
                Return 2
            End If
            ' Duplicates are checked against the ID as entered, and again after the 標準 prefix
            ' below is added.
            If dicID.ContainsKey(strID) Then
                MessageBox.Show("ID 『" & strID & "』 は既に登録されています。" & vbCrLf & "再度入力してください。")
                Return 2
            End If
            '使用範囲のチェック
            If strID.Contains("=") = True Or strID.Contains("'") = True Or strID.Contains(";") = True Or strID.Contains("[") = True _
                Or strID.Contains("]") = True Or strID.Contains(" ") = True Or strID.Contains("　") = True Then
                MessageBox.Show("パターンIDに使用できない文字　= ' ; [ ]　空白　などが含まれています。⇒" & strID)
                Return 2
            End If

            ' Standard IDs must start with "標準". "A01" becomes "標準A01", and the new ID is checked
            ' for duplicates again, while an ID already starting with "標準" is kept as is.
            If strKubun = "標準" Then
                If strID.Length >= 2 AndAlso strID.Substring(0, 2) = "標準" Then
                Else
                    strID = "標準" & strID
                    If dicID.ContainsKey(strID) Then
                        MessageBox.Show("ID 『" & strID & "』 は既に登録されています。" & vbCrLf & "再度入力してください。")
                        Return 2
                    End If
                End If
            Else
                ' User IDs may not contain "標準" anywhere, which keeps the two ID spaces apart.
                If strID.Contains("標準") Then
                    MessageBox.Show("ユーザーデータのIDには「標準」文字を含めることはできません。⇒" & strID)
                    Return 2
                End If
                ' User IDs starting with "KD" need a fixed keyword typed into an input box; any
                ' other entry rejects the ID with code 2 and no message.
                If strID.StartsWith("KD") Then
                    Dim strBox = InputBox("IDの先頭がKDです。キーワードを入力してください。 ", "代理店データ作成Keywordの入力").Trim
                    If strBox <> "fenrolix" Then Return 2
                End If
            End If

            Return 0
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return 0
        End Try
    End Function

    Public Function GcSSPaternCellEditEnded(ByRef gcss As GcSpreadGrid, ByRef dic帳票_コード付替 As Dictionary(Of String, Object), ByRef strOldPatternID As String, intRowIndex As Integer, strColumnName As String, strWorkExcelFileFullPath As String _
                               , CheckBox_Hyoji As CheckBox, CheckBox_Syanai As CheckBox) As Boolean

        Dim objH2Model = New H2_Insatu_ViewModel()
        Try
            Dim objH2ModelPatern As New H2_Insatu_ViewModelPatern
            If gcss(intRowIndex, "パターンID").Value Is Nothing Then Return True
            If strColumnName = "パターンID" AndAlso gcss(intRowIndex, "パターンID").Value <> strOldPatternID Then
                Dim strFromPaternID As String = strOldPatternID
                Dim strToPaternID As String = gcss(intRowIndex, "パターンID").Value
                Dim strFrom管理区分 As String = dic帳票_コード付替(strOldPatternID)("分類1")
                Dim strTo管理区分 As String = gcss(intRowIndex, "分類1").Value
                ' Only these two grid names are handled; any other grid just gets a message and
                ' the restyle below.
                If gcss.Name = "GcSSCodeTukekaePatern" Then
                    If objH2ModelPatern.CodeTukekae_PaternCopy(dic帳票_コード付替, strFromPaternID, strToPaternID, strFrom管理区分, strTo管理区分, intRowIndex) = False Then Return False
                ElseIf gcss.Name = "gcssPatern" Then
                    If objH2ModelPatern.TemplateCopy_Patern(dic帳票_コード付替, strWorkExcelFileFullPath, strFromPaternID, strToPaternID, strFrom管理区分, strTo管理区分, intRowIndex) = False Then Return False
                Else
                    MessageBox.Show("ＳＳが不正です　ありえない")
                End If
                ' The ByRef old ID is moved to the new ID, so the next edit compares against it;
                ' the source pattern stays in the dictionary.
                strOldPatternID = strToPaternID
            End If
            ' Every row is restyled after any edit, since a change to 分類1 or 社内備考 alters colours
            ' and locks.
            objH2ModelPatern.gcssPatern_Disp(dic帳票_コード付替, gcss, CheckBox_Hyoji, CheckBox_Syanai)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' mywindow 用
    ''' </summary>
    Public Function gcssPatern_RemoveRowMenuItem(ByRef DicMouseHitRow_PatternID As Dictionary(Of String, Object), ByRef strMouseHitRow_PatternID As String, ByRef strgcssPatern_Copy As String) As Boolean
        ' Deletes the stored templates of the pattern under the right-clicked row, then empties
        ' that pattern's dictionary. The Finally block always clears the copy buffer, so a paste
        ' after a delete finds nothing to paste.
        System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "：削除開始")
        Try
            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim objH2model As New H2_Insatu_ViewModel()
            If Trim(strMouseHitRow_PatternID) <> "" Then
                For Each element As KeyValuePair(Of String, Object) In DicMouseHitRow_PatternID
                    If TypeOf element.Value Is String Or element.Value Is Nothing Then Continue For
                    Dim strBunrui1 As String = element.Value("分類1")
                    ' The pattern ID is read out of a parameter string as its パターンID value; the
                    ' argument is not a bare ID.
                    Dim strPaternID As String = sd.PrmGet(strMouseHitRow_PatternID, "パターンID")
                    Dim strTemplate_ID1 As String = element.Value("テンプレートID")
                    If objH2model.TemplateDelete_Rec(strBunrui1, strPaternID, strTemplate_ID1) = False Then
                        MessageBox.Show("テンプレートの削除に失敗しました。⇒管理区分:" & strBunrui1 & "　パターンID:" & strPaternID & "　テンプレートID:" & strTemplate_ID1)
                    End If
                Next
                DicMouseHitRow_PatternID.Clear()
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        Finally
            strgcssPatern_Copy = ""
            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("yyyy/MM/dd/ HH:mm:ss:fff") & "：削除終了")
        End Try
    End Function
    Public Function gcssPatern_PasteRowMenuItem(ByRef strgcssPatern_Copy As String, ByRef dic帳票_コード付替 As Dictionary(Of String, Object), ByRef strFromパターンID As String, ByRef strToパターンID As String, ByRef strFrom管理区分 As String, ByRef strTo管理区分 As String, CheckBox_Syanai1 As CheckBox) As Boolean
        ' Prepares a paste without copying anything. It takes the source ID from the copy buffer,
        ' picks the target class, and asks for a target ID until GcSSIDCheck accepts it, returning
        ' all of these through its ByRef arguments. The source must still exist, otherwise the
        ' buffer is cleared and False returned.
        Try

            Dim sd As New SkClasses.Common.SkStringMath.SkStringData
            Dim dic As New SkClasses.Common.Dictionary
            Dim objH2Model As New H2_Insatu_ViewModelPatern

            If Trim(strgcssPatern_Copy) = "" Then
                MessageBox.Show("貼り付ける情報がありません")
                Return False
            End If
            strFromパターンID = sd.PrmGet(strgcssPatern_Copy, "パターンID")
            If dic帳票_コード付替.ContainsKey(strFromパターンID) = False Then
                MessageBox.Show("パターンID" & strFromパターンID & "が見つかりません")
                strgcssPatern_Copy = ""
                Return False
            End If
            strFrom管理区分 = dic帳票_コード付替(strFromパターンID)("分類1")
            strTo管理区分 = strFrom管理区分
            ' A standard source with the in-house check box checked becomes user data only if
            ' confirmed. Every other case, including a standard source without the check box, is
            ' pasted as user data.
            If dic帳票_コード付替(strFromパターンID)("分類1") = "標準" And CheckBox_Syanai1.IsChecked Then
                If MessageBox.Show("標準データをユーザーデータとして貼り付けますか", "確認", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                    strTo管理区分 = "ユーザー"
                End If
            Else
                strTo管理区分 = "ユーザー"
            End If
            Dim KK1 As Boolean = False
            Do Until KK1 = True
                strToパターンID = InputBox("「" & strFromパターンID & "」の貼り付け先のIDを入力してください。 ", "帳票パターンIDの入力")
                ' A "KD" prefix needs the same keyword as in GcSSIDCheck; a wrong keyword asks for
                ' the ID again instead of failing.
                If strToパターンID.StartsWith("KD") Then
                    Dim strBox = InputBox("IDの先頭がKDです。キーワードを入力してください。 ", "代理店データ作成Keywordの入力").Trim
                    If strBox <> "fenrolix" Then Continue Do
                End If
                ' An empty entry, which is also what the input box returns on cancel, abandons the
                ' paste.
                If strToパターンID = "" Then Return False
                ' The source ID is passed as the current value, so entering it again returns 1 and
                ' the prompt repeats, as it does for rejections (2). Only 0 ends the loop,
                ' possibly with the "標準" prefix added to strToパターンID.
                Select Case objH2Model.GcSSIDCheck(dic帳票_コード付替, strToパターンID, strFromパターンID, strTo管理区分)
                    Case 0
                        KK1 = True
                    Case 1, 2
                    Case Else
                        MessageBox.Show("値が不正です")
                        KK1 = True
                End Select
            Loop
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
End Class
