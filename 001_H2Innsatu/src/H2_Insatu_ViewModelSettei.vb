' Lays out, fills and reads back the GcSpreadGrid grids used to edit a print template: a
' four-column settings grid, a table-field grid and an optional-item grid. Settings arrive as
' ';'-separated entries shaped 'name=value[:]type[:]list[:]note', and template items as
' '[改行]'-joined records of 'key=value;' pairs that are read with PrmGet. gcSSSettei sets up the
' named columns, gcSSSetei_Disp fills them from lstTemplateKomokuProperty, and Set_HozenData later
' reads the same named columns to rebuild 定義情報, 設定情報 and 任意登録項目. It writes these in the record
' format that gcSSSetei_head and gcSSSetei_Disp parse. Most methods report failure by writing to
' the event and file logs taken from the application properties and returning False instead of
' throwing.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.CellTypes
Imports H2Classes.Model
Imports SkClasses.Common
Imports SkClasses.Common.SkLog

Public Class H2_Insatu_ViewModelSettei
    ''' <summary>
    ''' Every field is read once from Application.Current.Properties when an instance is created, so
    ''' the host must have stored these keys before this class is constructed; a missing key simply
    ''' leaves the field Nothing. myEventlog and myFilelog are the targets of most Catch blocks
    ''' below.
    ''' </summary>
    Private myEventlog As SKEventLog = CType(System.Windows.Application.Current.Properties("eventlog"), SKEventLog)
    Private myFilelog As SKFileLog = CType(System.Windows.Application.Current.Properties("filelog"), SKFileLog)
    Private Gloval_Protect As SkProtection.SkProtection.SkProtection_GI = CType(System.Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
    Private Global_Variable As Global_Variable = CType(System.Windows.Application.Current.Properties("variable"), Global_Variable)
    Private Global_CultureInfo As System.Globalization.CultureInfo = CType(System.Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)
    Private _dsSys As DataSet_Sys = CType(System.Windows.Application.Current.Properties("dataset_sys"), DataSet_Sys)
    Public _dsSagyo As DataSet_Sagyo = CType(System.Windows.Application.Current.Properties("dataset_sagyo"), DataSet_Sagyo)
    Private _dsHyoujyun As DataSet_Hyoujyun = CType(System.Windows.Application.Current.Properties("dataset_hyoujyun"), DataSet_Hyoujyun)
    Private _dsUser As DataSet_User = CType(System.Windows.Application.Current.Properties("dataset_user"), DataSet_User)
    Private _dsSonota As DataSet_Sonota = CType(System.Windows.Application.Current.Properties("dataset_sonota"), DataSet_Sonota)
    ''' <summary>
    ''' The constructor does nothing; all state comes from the field initialisers above, and each
    ''' method creates the helper objects it needs locally.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' グリッドの設定
    ''' </summary>
    ''' <param name="GcSpreadGrid1"></param>
    ''' <remarks></remarks>
    Public Function gcSSSetei_Option(ByRef GcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef strKomoku As String, strArrayKomokuTeigi As String, dicコード付替 As Dictionary(Of String, Object)) As Boolean

        ' Fills a four-column grid (No, 項目名, 設定, 備考) from strKomoku, one row per non-blank
        ' ';'-separated entry. gcss_TypeCell types the 設定 cell from the entry, and gcSSSetei_Sub
        ' then gives it the value chosen from strArrayKomokuTeigi. Returns True when every entry
        ' was processed. Any exception, such as an entry with no '=' or no '[:]', is logged and
        ' returns False, and the rows built so far stay in the grid.
        Try
            GcSpreadGrid1.Focusable = False

            Dim cl As New H2_Insatu_ViewModel
            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData
            '列ヘッダーを設定する
            With cl
                .gcss_TypeColumn(GcSpreadGrid1.Columns(0), "No", "No", "Text", 20, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(1), "項目名", "項目名", "Text", 230, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(2), "設定", "設定", "Text", 370, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(3), "備考", "備考", "Text", 1200, Split("", ","))
            End With

            ' Columns 0 to 3 are configured above by index before the count is fixed at 4, so any
            ' extra columns the grid had are dropped here.
            GcSpreadGrid1.ColumnCount = 4
            Dim j As Integer = 0
            ' RowCount is raised to j + 1 on every pass, but j only advances for non-blank
            ' entries. A blank entry therefore reuses the same row, and the final RowCount = j
            ' removes it. For 'A=1[:]Text;' the split gives 'A=1[:]Text' and ''. Row 0 is filled,
            ' the second pass sets RowCount to 2, and the loop ends with RowCount 1.
            For Each st As String In Split(strKomoku, ";")
                GcSpreadGrid1.RowCount = j + 1
                If Trim(st) <> "" Then


                    GcSpreadGrid1(j, 0).Value = j + 1
                    GcSpreadGrid1(j, 0).Background = New SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                    GcSpreadGrid1(j, 1).Value = Split(st, "=")(0)
                    GcSpreadGrid1(j, 1).Background = New SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                    GcSpreadGrid1(j, 3).Background = New SolidColorBrush(System.Windows.Media.Colors.LightBlue)


                    Dim strSettei As String = st
                    Dim z() As String = Split(st, "=")

                    Dim xxx As String
                    ' b splits the whole entry on the literal '[:]'. b(0) is 'name=value', b(1)
                    ' the type, b(2) the combo list and b(3), when present, the note for 備考. An
                    ' entry without '[:]' has no b(1) and throws, which ends the method through
                    ' the Catch.
                    Dim b() As String = Split(st, "[:]")
                    If b.Count > 3 Then
                        GcSpreadGrid1(j, 3).Value = b(3)
                    End If
                    xxx = Split(b(0), "=")(1)
                    ' A Number entry whose value is not numeric is rewritten to value 1 before the
                    ' cell is typed. For 'Count=abc[:]Number[:][:]memo', xxx becomes '1' and
                    ' strSettei becomes 'Count=' & '1' & Mid(st, InStr(st, '[:]')), giving
                    ' 'Count=1[:]Number[:][:]memo'. st itself is not changed.
                    If b(1) = "Number" Then
                        If IsNumeric(xxx) = False Then
                            xxx = "1"
                            strSettei = z(0) & "=" & xxx & Mid(st, InStr(st, "[:]"))
                        End If
                    End If


                    GcSpreadGrid1(j, 0).Value = j + 1
                    GcSpreadGrid1(j, 1).Value = Split(st, "=")(0)
                    With GcSpreadGrid1(j, 2)
                        ' gcss_TypeCell receives the corrected strSettei, while gcSSSetei_Sub
                        ' below receives the original st. .Value is passed ByRef, so Visual Basic
                        ' copies the value gcSSSetei_Sub assigns back into the cell when the call
                        ' returns. The Boolean that gcSSSetei_Sub returns is not checked here.
                        cl.gcss_TypeCell(GcSpreadGrid1(j, 2), strSettei)

                        gcSSSetei_Sub(strArrayKomokuTeigi, st, .Value)

                    End With

                    ' The pattern-ID row's note is rebuilt from the ID just placed in column 2, so
                    ' 備考 shows the pattern name that matches the current setting.
                    If GcSpreadGrid1(j, 1).Value = "コード付替パターンID" Then
                        With GcSpreadGrid1(j, 3)
                            .Value = gcSSSetei_CodeTukekae(.Value, GcSpreadGrid1(j, 2).Value, dicコード付替)
                        End With
                    End If

                    j += 1
                End If
            Next

            GcSpreadGrid1.RowCount = j

            gcSSSetei_Option = True

        Catch ex As Exception
            ' Only the exception message is logged; rows written before the failure stay in the
            ' grid.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            gcSSSetei_Option = False
        End Try

    End Function

    ''' <summary>
    ''' グリッドの設定
    ''' </summary>
    ''' <param name="GcSpreadGrid1"></param>
    ''' <remarks></remarks>
    Public Function gcSSSetei_head(ByRef GcSpreadGrid1 As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef strKomoku As String, recTemplateProperty As TemplateProperty, strArrayKomokuTeigi As String, dicコード付替 As Dictionary(Of String, Object)) As Boolean

        ' Fills the header-settings grid in the same four-column layout as gcSSSetei_Option, but
        ' with narrower columns, a button cell for the code pattern row and defaults taken from
        ' recTemplateProperty. Unlike gcSSSetei_Option, j advances for every piece, blank ones
        ' included. Each ';'-separated piece, including a trailing empty one, gets its own row:
        ' 'A=1[:]Text;;B=2[:]Text' gives three rows, with row 1 left empty.
        Try
            GcSpreadGrid1.Focusable = False

            Dim cl As New H2_Insatu_ViewModel
            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData
            '列ヘッダーを設定する
            With cl
                .gcss_TypeColumn(GcSpreadGrid1.Columns(0), "No", "No", "Text", 20, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(1), "項目名", "項目名", "Text", 180, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(2), "設定", "設定", "Text", 130, Split("", ","))
                .gcss_TypeColumn(GcSpreadGrid1.Columns(3), "備考", "備考", "Text", 1200, Split("", ","))
            End With

            ' Column 3 is fitted here before the rows are filled; the whole grid is fitted again
            ' at the end.
            GcSpreadGrid1.AutoFitColumns(New Integer() {3})

            GcSpreadGrid1.ColumnCount = 4
            Dim j As Integer = 0
            For Each st As String In Split(strKomoku, ";")
                GcSpreadGrid1.RowCount = j + 1
                If Trim(st) <> "" Then

                    GcSpreadGrid1(j, 0).Value = j + 1
                    GcSpreadGrid1(j, 0).Background = New SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                    GcSpreadGrid1(j, 1).Value = Split(st, "=")(0)
                    GcSpreadGrid1(j, 1).Background = New SolidColorBrush(System.Windows.Media.Colors.LightYellow)
                    GcSpreadGrid1(j, 3).Background = New SolidColorBrush(System.Windows.Media.Colors.LightBlue)

                    Dim strSettei As String = st
                    Dim z() As String = Split(st, "=")

                    Dim xxx As String
                    Dim b() As String = Split(st, "[:]")
                    xxx = Split(b(0), "=")(1)
                    ' This is the same Number correction as in gcSSSetei_Option: a non-numeric
                    ' value becomes 1, in strSettei only.
                    If b(1) = "Number" Then
                        If IsNumeric(xxx) = False Then
                            xxx = "1"
                            strSettei = z(0) & "=" & xxx & Mid(st, InStr(st, "[:]"))
                        End If
                    End If

                    With GcSpreadGrid1(j, 2)
                        cl.gcss_TypeCell(GcSpreadGrid1(j, 2), strSettei)
                    End With

                    ' The pattern-ID row gets a button labelled コード付替 in its 設定 cell, which
                    ' replaces the cell type gcss_TypeCell has just set. From here on the cell is
                    ' addressed by the column name 設定 rather than by index 2.
                    If Split(st, "=")(0) = "コード付替パターンID" Then
                        Dim strCellType As New GrapeCity.Windows.SpreadGrid.ButtonCellType
                        strCellType.Content = "コード付替"
                        GcSpreadGrid1(j, "設定").CellType = strCellType
                    End If

                    ' When PrmGet returns nothing for the item name in strArrayKomokuTeigi, the 設定
                    ' cell is seeded from fixed defaults or from recTemplateProperty. 開始レコード,
                    ' 終了レコード and 明細当行数 1 to 3 start at 1, and each other listed item copies the
                    ' matching recTemplateProperty member. Items not listed keep whatever
                    ' gcss_TypeCell put in the cell.
                    If clsStringData.PrmGet(strArrayKomokuTeigi, Split(st, "=")(0)) = "" Then
                        Select Case Split(st, "=")(0)
                            Case "開始レコード1", "開始レコード2", "開始レコード3",
                                    "終了レコード1", "終了レコード2", "終了レコード3",
                                    "明細当行数1", "明細当行数2", "明細当行数3"
                                GcSpreadGrid1(j, "設定").Value = 1
                            Case "出力範囲1"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.出力範囲1
                            Case "出力範囲2"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.出力範囲2
                            Case "出力範囲3"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.出力範囲3
                            Case "Excel出力列"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.Excel出力列
                            Case "１ページに複数の単価表を出力する"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.Is1ページ複数単価表
                            Case "未入力明細行は非表示にする"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.Is未入力明細非表示
                            Case "明細範囲1"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.明細範囲1
                            Case "PDF読込の表に行を合わせる"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.IsPDF読込の表に合わせる
                            Case "基本行数"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.明細行標準行数
                            Case "基本行高さ"
                                GcSpreadGrid1(j, "設定").Value = recTemplateProperty.明細行高さ初期値
                        End Select
                    Else
                        ' For 帳票種類 2, the check-style items are derived from 対象表, the
                        ' space-separated list Set_HozenData builds. With ' 内訳表 機械運転単価表', the
                        ' items whose names contain 内訳 or 機械 become True and the 標準 and 特別 items
                        ' become False. The tests run in the order 内訳, 標準, 特別, 機械, so a name
                        ' containing two of these words is decided by the earlier one.
                        If recTemplateProperty.帳票種類 = 2 Then
                            ' A Nothing 対象表 is replaced with an empty string so the Contains calls
                            ' below return False instead of throwing; the replacement is written
                            ' into recTemplateProperty itself.
                            If recTemplateProperty.対象表 Is Nothing Then
                                recTemplateProperty.対象表 = ""
                            End If
                            If Split(st, "=")(0).Contains("内訳") Then
                                If recTemplateProperty.対象表.Contains("内訳") Then
                                    GcSpreadGrid1(j, 2).Value = True
                                Else
                                    GcSpreadGrid1(j, 2).Value = False
                                End If
                            ElseIf Split(st, "=")(0).Contains("標準") Then
                                If recTemplateProperty.対象表.Contains("標準") Then
                                    GcSpreadGrid1(j, 2).Value = True
                                Else
                                    GcSpreadGrid1(j, 2).Value = False
                                End If
                            ElseIf Split(st, "=")(0).Contains("特別") Then
                                If recTemplateProperty.対象表.Contains("特別") Then
                                    GcSpreadGrid1(j, 2).Value = True
                                Else
                                    GcSpreadGrid1(j, 2).Value = False
                                End If
                            ElseIf Split(st, "=")(0).Contains("機械") Then
                                If recTemplateProperty.対象表.Contains("機械") Then
                                    GcSpreadGrid1(j, 2).Value = True
                                Else
                                    GcSpreadGrid1(j, 2).Value = False
                                End If
                            Else
                                gcSSSetei_Sub(strArrayKomokuTeigi, st, GcSpreadGrid1(j, 2).Value)
                            End If
                        Else
                            gcSSSetei_Sub(strArrayKomokuTeigi, st, GcSpreadGrid1(j, 2).Value)
                        End If
                    End If
                End If

                ' This step and the pattern-ID step below sit outside the non-blank check, so they
                ' also run for blank pieces. A blank piece has a single split part, so its note
                ' stays empty.
                If Split(st, "[:]").Count > 3 Then
                    GcSpreadGrid1(j, 3).Value = Split(st, "[:]")(3)
                End If

                If GcSpreadGrid1(j, 1).Value = "コード付替パターンID" Then
                    With GcSpreadGrid1(j, 3)
                        .Value = gcSSSetei_CodeTukekae(.Value, GcSpreadGrid1(j, 2).Value, dicコード付替)
                    End With
                End If

                ' j advances once per piece, so each row's position matches the piece's position
                ' in strKomoku, blanks included.
                j += 1
            Next

            GcSpreadGrid1.RowCount = j
            ' The No column already carries row numbers for filled rows, and the built-in row
            ' header is hidden.
            GcSpreadGrid1.RowHeader.IsVisible = False

            GcSpreadGrid1.AutoFitColumns()

            gcSSSetei_head = True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            gcSSSetei_head = False
        End Try

    End Function

    ''' <summary>
    ''' Chooses the value for one setting and writes it to strAtai. The item name is the text before
    ''' the first '='. The text between the first and second '=' is split on '[:]' into default
    ''' value, type and, for combobox types, the allowed list. The value PrmGet returns for the item
    ''' name from strArrayKomokuTeigi is used, unless a non-empty list exists and does not contain
    ''' it; then the entry's default is used. The function is declared without As, so its True or
    ''' False comes back as Object.
    ''' </summary>
    Private Function gcSSSetei_Sub(strArrayKomokuTeigi As String, strRec As String, ByRef strAtai As String)
        Try

            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData
            '項目名の取り出し
            Dim strKomoku As String = Split(strRec, "=")(0)
            ' Only the text between the first and second '=' is parsed, so a default value or list
            ' that itself contains '=' is cut short at that character.
            Dim strType As String = Split(Split(strRec, "=")(1), "[:]")(1)
            Dim strTypeList As String = ""
            Dim strTeigiAtai As String = clsStringData.PrmGet(strArrayKomokuTeigi, strKomoku)
            Dim strDefaultAtai As String = Split(Split(strRec, "=")(1), "[:]")(0)
            Dim CheckFLG As Boolean = False

            '定義で指定されているが、Comboboxでリスト上にない場合、エラーメッセージ。。。終了
            If Trim(LCase(strType)) = LCase("combobox") Then
                If Split(Split(strRec, "=")(1), "[:]").Count < 3 Then
                    MessageBox.Show("Comboboxのパラメータが不正です。⇒" & strRec)
                    Return False
                End If
                strTypeList = Split(Split(strRec, "=")(1), "[:]")(2)
            End If
            '定義指定がある場合、値のチェック。。。定義にないものなら、初期値へ。合致するものがある場合、その値をセット
            For Each st As String In Split(strTypeList, ",")
                strRec = st
                If strTeigiAtai.Trim = strRec.Trim Then
                    CheckFLG = True
                End If
            Next

            ' For '色=赤[:]ComboBox[:]赤,青', a defined value of '青' is kept, while '緑' falls back to
            ' the default '赤'. For a type with no list, the value PrmGet returned is used
            ' unchanged, empty or not.
            If strTypeList <> "" Then
                If CheckFLG = False Then
                    strAtai = strDefaultAtai
                Else
                    strAtai = strTeigiAtai
                End If
            Else
                strAtai = strTeigiAtai
            End If

            Return True
        Catch ex As Exception
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the 備考 text for the code pattern row as 'ID-パターン名_     rest'. It uses '未選択_     rest'
    ''' instead when strID is not a key of dicコード付替 or that entry has no パターン名. Each dictionary
    ''' entry is used late-bound, so it must support ContainsKey and string indexing. Any exception,
    ''' including a Nothing strID reaching Dictionary.ContainsKey, returns an empty string without
    ''' logging.
    ''' </summary>
    Public Function gcSSSetei_CodeTukekae(ByRef strMes As String, strID As String, dicコード付替 As Dictionary(Of String, Object)) As String
        Try

            ' Strips a prefix left by an earlier call so repeated calls do not stack prefixes. For
            ' '3-旧_     備考', the first '_' part '3-旧' is removed, then every '_', and then the
            ' spaces are trimmed, giving '備考'. With strID '5' and パターン名 '新' the result is '5-新_
            ' 備考'. Replace removes every occurrence of the prefix text, and every '_' in the rest
            ' is dropped as well.
            If Split(strMes, "_").Count > 1 Then
                strMes = Replace(strMes, Split(strMes, "_")(0), "")
                strMes = Replace(strMes, "_", "")
                strMes = Trim(strMes)
            End If
            If dicコード付替.ContainsKey(strID) AndAlso dicコード付替(strID).containskey("パターン名") = True Then
                strMes = strID & "-" & dicコード付替(strID)("パターン名") & "_     " & strMes
            Else
                strMes = "未選択" & "_     " & strMes
            End If
            Return strMes

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' グリッドの設定
    ''' </summary>
    ''' <param name="gcSSFieldKomoku"></param>
    ''' <param name="gcSSNiniKomoku"></param>
    ''' <remarks></remarks>
    Public Function gcSSSettei(ByRef gcSSFieldKomoku As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                               ByRef gcSSNiniKomoku As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                               ByRef strKomoku As String,
                               ByRef lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                               ByRef recTemplateProperty As TemplateProperty,
                               dic設定値 As Dictionary(Of String, Object)) As Boolean

        ' Configures the columns of the field grid and the optional-item grid, choosing the 型 and
        ' sheet-number combo lists from recTemplateProperty.帳票種類. The second argument given to
        ' gcss_TypeColumn here is the column name. gcSSSetei_Disp and Set_HozenData address cells
        ' by these same strings, such as セクション, フィールド名, 項目名 and 座標, so renaming a column here
        ' affects both.
        Try

            Dim strArrayKomokuTeigi As String = recTemplateProperty.設定情報
            Dim cl As New H2_Insatu_ViewModel
            Dim clPatern As New H2_Insatu_ViewModelPatern

            '列ヘッダーを設定する
            gcSSFieldKomoku.ColumnCount = 23
            ' Both grids are made wide enough before the columns are set up by index: the field
            ' grid gets 23 columns and the optional grid 9. After setup, the field grid is cut to
            ' i + 1 = 16 columns (0 座標取込 to 15 エクセル計算式), and the optional grid to 9 (0 座標取込 to 8
            ' エクセルシート番号).
            gcSSNiniKomoku.ColumnCount = 9

            ' i is advanced after each column, so each column's position follows from the order of
            ' these calls; inserting a column shifts every later one.
            Dim i As Integer = 0
            With cl
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "座標取込", "座標取込", "button", 60, Split("", ","))
                i = i + 1
                ' 項目ID and 項目値 are given width 0, and the loops near the end stop zero-width
                ' columns from being resized.
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "項目ID", "No", "Number", 0, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "セクション", "セクション", "ComboBox", 60, Split("表題,表題明細1,表題明細2,表題明細3,表題明細4,表題明細5,明細,表末1,表末2,表末3,表末4,表末5", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "フィールド名", "フィールド名", "Text", 120, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "項目名", "項目名", "ComboBox", 120, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "項目値", "項目値", "Text", 0, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "出力指定", "出力", "CheckBox", 50, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "出力条件", "出力条件", "ComboBox", 180, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "項目計算式", "項目計算式", "ComboBox", 180, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "置換情報", "置換情報", "Text", 100, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "座標", "座標", "Text", 50, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "枠", "枠", "ComboBox", 50, Split("1,2", ","))
                i = i + 1
                ' The 型 list depends on 帳票種類. 0 gets a shorter list without the 数値文字型 entries, 4
                ' gets the long list plus イメージ型, and every other value gets the long list.
                If recTemplateProperty.帳票種類 = 0 Then
                    .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "型", "型", "ComboBox", 80, Split("文字型,数値型,通貨型,日付型,日付文字型,日付文字型_和暦年度,日付文字型_西暦年度,日付文字型_和暦年月,日付文字型_西暦年月", ","))
                ElseIf recTemplateProperty.帳票種類 = 4 Then
                    .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "型", "型", "ComboBox", 80, Split("文字型,数値型,通貨型,数値文字型,数値文字型_カッコ_8,数値文字型_カッコ_9,数値文字型_カッコ_10,数値文字型_カッコ_11,数値文字型_カッコ_12,数値文字型_カッコ_13,数値文字型_カッコ_14,数値文字型_カッコ_15,日付型,日付文字型,日付文字型_和暦年度,日付文字型_西暦年度,日付文字型_和暦年月,日付文字型_和暦年月日,日付文字型_和暦年月日２,日付文字型_西暦年月,イメージ型", ","))
                Else
                    .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "型", "型", "ComboBox", 80, Split("文字型,数値型,通貨型,数値文字型,数値文字型_カッコ_8,数値文字型_カッコ_9,数値文字型_カッコ_10,数値文字型_カッコ_11,数値文字型_カッコ_12,数値文字型_カッコ_13,数値文字型_カッコ_14,数値文字型_カッコ_15,日付型,日付文字型,日付文字型_和暦年度,日付文字型_西暦年度,日付文字型_和暦年月,日付文字型_和暦年月日,日付文字型_和暦年月日２,日付文字型_西暦年月", ","))
                End If
                i = i + 1

                ' Sheet 2 is offered in the field grid only for 帳票種類 1 or 2.
                ' Set_HozenData_SheetNo_Check maps the chosen number to the matching 開始レコード,
                ' 終了レコード and 明細当行数 settings.
                If recTemplateProperty.帳票種類 = 1 OrElse recTemplateProperty.帳票種類 = 2 Then
                    .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "エクセルシート番号", "シート番号", "ComboBox", 50, Split("1,2", ","))
                Else
                    .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "エクセルシート番号", "シート番号", "ComboBox", 50, Split("1", ","))
                End If
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "経費項目名", "経費項目名", "Text", 150, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSFieldKomoku.Columns(i), "エクセル計算式", "エクセル計算式", "Text", 150, Split("", ","))


            End With

            gcSSFieldKomoku.ColumnCount = i + 1

            'ComboBoxを作成
            Dim ComboBoxCellType1 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
            ' These combo types are created after the With block, so they replace whatever cell
            ' type gcss_TypeColumn set for 項目名, 出力条件 and 項目計算式. Each is editable, so text not in
            ' its list can still be typed, and its ContentPath points at a member named 値.
            ComboBoxCellType1.IsEditable = True
            ComboBoxCellType1.ContentPath = "値"
            ComboBoxCellType1.IsEditable = True
            gcSSFieldKomoku.Columns("項目名").CellType = ComboBoxCellType1

            Dim ComboBoxCellType2 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
            ComboBoxCellType2.ContentPath = "値"
            ComboBoxCellType2.IsEditable = True

            Dim ComboBoxCellType3 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
            ComboBoxCellType3.ContentPath = "値"
            ComboBoxCellType3.IsEditable = True

            ' ComboBoxCellType3 goes to 出力条件 and ComboBoxCellType2 to 項目計算式.
            gcSSFieldKomoku.Columns("出力条件").CellType = ComboBoxCellType3
            gcSSFieldKomoku.Columns("項目計算式").CellType = ComboBoxCellType2

            i = 0
            With cl
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "座標取込", "座標取込", "button", 60, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "セクション", "属性", "ComboBox", 80, Split("基本情報,環境設定,追加項目", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "フィールド名", "フィールド名", "Text", 120, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "項目名", "項目名", "ComboBox", 100, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "項目値", "項目値", "Text", 120, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "出力指定", "出力", "CheckBox", 50, Split("", ","))
                i = i + 1
                .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "座標", "座標", "Text", 50, Split("", ","))
                i = i + 1
                If recTemplateProperty.帳票種類 = 0 Then
                    .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "型", "型", "ComboBox", 80, Split("文字型,数値型,通貨型,日付型,日付文字型,日付文字型_和暦年度,日付文字型_西暦年度,日付文字型_和暦年月,日付文字型_和暦年月日,日付文字型_和暦年月日２,日付文字型_西暦年月", ","))
                Else
                    .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "型", "型", "ComboBox", 80, Split("文字型,数値型,通貨型,数値文字型,日付型,日付文字型,日付文字型,日付文字型_和暦年度,日付文字型_西暦年度,日付文字型_和暦年月,日付文字型_和暦年月日,日付文字型_和暦年月日２,日付文字型_西暦年月", ","))
                End If
                i = i + 1
                If recTemplateProperty.帳票種類 = 1 Then
                    .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "エクセルシート番号", "シート番号", "ComboBox", 50, Split("1,2", ","))
                Else
                    .gcss_TypeColumn(gcSSNiniKomoku.Columns(i), "エクセルシート番号", "シート番号", "ComboBox", 50, Split("1", ","))
                End If


            End With

            ' The optional grid's 項目値 cells wrap and accept Enter, so a value can span several
            ' lines. gcSSSetei_Disp only splits records at '[改行]' followed by フィールド名 or セクション.
            Dim cellType As New GrapeCity.Windows.SpreadGrid.TextCellType
            cellType.TextWrapping = System.Windows.TextWrapping.Wrap
            cellType.Multiline = True
            cellType.AcceptsReturn = True

            gcSSNiniKomoku.Columns("項目値").CellType = cellType
            gcSSNiniKomoku.ColumnCount = i + 1

            '列ヘッダーの順番を取得する
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "項目ID")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "セクション")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "フィールド名")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "項目名")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "項目値")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "出力指定")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "出力条件")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "項目計算式")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "置換情報")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "座標")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "枠")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "型")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "エクセルシート番号")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "経費項目名")
            clPatern.set_DataFieldToColumn(gcSSFieldKomoku, "エクセル計算式")

            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "セクション")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "フィールド名")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "項目名")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "項目値")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "出力指定")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "型")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "座標")
            clPatern.set_DataFieldToColumn(gcSSNiniKomoku, "エクセルシート番号")

            ' Any column left at width 0, other than 型, is made non-resizable, so hidden columns
            ' such as 項目ID and 項目値 cannot be dragged open.
            For m As Integer = 0 To gcSSFieldKomoku.ColumnCount - 1
                If gcSSFieldKomoku.Columns(m).Width = 0 AndAlso gcSSFieldKomoku.Columns(m).Name <> "型" Then
                    gcSSFieldKomoku.Columns(m).CanUserResize = False
                End If
            Next
            For m As Integer = 0 To gcSSNiniKomoku.ColumnCount - 1
                If gcSSNiniKomoku.Columns(m).Width = 0 AndAlso gcSSNiniKomoku.Columns(m).Name <> "型" Then
                    gcSSNiniKomoku.Columns(m).CanUserResize = False
                End If
            Next
            gcSSSettei = True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            gcSSSettei = False
        End Try

    End Function

    ''' <summary>
    ''' フィールド情報、任意項目情報をグリッドに表示する
    ''' </summary>
    ''' <param name="gcSS"></param>
    ''' <param name="gcSSK">隠し用グリッド</param>
    ''' <param name="strKomoku"></param>
    ''' <param name="lstTemplateKomokuProperty"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="dic設定値"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function gcSSSetei_Disp(ByRef gcSS As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                    ByRef gcSSK As GrapeCity.Windows.SpreadGrid.GcSpreadGrid,
                    ByRef strKomoku As String,
                    ByRef lstTemplateKomokuProperty As List(Of TemplateKomokuProperty),
                    ByRef recTemplateProperty As TemplateProperty,
                    dic設定値 As Dictionary(Of String, Object),
                    dic定数 As Dictionary(Of String, Object),
                    ByRef dic基本項目 As Dictionary(Of String, String),
                    ByRef dic追加項目 As Dictionary(Of String, String),
                    lstU000_U040_Kijyun As List(Of Row_U000_U040),
                    lstU000_U040_Taisyo As List(Of Row_U000_U040)
                                ) As Boolean

        ' Rebuilds lstTemplateKomokuProperty from recTemplateProperty.設定情報 and shows it in two
        ' grids: table fields in gcSS, and items whose section ends up as 追加項目, 基本情報 or 環境設定 in
        ' gcSSK. Each stored record is matched by フィールド名 to a list entry, which is updated in
        ' place, or else added as new. Optional items take their values from dic基本項目 or dic追加項目,
        ' and table fields may compute theirs through H2_Insatu_Kansu. The value steps use the
        ' record's current 型, 枠, 出力条件, 置換情報, 経費項目名 and 項目計算式, which are re-read from the stored
        ' text only further down.
        Try
            Dim strArrayKomokuTeigi As String = recTemplateProperty.設定情報
            Dim clsStringData As New SkClasses.Common.SkStringMath.SkStringData
            Dim cl As New H2_Insatu_ViewModel
            Dim clsDic As New SkClasses.Common.Dictionary

            Dim intNO As Integer = 0
            Dim strNinni As String = ""
            Dim arrKomoku() As String
            Dim strNIniColums() As String
            ' Records are split only where '[改行]' is followed by セクション, the first key
            ' Set_HozenData writes for each record. For 'セクション=明細;項目値=a[改行]b[改行]セクション=表末1;...',
            ' the Replace doubles only the second marker. The split therefore yields two records,
            ' and the first keeps 'a[改行]b'.
            arrKomoku = Split(Replace(strArrayKomokuTeigi, "[改行]セクション", "[[改行]]セクション"), "[[改行]]")

            '任意項目の取出し
            If dic設定値.ContainsKey("任意登録項目") = True Then
                strNinni = CType(dic設定値("任意登録項目"), String)
            Else
                dic設定値.Add("任意登録項目", "")
                strNinni = ""
            End If
            ' 任意登録項目 is split the same way, at '[改行]フィールド名', which matches the strNini records
            ' Set_HozenData writes, each starting with フィールド名=.
            strNIniColums = Split(Replace(strNinni, "[改行]フィールド名", "[[改行]]フィールド名"), "[[改行]]")

            '帳票定義のフィールド情報の取出し
            Dim dic帳票定義TemplateKomokuProperty As New Dictionary(Of String, String)
            For Each st As String In strNIniColums
                Dim recTemplateKomokuProperty As New TemplateKomokuProperty
                Dim strフィールド名 As String = clsStringData.PrmGet(st, "フィールド名")
                If (String.IsNullOrWhiteSpace(strフィールド名) = False And dic帳票定義TemplateKomokuProperty.ContainsKey(strフィールド名) = False) Then
                    dic帳票定義TemplateKomokuProperty.Add(strフィールド名, "項目名=" & clsStringData.PrmGet(st, "項目名") & ";項目値=" & clsStringData.PrmGet(st, "項目値") & ";属性=" & clsStringData.PrmGet(st, "属性"))
                End If
            Next
            For Each st As String In arrKomoku
                Dim strフィールド名 As String
                Dim recTemplateKomokuProperty As New TemplateKomokuProperty
                strフィールド名 = clsStringData.PrmGet(st, "フィールド名")
                ' A record missing either フィールド名 or セクション is skipped entirely: it gets no 項目ID and
                ' is neither updated nor added.
                If (strフィールド名 = "") Or clsStringData.PrmGet(st, "セクション") = "" Then
                Else
                    ' s is a lazy query over lstTemplateKomokuProperty. One match means the
                    ' existing object is reused and edited in place. Two or more show a message;
                    ' the fresh record is then filled but never added, because s.Count is not 0 at
                    ' the end. No match means a new record, which is appended at the end.
                    Dim s = lstTemplateKomokuProperty.Where(Function(c) (c.フィールド名) = strフィールド名)
                    If s.Count <> 0 Then
                        If s.Count = 1 Then
                            recTemplateKomokuProperty = s.First
                        Else
                            MessageBox.Show("項目プロパティーまたは、dic帳票定義の値が不正です")
                        End If
                    End If

                    ' 項目ID numbers the kept records from 1 in the order they appear in 設定情報, so
                    ' three valid records get 1, 2 and 3 even when records between them were
                    ' skipped.
                    intNO += 1
                    recTemplateKomokuProperty.項目ID = intNO
                    recTemplateKomokuProperty.セクション = clsStringData.PrmGet(st, "セクション")
                    recTemplateKomokuProperty.フィールド名 = clsStringData.PrmGet(st, "フィールド名")
                    recTemplateKomokuProperty.項目名 = clsStringData.PrmGet(st, "項目名")
                    recTemplateKomokuProperty.項目値 = clsStringData.PrmGet(st, "項目値")
                    recTemplateKomokuProperty.エクセルシート番号 = clsStringData.PrmGet(st, "エクセルシート番号")

                    Dim strKomokuNaiyou As String = ""
                    Dim strKomokuZokusei As String = ""

                    ' Items in these four sections take their value from the shared item
                    ' dictionaries rather than from the template. Their セクション is replaced by the
                    ' stored 属性, which decides which grid they land in.
                    If recTemplateKomokuProperty.セクション = "任意項目" Or recTemplateKomokuProperty.セクション = "基本情報" Or recTemplateKomokuProperty.セクション = "環境設定" Or recTemplateKomokuProperty.セクション = "追加項目" Then

                        ' An item with no 項目名 is keyed and labelled by its フィールド名. dic基本項目 is
                        ' checked before dic追加項目, so a key present in both takes its value and 属性
                        ' from dic基本項目.
                        Dim key = recTemplateKomokuProperty.項目名
                        If key = "" Then
                            key = recTemplateKomokuProperty.フィールド名
                            recTemplateKomokuProperty.項目名 = key
                        End If
                        If dic基本項目.ContainsKey(recTemplateKomokuProperty.項目名) = True Or dic追加項目.ContainsKey(recTemplateKomokuProperty.項目名) = True Then
                            If dic基本項目.ContainsKey(key) Then
                                strKomokuNaiyou = clsStringData.PrmGet(dic基本項目(key), "項目値")
                                strKomokuZokusei = clsStringData.PrmGet(dic基本項目(key), "属性")
                            Else
                                strKomokuNaiyou = clsStringData.PrmGet(dic追加項目(key), "項目値")
                                strKomokuZokusei = clsStringData.PrmGet(dic追加項目(key), "属性")
                            End If
                        Else
                            ' An unknown key is registered in the caller's dic追加項目 with an empty
                            ' value and 属性=追加項目, so the item is shown in gcSSK and later calls
                            ' find it there.
                            dic追加項目.Add(key, "フィールド名=" & recTemplateKomokuProperty.フィールド名 & ";項目名=" & recTemplateKomokuProperty.項目名 & ";項目値=" & ";属性=追加項目")
                            strKomokuNaiyou = ""
                            strKomokuZokusei = "追加項目"
                        End If

                        '出力会社名”の出力指定は　”無効にする”のとき、値を空欄にする
                        If recTemplateKomokuProperty.項目名 = "出力会社名" Then
                            If dic定数.ContainsKey("出力会社名出力指定") = True Then
                                If dic定数("出力会社名出力指定") = "無効にする" Then
                                    strKomokuNaiyou = ""
                                End If
                            End If
                        End If

                        recTemplateKomokuProperty.項目値 = strKomokuNaiyou
                        recTemplateKomokuProperty.セクション = strKomokuZokusei
                    Else

                        ' For table fields, dic定数 receives under 枠 the record's current 枠. This is
                        ' the value a reused list entry already held, or the
                        ' TemplateKomokuProperty initial value for a new record, because 枠 is
                        ' re-read from the stored record only further down.
                        Dim x_kansu As New H2_Insatu_Kansu(dic定数, 0, "")
                        clsDic.ValueSet(dic定数, "枠", recTemplateKomokuProperty.枠)

                        ' strKomokuNaiyou is passed to x_kansu.経費_値の取得 for the expense item. It is
                        ' then cleared when dic定数 has a 金抜き出力指定 entry whose late-bound Contains
                        ' finds 金額.
                        If recTemplateKomokuProperty.経費項目名.Length > 0 Then
                            x_kansu.経費_値の取得(strKomokuNaiyou, recTemplateKomokuProperty.経費項目名, recTemplateKomokuProperty.型)

                            If dic定数.ContainsKey("金抜き出力指定") Then
                                If dic定数("金抜き出力指定").contains("金額") Then
                                    strKomokuNaiyou = ""
                                End If
                            End If

                            recTemplateKomokuProperty.項目値 = strKomokuNaiyou

                        End If

                        ' Formula handling runs only for 帳票種類 0. For other kinds, an item with a
                        ' formula only goes through the 金抜き check below.
                        If recTemplateKomokuProperty.項目計算式.Length > 0 Then
                            If recTemplateProperty.帳票種類 = 0 Then
                                Select Case Trim(recTemplateKomokuProperty.項目計算式)
                                    Case LCase(StrConv("表紙ページ番号", VbStrConv.Wide)), "標準_表題ページ_ハイフン"
                                        'ページ番号出力指定が”無効にする”のとき、値を空欄にする
                                        Dim bln表紙ページ番号 As Boolean
                                        If dic定数.ContainsKey("ページ番号出力指定") = True Then
                                            If dic定数("ページ番号出力指定") = "無効にする" Then
                                                bln表紙ページ番号 = False
                                            Else
                                                bln表紙ページ番号 = True
                                            End If
                                        Else
                                            bln表紙ページ番号 = True
                                        End If
                                        If bln表紙ページ番号 = True Then
                                            Select Case Trim(recTemplateKomokuProperty.項目計算式)
                                                Case LCase(StrConv("表紙ページ番号", VbStrConv.Wide))
                                                    strKomokuNaiyou = clsDic.ValueGet(dic定数, "ページ番号", "")
                                                ' The hyphen formula yields '-', which ChikanJyoho
                                                ' may rewrite when the record carries 置換情報.
                                                Case "標準_表題ページ_ハイフン"
                                                    strKomokuNaiyou = "-"

                                                    Dim x_hyoji As New H2_Insatu_ViewModelHyoji
                                                    If recTemplateKomokuProperty.置換情報.Length > 0 Then
                                                        strKomokuNaiyou = x_hyoji.ChikanJyoho(recTemplateKomokuProperty, strKomokuNaiyou, strKomokuNaiyou, "", True)
                                                    End If
                                            End Select
                                        Else
                                            strKomokuNaiyou = ""

                                        End If

                                        recTemplateKomokuProperty.項目値 = strKomokuNaiyou
                                    Case "標準_表題ページ_ハイフン"
                                        recTemplateKomokuProperty.項目値 = strKomokuNaiyou
                                    Case "標準_表紙_工事名(点在)", "標準_表紙_工事合計(点在)"
                                        ' The 点在 formulas are handed to SyuturyokuKomokuKeisan
                                        ' with both U000_U040 lists, recTemplateProperty and the
                                        ' record itself.
                                        x_kansu.SyuturyokuKomokuKeisan(recTemplateKomokuProperty.項目計算式, lstU000_U040_Kijyun, lstU000_U040_Taisyo, Nothing, Nothing, Nothing, recTemplateProperty, recTemplateKomokuProperty, "", strKomokuNaiyou, "")

                                    Case Else
                                        ' Formulas containing 神奈川 are checked first, then formulas
                                        ' containing 定数_; for that test both sides are trimmed,
                                        ' converted to wide characters and lower-cased. Only after
                                        ' these are the 積算 prefixes tried.
                                        If Trim(recTemplateKomokuProperty.項目計算式).Contains("神奈川") Then
                                            x_kansu.SyuturyokuKomokuKeisan_神奈川(recTemplateKomokuProperty, recTemplateKomokuProperty.項目計算式, lstU000_U040_Kijyun, recTemplateKomokuProperty.項目値)
                                        Else

                                            If LCase(StrConv(Trim(recTemplateKomokuProperty.項目計算式), VbStrConv.Wide)).Contains(LCase(StrConv("定数_", VbStrConv.Wide))) = True Then
                                                recTemplateKomokuProperty.項目値 = x_kansu.定数(Trim(recTemplateKomokuProperty.項目計算式))
                                            ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価パターン名_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_歩掛年度_月_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価適用日_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価地区_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価詳細設定_単価の種類_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価詳細設定_単価名_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_経費区分名_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_施工パッケージ基準名_積算") _
                                             Or recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_週休２日の補正_積算") Then

                                                Dim retc As Integer
                                                ' Only the last character of the formula is parsed
                                                ' as the slot number, and it is reduced by 1 to a
                                                ' zero-based index. '標準_表紙_単価地区_積算2' calls
                                                ' 標準_表紙_単価適用日_地区_積算 with index 1 and '単価地区', and
                                                ' '…積算12' is read as 2. A last character that is not
                                                ' a digit shows the unsupported-formula message.
                                                ' Every call uses the first row of
                                                ' lstU000_U040_Kijyun, so an empty list throws and
                                                ' the method returns False.
                                                If Integer.TryParse(recTemplateKomokuProperty.項目計算式.Substring(recTemplateKomokuProperty.項目計算式.Length - 1), retc) = True Then
                                                    retc = retc - 1
                                                    If recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価パターン名_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_単価パターン名_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc)

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_歩掛年度_月_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_歩掛年度_月_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc)

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価適用日_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_単価適用日_地区_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc, "単価適用日")

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価地区_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_単価適用日_地区_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc, "単価地区")

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価詳細設定_単価の種類_積算") Or
                                                        recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_単価詳細設定_単価名_積算") Then

                                                        Dim str取得 As String = ""
                                                        ' Both 単価詳細設定 formulas share one call. The word
                                                        ' passed selects what is fetched: 単価の種類 when the
                                                        ' formula contains '_単価の種類_', otherwise 単価名.
                                                        If recTemplateKomokuProperty.項目計算式.Contains("_単価の種類_") Then
                                                            str取得 = "単価の種類"
                                                        Else
                                                            str取得 = "単価名"
                                                        End If
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_単価詳細設定_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc, str取得)

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_経費区分名_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_経費区分名_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc)

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_施工パッケージ基準名_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_施工パッケージ基準名_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc)

                                                    ElseIf recTemplateKomokuProperty.項目計算式.StartsWith("標準_表紙_週休２日の補正_積算") Then
                                                        recTemplateKomokuProperty.項目値 = x_kansu.標準_表紙_週休２日の補正_積算(lstU000_U040_Kijyun.First.U000_L000_設計書No.Value, retc)

                                                    End If
                                                Else
                                                    MessageBox.Show("表紙では対応していない項目計算式です⇒" & recTemplateKomokuProperty.項目計算式)
                                                End If
                                            Else
                                                MessageBox.Show("表紙では対応していない項目計算式です⇒" & recTemplateKomokuProperty.項目計算式)
                                            End If
                                        End If
                                End Select
                            End If

                            ' An item whose 項目名 appears anywhere inside the 金抜き出力指定 text is
                            ' blanked, whatever the 帳票種類, provided it has a formula.
                            If dic定数.ContainsKey("金抜き出力指定") = True Then
                                If dic定数("金抜き出力指定").contains(recTemplateKomokuProperty.項目名) = True Then
                                    recTemplateKomokuProperty.項目値 = ""
                                End If
                            End If
                        End If
                    End If

                    ' With 出力条件 '0出力しない', a value that trims to exactly '0' is cleared; '0.0' or
                    ' '00' is kept.
                    Select Case recTemplateKomokuProperty.出力条件
                        Case "0出力しない"
                            If recTemplateKomokuProperty.項目値.Trim = "0" Then
                                recTemplateKomokuProperty.項目値 = ""
                            End If
                    End Select

                    Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath
                    strKomokuNaiyou = recTemplateKomokuProperty.項目値
                    ' For a 型 beginning with 日付文字型, the text after the first '_' (和暦年度 for
                    ' 日付文字型_和暦年度) is handed to 日付文字列 together with the value; plain 日付文字型 leaves
                    ' the value untouched. Every other type goes through KeywordHenkanToKey,
                    ' whereas Set_HozenData applies KeywordHenkanToWord to optional-item values
                    ' when saving.
                    If Split(recTemplateKomokuProperty.型, "_")(0) = "日付文字型" Then
                        Dim IE As String
                        If Split(recTemplateKomokuProperty.型, "_").Count > 1 Then
                            IE = Split(recTemplateKomokuProperty.型, "_")(1)
                            clsStringData.日付文字列(IE, strKomokuNaiyou)
                        End If
                    Else
                        strKomokuNaiyou = clsStringData.KeywordHenkanToKey(strKomokuNaiyou)
                    End If
                    recTemplateKomokuProperty.項目値 = strKomokuNaiyou

                    ' A record with no 出力指定 defaults to 'True'. One whose 出力指定 compares equal to
                    ' False has its value cleared.
                    If clsStringData.PrmGet(st, "出力指定") = "" Then
                        recTemplateKomokuProperty.出力指定 = "True"
                    Else
                        recTemplateKomokuProperty.出力指定 = clsStringData.PrmGet(st, "出力指定")
                    End If
                    If recTemplateKomokuProperty.出力指定 = False Then
                        recTemplateKomokuProperty.項目値 = ""
                    End If

                    ' Each numeric setting that PrmGet does not return as a number, including a
                    ' missing one, becomes 0 instead of raising a conversion error.
                    If IsNumeric(clsStringData.PrmGet(st, "ページ")) = False Then
                        recTemplateKomokuProperty.ページ = 0
                    Else
                        recTemplateKomokuProperty.ページ = clsStringData.PrmGet(st, "ページ")
                    End If
                    recTemplateKomokuProperty.出力条件 = clsStringData.PrmGet(st, "出力条件")
                    recTemplateKomokuProperty.項目計算式 = clsStringData.PrmGet(st, "項目計算式")
                    recTemplateKomokuProperty.置換情報 = clsStringData.PrmGet(st, "置換情報")
                    recTemplateKomokuProperty.座標 = clsStringData.PrmGet(st, "座標")

                    If IsNumeric(clsStringData.PrmGet(st, "テーブルID")) = False Then
                        recTemplateKomokuProperty.テーブルID = 0
                    Else
                        recTemplateKomokuProperty.テーブルID = clsStringData.PrmGet(st, "テーブルID")
                    End If
                    If IsNumeric(clsStringData.PrmGet(st, "フィールドID")) = False Then
                        recTemplateKomokuProperty.フィールドID = 0
                    Else
                        recTemplateKomokuProperty.フィールドID = clsStringData.PrmGet(st, "フィールドID")
                    End If
                    If IsNumeric(clsStringData.PrmGet(st, "枠")) = False Then
                        recTemplateKomokuProperty.枠 = 0
                    Else
                        recTemplateKomokuProperty.枠 = clsStringData.PrmGet(st, "枠")
                    End If
                    recTemplateKomokuProperty.型 = clsStringData.PrmGet(st, "型")
                    recTemplateKomokuProperty.コントロール = clsStringData.PrmGet(st, "コントロール")
                    recTemplateKomokuProperty.経費項目名 = clsStringData.PrmGet(st, "経費項目名")
                    strKomokuNaiyou = clsStringData.PrmGet(st, "エクセル計算式")
                    ' '[セミコロン]' is turned back into ';', undoing the escape Set_HozenData applies
                    ' so that a ';' inside an Excel formula is not read as a pair separator. A
                    ' stored '=IF(A1>0[セミコロン]1[セミコロン]0)' becomes '=IF(A1>0;1;0)'.
                    recTemplateKomokuProperty.エクセル計算式 = strKomokuNaiyou.Replace("[セミコロン]", ";")
                    If IsNumeric(clsStringData.PrmGet(st, "方向")) = False Then
                        recTemplateKomokuProperty.方向 = 0
                    Else
                        recTemplateKomokuProperty.方向 = clsStringData.PrmGet(st, "方向")
                    End If

                    If IsNumeric(clsStringData.PrmGet(st, "開始")) = False Then
                        recTemplateKomokuProperty.開始 = 0
                    Else
                        recTemplateKomokuProperty.開始 = clsStringData.PrmGet(st, "開始")
                    End If

                    If IsNumeric(clsStringData.PrmGet(st, "終了")) = False Then
                        recTemplateKomokuProperty.終了 = 0
                    Else
                        recTemplateKomokuProperty.終了 = clsStringData.PrmGet(st, "終了")
                    End If

                    If IsNumeric(clsStringData.PrmGet(st, "明細当行数")) = False Then
                        recTemplateKomokuProperty.明細当行数 = 0
                    Else
                        recTemplateKomokuProperty.明細当行数 = clsStringData.PrmGet(st, "明細当行数")
                    End If

                    If IsNumeric(clsStringData.PrmGet(st, "次ページへのステップ")) = False Then
                        recTemplateKomokuProperty.次ページへのステップ = 0
                    Else
                        recTemplateKomokuProperty.次ページへのステップ = clsStringData.PrmGet(st, "次ページへのステップ")
                    End If
                    If IsNumeric(clsStringData.PrmGet(st, "出力方法")) = False Then
                        recTemplateKomokuProperty.出力方法 = 0
                    Else
                        recTemplateKomokuProperty.出力方法 = clsStringData.PrmGet(st, "出力方法")
                    End If

                    ' Only records that had no match are appended. Reused entries are already in
                    ' the list, and records with several matches are left out.
                    If s.Count = 0 Then
                        lstTemplateKomokuProperty.Add(recTemplateKomokuProperty)
                    End If

                End If
            Next

            ' The 経費項目名 column offers the rows of lstU000_U040_Kijyun that have a non-empty
            ' expense variable name, shown through that member. The combo is editable, so other
            ' names can still be typed.
            Dim dic経費項目 = lstU000_U040_Kijyun.Where(Function(a) a.U040_A020_ユーザー集計区分_経費明細_変数名 <> "").ToList
            Dim cmb経費項目名 As New GrapeCity.Windows.SpreadGrid.ComboBoxCellType()
            cmb経費項目名.IsEditable = True
            cmb経費項目名.ContentPath = "U040_A020_ユーザー集計区分_経費明細_変数名"
            cmb経費項目名.ItemsSource = dic経費項目
            gcSS.Columns("経費項目名").CellType = cmb経費項目名
            ' Table fields are ordered by セクション, then ページ, 項目名 and 枠, so sections appear in sorted
            ' order rather than in the order of the セクション combo list. When nothing qualifies,
            ' ItemsSource is not assigned and the grid keeps what it showed before.
            Dim grfield = lstTemplateKomokuProperty.Where(Function(c) c.セクション <> "追加項目" And c.セクション <> "基本情報" And c.セクション <> "環境設定").OrderBy(Function(c) c.セクション).ThenBy(Function(c) c.ページ).ThenBy(Function(c) c.項目名).ThenBy(Function(c) c.枠)
            If grfield.Count > 0 Then
                gcSS.ItemsSource = grfield.ToList
            End If

            ' Optional items are ordered by 座標, descending. As with gcSS, an empty result leaves
            ' gcSSK's ItemsSource unchanged.
            Dim grNini = lstTemplateKomokuProperty.Where(Function(c) c.セクション = "追加項目" Or c.セクション = "基本情報" Or c.セクション = "環境設定").OrderByDescending(Function(c) c.座標)
            If grNini.Count > 0 Then
                gcSSK.ItemsSource = grNini.ToList
            End If

            gcSSSetei_Disp = True

        Catch ex As Exception
            ' When an exception ends the loop, entries edited or appended before it stay in
            ' lstTemplateKomokuProperty and dic追加項目.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            gcSSSetei_Disp = False
        End Try
    End Function

    ''' <summary>
    ''' フィールド情報の取込 forstep4
    ''' </summary>
    ''' <param name="GcSSFiledKomoku"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFiledName(ByVal GcSSFiledKomoku As Object, ByVal GcSSNiniKomoku As Object) As String
        ' Returns every フィールド名 that occurs more than once across the two grids, writing each extra
        ' occurrence followed by ';'. Field-grid names are registered first, so a name used once
        ' in each grid is reported once, and a name used three times is reported twice. For
        ' field-grid names A, B, A and optional-grid name B the result is 'A;B;'; with no
        ' duplicates it is an empty string. Empty and Nothing names are ignored, and both grids
        ' are accessed late-bound.
        Dim strKomk As String = ""

        ' フィールド情報の フィールド名　重複チェック 
        Dim dic設定値Chk As New Dictionary(Of String, Object)
        For i As Object = 0 To GcSSFiledKomoku.rowcount - 1
            If GcSSFiledKomoku(i, "フィールド名").value IsNot Nothing AndAlso GcSSFiledKomoku(i, "フィールド名").value <> "" Then
                If dic設定値Chk.ContainsKey(GcSSFiledKomoku(i, "フィールド名").value) = True Then
                    strKomk += GcSSFiledKomoku(i, "フィールド名").value & ";"
                Else
                    dic設定値Chk.Add(GcSSFiledKomoku(i, "フィールド名").value, "GcSSFiledKomoku")
                End If
            End If
        Next

        '任意項目名の重複チェック
        For i As Object = 0 To GcSSNiniKomoku.rowcount - 1
            If GcSSNiniKomoku(i, "フィールド名").value IsNot Nothing AndAlso GcSSNiniKomoku(i, "フィールド名").value <> "" Then
                If dic設定値Chk.ContainsKey(GcSSNiniKomoku(i, "フィールド名").value) = True Then
                    strKomk += GcSSNiniKomoku(i, "フィールド名").value & ";"
                Else
                    dic設定値Chk.Add(GcSSNiniKomoku(i, "フィールド名").value, "GcSSNiniKomoku")
                End If
            End If
        Next

        Return strKomk
    End Function
    ''' <summary>
    ''' 保存時のデータ設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Set_HozenData(strMode As String, ByRef dic帳票定義 As Dictionary(Of String, Object), ByRef dic設定値 As Dictionary(Of String, Object), gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, gcssH As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, gcssK As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, recTemplateProperty As TemplateProperty) As Boolean
        ' Serialises the three editing grids back into recTemplateProperty and the caller's
        ' dictionaries. gcssH becomes 定義情報 as 'name=value;' pairs, gcssK and gcss become the
        ' '[改行]'-joined records of 設定情報, and the optional values go to 任意登録項目. The header pass
        ' must run first, because it copies the per-sheet start, end and rows-per-item settings
        ' into recTemplateProperty, and Set_HozenData_SheetNo_Check reads them while the records
        ' are written.
        Dim strTeigi As String
        Dim strSettei As String
        Try

            Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath
            Dim clsDic As New SkClasses.Common.Dictionary
            Dim strNini As String

            strSettei = ""
            ' 対象表 is reset before the header rows append to it, so saving twice does not repeat
            ' entries.
            recTemplateProperty.対象表 = ""

            ' 表題項目
            ' コントロール項目　gcssH
            For i As Integer = 0 To gcssH.RowCount - 1
                If Not gcssH(i, "項目名").Value Is Nothing Then
                    ' For 帳票種類 2, each header row whose name contains 内訳, 標準, 特別 or 機械 and whose
                    ' 設定 equals 'True' appends a fixed label. With 内訳 and 機械 on, 対象表 becomes ' 内訳表
                    ' 機械運転単価表', which gcSSSetei_head reads back with the same Contains tests.
                    If recTemplateProperty.帳票種類 = 2 Then
                        If gcssH(i, "項目名").Value.Contains("内訳") = True AndAlso gcssH(i, "設定").Value = "True" Then
                            recTemplateProperty.対象表 += " 内訳表"
                        ElseIf gcssH(i, "項目名").Value.Contains("標準") = True AndAlso gcssH(i, "設定").Value = "True" Then
                            recTemplateProperty.対象表 += " 標準単価表"
                        ElseIf gcssH(i, "項目名").Value.Contains("特別") = True AndAlso gcssH(i, "設定").Value = "True" Then
                            recTemplateProperty.対象表 += " 特別単価表"
                        ElseIf gcssH(i, "項目名").Value.Contains("機械") = True AndAlso gcssH(i, "設定").Value = "True" Then
                            recTemplateProperty.対象表 += " 機械運転単価表"
                        End If
                    End If

                    ' Each header row adds 'name=value;' to strSettei, so two rows give 'A=1;B=2;'
                    ' with a trailing separator; a Nothing 設定 is concatenated as empty text.
                    strSettei += gcssH(i, "項目名").Value & "=" & gcssH(i, "設定").Value & ";"
                    ' Names are matched with Contains. The sheet 1 settings are copied for 帳票種類 1
                    ' and 2; those for sheets 2 and 3, 出力範囲2/3 and Excel出力列 are copied only for
                    ' 帳票種類 1.
                    If recTemplateProperty.帳票種類 = 1 Or recTemplateProperty.帳票種類 = 2 Then
                        If gcssH(i, "項目名").Value.Contains("出力範囲1") = True Then
                            recTemplateProperty.出力範囲1 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("開始レコード1") = True Then
                            recTemplateProperty.開始レコード1 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("終了レコード1") = True Then
                            recTemplateProperty.終了レコード1 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("明細当行数1") = True Then
                            recTemplateProperty.明細当行数1 = gcssH(i, "設定").Value
                        End If

                    End If
                    If recTemplateProperty.帳票種類 = 1 Then
                        If gcssH(i, "項目名").Value.Contains("出力範囲2") = True Then
                            recTemplateProperty.出力範囲2 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("出力範囲3") = True Then
                            recTemplateProperty.出力範囲3 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("Excel出力列") = True Then
                            recTemplateProperty.Excel出力列 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("開始レコード2") = True Then
                            recTemplateProperty.開始レコード2 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("終了レコード2") = True Then
                            recTemplateProperty.終了レコード2 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("明細当行数2") = True Then
                            recTemplateProperty.明細当行数2 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("開始レコード3") = True Then
                            recTemplateProperty.開始レコード3 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("終了レコード3") = True Then
                            recTemplateProperty.終了レコード3 = gcssH(i, "設定").Value
                        End If
                        If gcssH(i, "項目名").Value.Contains("明細当行数3") = True Then
                            recTemplateProperty.明細当行数3 = gcssH(i, "設定").Value
                        End If
                    End If
                End If
            Next


            ' 任意項目の取出し　コントロール項目　gcss
            strNini = ""
            ' Optional rows with an empty フィールド名 are skipped. Each kept row adds a strTeigi record
            ' with an empty 項目値 and テーブルID=20, while the real value goes only into strNini.
            ' Records are joined with '[改行]', and the last key of a strTeigi record, エクセルシート番号,
            ' has no trailing ';'.
            strTeigi = ""
            For i As Integer = 0 To gcssK.RowCount - 1
                If gcssK(i, "フィールド名").Value = "" Then
                Else
                    If strTeigi <> "" Then
                        strTeigi = strTeigi & "[改行]"
                    End If
                    If strNini <> "" Then
                        strNini = strNini & "[改行]"
                    End If
                    strTeigi = strTeigi & "セクション=" & gcssK(i, "セクション").Value & ";"
                    strTeigi = strTeigi & "テーブルID=20" & ";"
                    strTeigi = strTeigi & "フィールド名=" & gcssK(i, "フィールド名").Value & ";"
                    strTeigi = strTeigi & "項目名=" & gcssK(i, "項目名").Value & ";"
                    strNini = strNini & "フィールド名=" & gcssK(i, "フィールド名").Value & ";"
                    strNini = strNini & "項目名=" & gcssK(i, "項目名").Value & ";"
                    Dim dm As String = gcssK(i, "項目値").Value
                    '日付文字型ならば　年中の文字を除く（定義IDOだけかもしれないが）
                    If Split(gcssK(i, "型").Value, "_")(0) = "日付文字型" Then
                        ' A fiscal-year item is stored as a date. For example, "平成30年度"
                        ' becomes "30", then 30 + 1988 = 2018, then "2018/4/1". Because 1988
                        ' is numeric, + adds rather than concatenates. The rule also applies
                        ' when the item name contains 年度 and the type is not _西暦年度.
                        If (gcssK(i, "項目名").Value.contains("年度") = True AndAlso Not (Split(gcssK(i, "型").Value, "_").Count > 1 AndAlso Split(gcssK(i, "型").Value, "_")(1) = "西暦年度")) Or (Split(gcssK(i, "型").Value, "_").Count > 1 AndAlso Split(gcssK(i, "型").Value, "_")(1) = "和暦年度") Then
                            Dim intOffset As Integer = 1988
                            ' A value containing 令和 uses 2018 instead, so '令和3年度' becomes '3' and
                            ' then '2021/4/1'. A value still not numeric after the removals, such
                            ' as '3年', is saved as it is.
                            If InStr(dm, "令和") > 0 Then intOffset = 2018
                            dm = Replace(dm, "年度", "")
                            dm = Replace(dm, "平成", "")
                            dm = Replace(dm, "令和", "")
                            If IsNumeric(dm) = True Then
                                dm = Trim(CInt(dm + intOffset)) & "/4/1"
                            End If
                        ElseIf Split(gcssK(i, "型").Value, "_").Count > 1 AndAlso Split(gcssK(i, "型").Value, "_")(1) = "西暦年度" Then
                            dm = Replace(dm, "年度", "")
                            If IsNumeric(dm) = True Then
                                dm = Trim(dm) & "/4/1"
                            End If
                        End If
                    End If

                    ' Every optional value, converted or not, passes through KeywordHenkanToWord
                    ' before it is stored in strNini.
                    dm = New SkClasses.Common.SkStringMath.SkStringData().KeywordHenkanToWord(dm)
                    strTeigi = strTeigi & "項目値=;"
                    strNini = strNini & "項目値=" & dm & ";"
                    strTeigi = strTeigi & "出力指定=" & gcssK(i, "出力指定").Value & ";"
                    strTeigi = strTeigi & "座標=" & gcssK(i, "座標").Value & ";"

                    Dim intX As Integer = 0
                    Dim intY As Integer = 0
                    Dim intMeisaiAtari = 0
                    ' For optional items the sheet check runs only when 座標 is filled in, and its
                    ' outputs are not written into the record. A failed check shows a message, but
                    ' the row is still saved.
                    If Trim(gcssK(i, "座標").Value) <> "" Then
                        If Not Set_HozenData_SheetNo_Check(i, recTemplateProperty, gcssK, intX, intY, intMeisaiAtari) Then
                            MessageBox.Show("シート番号のチェック又は追加に失敗しました")
                        End If
                    End If

                    strTeigi = strTeigi & "型=" & gcssK(i, "型").Value & ";"
                    strTeigi = strTeigi & "エクセルシート番号=" & gcssK(i, "エクセルシート番号").Value
                End If
            Next

            ' 表内項目　のセット
            For i As Integer = 0 To gcss.RowCount - 1
                ' Table rows are saved only when セクション is non-blank. Trim turns a Nothing section
                ' into an empty string, so such rows are skipped as well.
                If Trim(gcss(i, "セクション").Value) <> "" Then
                    If strTeigi <> "" Then
                        strTeigi = strTeigi & "[改行]"
                    End If
                    strTeigi = strTeigi & "セクション=" & gcss(i, "セクション").Value & ";"
                    strTeigi = strTeigi & "フィールド名=" & gcss(i, "フィールド名").Value & ";"
                    ' A missing 項目名 is written back into the grid as '[テキスト]' before serialising,
                    ' so the Contains tests below never see Nothing.
                    If gcss(i, "項目名").Value Is Nothing Then
                        gcss(i, "項目名").Value = "[テキスト]"
                    End If
                    strTeigi = strTeigi & "項目名=" & gcss(i, "項目名").Value & ";"
                    strTeigi = strTeigi & "項目値=" & ";"
                    strTeigi = strTeigi & "出力指定=" & gcss(i, "出力指定").Value & ";"

                    strTeigi = strTeigi & "出力条件=" & gcss(i, "出力条件").Value & ";"
                    strTeigi = strTeigi & "項目計算式=" & gcss(i, "項目計算式").Value & ";"

                    strTeigi = strTeigi & "置換情報=" & gcss(i, "置換情報").Value & ";"
                    strTeigi = strTeigi & "座標=" & gcss(i, "座標").Value & ";"

                    Dim rsID As Integer
                    ' テーブルID is 205 when 項目名 contains テキスト, 経費項目 or 基本項目, and 240 otherwise. The
                    ' '[テキスト]' default above therefore gives 205.
                    If gcss(i, "項目名").Value.contains("テキスト") = False _
                        And gcss(i, "項目名").Value.contains("経費項目") = False _
                        And gcss(i, "項目名").Value.contains("基本項目") = False Then
                        rsID = 240
                    Else
                        rsID = 205
                    End If

                    strTeigi = strTeigi & "テーブルID=" & rsID & ";"

                    strTeigi = strTeigi & "枠=" & gcss(i, "枠").Value & ";"

                    strTeigi = strTeigi & "型=" & gcss(i, "型").Value & ";"

                    Dim intX As Integer = 0
                    Dim intY As Integer = 0
                    Dim intMeisaiAtari = 0
                    ' Table rows always run the sheet check, and its outputs supply the 開始, 終了 and
                    ' 明細当行数 keys. These stay 0 when 帳票種類 is not 1, 2 or 3, or when the chosen
                    ' setting is not numeric.
                    If Not Set_HozenData_SheetNo_Check(i, recTemplateProperty, gcss, intX, intY, intMeisaiAtari) Then
                        MessageBox.Show("シート番号のチェック又は追加に失敗しました")
                    End If

                    strTeigi = strTeigi & "エクセルシート番号=" & gcss(i, "エクセルシート番号").Value & ";"
                    strTeigi = strTeigi & "経費項目名=" & gcss(i, "経費項目名").Value & ";"
                    Dim sk As String = gcss(i, "エクセル計算式").Value
                    If sk Is Nothing Then
                        sk = ""
                    End If
                    ' A ';' inside an Excel formula is escaped as '[セミコロン]' so it cannot split the
                    ' record, and gcSSSetei_Disp restores it. A Nothing formula is saved as an
                    ' empty value.
                    strTeigi = strTeigi & "エクセル計算式=" & sk.Replace(";", "[セミコロン]") & ";"

                    strTeigi = strTeigi & "開始=" & intX & ";"
                    strTeigi = strTeigi & "終了=" & intY & ";"
                    strTeigi = strTeigi & "明細当行数=" & intMeisaiAtari
                End If
            Next


            ' In 保守 mode dic設定値 is left untouched, so stored optional values are not overwritten.
            If strMode <> "保守" Then
                clsDic.ValueSet(dic設定値, "任意登録項目", strNini)
            End If

            recTemplateProperty.定義情報 = strSettei
            recTemplateProperty.設定情報 = strTeigi

            ' The three keys are added to dic帳票定義 or overwritten there, so the caller's dictionary
            ' mirrors recTemplateProperty.
            If dic帳票定義.ContainsKey("対象表") = True Then
                dic帳票定義("対象表") = recTemplateProperty.対象表
            Else
                dic帳票定義.Add("対象表", recTemplateProperty.対象表)
            End If

            If dic帳票定義.ContainsKey("定義情報") = True Then
                dic帳票定義("定義情報") = recTemplateProperty.定義情報
            Else
                dic帳票定義.Add("定義情報", recTemplateProperty.定義情報)
            End If

            If dic帳票定義.ContainsKey("設定情報") = True Then
                dic帳票定義("設定情報") = recTemplateProperty.設定情報
            Else
                dic帳票定義.Add("設定情報", recTemplateProperty.設定情報)
            End If
            Set_HozenData = True
        Catch ex As Exception
            ' On failure recTemplateProperty may already be changed, since 対象表 and the per-sheet
            ' settings are assigned during the header pass.
            MessageBox.Show("定義情報の更新に失敗しました。 " & vbCrLf & ex.Message)
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Set_HozenData = False
        End Try
    End Function
    ''' <summary>
    ''' シート番号のチェック
    ''' </summary>
    ''' <param name="intCnt"></param>
    ''' <param name="recTemplateProperty"></param>
    ''' <param name="gcss"></param>
    ''' <param name="intKaishi"></param>
    ''' <param name="intSyuryo"></param>
    ''' <param name="intMeisaiAtari"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Set_HozenData_SheetNo_Check(intCnt As Integer, recTemplateProperty As TemplateProperty, ByRef gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef intKaishi As Integer, ByRef intSyuryo As Integer, ByRef intMeisaiAtari As Integer) As Boolean
        ' Picks the start, end and rows-per-item values for one grid row's sheet. A non-numeric
        ' sheet number is reported and replaced with 1 in the grid. For 帳票種類 1, 2 or 3, sheet N
        ' selects 開始レコードN, 終了レコードN and 明細当行数N, each copied only if numeric: sheet 2 with 開始レコード2
        ' '5' sets intKaishi to 5. Any other sheet number shows a message, and other kinds leave
        ' the outputs as the caller set them. Returns False only after logging an exception.
        Try
            If IsNumeric(gcss(intCnt, "エクセルシート番号").Value) = False Then
                MessageBox.Show("シート番号が登録されていないか正しくありません。シート番号を「1」設定します。No：" & intCnt & "  フィールド名：" & gcss(intCnt, "フィールド名").Value)
                gcss(intCnt, "エクセルシート番号").Value = 1
            End If

            If recTemplateProperty.帳票種類 = 1 Or recTemplateProperty.帳票種類 = 2 Or recTemplateProperty.帳票種類 = 3 Then
                If gcss(intCnt, "エクセルシート番号").Value = 1 Then
                    If IsNumeric(recTemplateProperty.開始レコード1) = True Then
                        intKaishi = recTemplateProperty.開始レコード1
                    End If
                    If IsNumeric(recTemplateProperty.終了レコード1) = True Then
                        intSyuryo = recTemplateProperty.終了レコード1
                    End If
                    If IsNumeric(recTemplateProperty.明細当行数1) = True Then
                        intMeisaiAtari = recTemplateProperty.明細当行数1
                    End If
                ElseIf gcss(intCnt, "エクセルシート番号").Value = 2 Then
                    If IsNumeric(recTemplateProperty.開始レコード2) = True Then
                        intKaishi = recTemplateProperty.開始レコード2
                    End If
                    If IsNumeric(recTemplateProperty.終了レコード2) = True Then
                        intSyuryo = recTemplateProperty.終了レコード2
                    End If
                    If IsNumeric(recTemplateProperty.明細当行数2) = True Then
                        intMeisaiAtari = recTemplateProperty.明細当行数2
                    End If
                ElseIf gcss(intCnt, "エクセルシート番号").Value = 3 Then
                    If IsNumeric(recTemplateProperty.開始レコード3) = True Then
                        intKaishi = recTemplateProperty.開始レコード3
                    End If
                    If IsNumeric(recTemplateProperty.終了レコード3) = True Then
                        intSyuryo = recTemplateProperty.終了レコード3
                    End If
                    If IsNumeric(recTemplateProperty.明細当行数3) = True Then
                        intMeisaiAtari = recTemplateProperty.明細当行数3
                    End If
                Else
                    MessageBox.Show("シート番号が登録されていません")
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try


    End Function

    Public Function Set_HozenData_kyotu(ByRef dic帳票パターン As Dictionary(Of String, Object), gcssH As GrapeCity.Windows.SpreadGrid.GcSpreadGrid) As Boolean
        ' Stores the settings grid as 定義情報 in dic帳票パターン, adding the key if it is missing. The text
        ' comes from Set_HozenData_Sub, which starts from an empty string.
        Try

            Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath
            Dim clsDic As New SkClasses.Common.Dictionary

            Dim strTeigi As String = ""
            Set_HozenData_Sub(gcssH, strTeigi)

            If dic帳票パターン.ContainsKey("定義情報") = False Then
                dic帳票パターン.Add("定義情報", strTeigi)
            Else
                dic帳票パターン("定義情報") = strTeigi
            End If

            Set_HozenData_kyotu = True
        Catch ex As Exception
            MessageBox.Show("保守共通定義情報の更新に失敗しました。")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Set_HozenData_kyotu = False
        End Try
    End Function

    Public Function Set_HozenData_Sub(gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByRef strTeigi As String) As Boolean
        ' Appends 'name=value' for every row of gcss to strTeigi, separated by ';' with none at
        ' the end. The value comes from column index 2 and the name from the 項目名 column. Rows (A,
        ' 1) and (B, Nothing) give 'A=1;B='. A Nothing value is first replaced by an empty string
        ' in the grid itself, so ToString has a value to convert. If strTeigi already holds text,
        ' a ';' is added before the first new pair.
        Try

            Dim clsStringMath As New SkClasses.Common.SkStringMath.SkStringMath
            Dim clsDic As New SkClasses.Common.Dictionary

            For i As Integer = 0 To gcss.RowCount - 1
                If strTeigi <> "" Then
                    strTeigi = strTeigi & ";"
                End If
                If gcss(i, 2).Value Is Nothing Then
                    gcss(i, 2).Value = ""
                End If
                strTeigi = strTeigi & Trim(gcss(i, "項目名").Value) & "=" & gcss(i, 2).Value.ToString
            Next

            Set_HozenData_Sub = True
        Catch ex As Exception
            MessageBox.Show("保守共通定義情報の更新に失敗しました。")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Set_HozenData_Sub = False
        End Try
    End Function

    ''' <summary>
    ''' 改行コードをLFに変換する（変数）
    ''' </summary>
    ''' <param name="strText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function get_LfString(strText As Object) As String
        ' Normalises line breaks to LF. CRLF is replaced before lone CR, so 'a' CRLF 'b' CR 'c'
        ' becomes 'a' LF 'b' LF 'c'; handling CR first would turn each CRLF into two LFs. An empty
        ' value is returned as given, and Nothing also compares equal to '' here, so it comes back
        ' unchanged. On an exception the input is logged and returned.
        Try
            If strText = "" Then
                Return strText
            End If
            Return Replace(Replace(CType(strText, String), vbCrLf, vbLf), vbCr, vbLf)
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return strText
        End Try
    End Function

    ''' <summary>
    ''' 配置情報の取得
    ''' </summary>
    ''' <param name="strCellPosition"></param>
    ''' <param name="intRow"></param>
    ''' <param name="intCol"></param>
    ''' <param name="intMergeRow"></param>
    ''' <param name="intMergeCol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Cell_GetPosition(ByVal strCellPosition As String, ByRef intCol As Integer, ByRef intRow As Integer, Optional ByRef intMergeCol As Integer = -1, Optional ByRef intMergeRow As Integer = -1) As Boolean
        ' Parses a 座標 text of the form 'col:row' or 'col:row,mergeCol:mergeRow' into the ByRef
        ' outputs, column first. '2:5,4:6' sets col 2, row 5, merge col 4 and merge row 6. '2:5'
        ' sets only col and row, leaving the merge outputs as they were. A blank text returns True
        ' with all outputs untouched. On a bad format the Catch sets col and row to 1, shows and
        ' logs the message, and returns False without touching the merge outputs.
        Try
            ' 座標に不要なスペースが含まれている場合にエラー防止
            strCellPosition = strCellPosition.TrimStart()
            strCellPosition = strCellPosition.TrimEnd()
            If strCellPosition = Nothing OrElse strCellPosition = "" Then
                Return True
            End If

            Dim arrCell(2) As String
            ' The patterns are not anchored, so they only need to appear somewhere in the text.
            ' The IsNumeric checks then reject parts such as 'A3' from 'A3:4', which throws into
            ' the Catch. The ECMAScript option limits \d to ASCII digits.
            If System.Text.RegularExpressions.Regex.IsMatch(strCellPosition, "\d{1,}:\d{1,},\d{1,}:\d{1,}", System.Text.RegularExpressions.RegexOptions.ECMAScript) = True Then
                '座標が文字列なら正規表現
                arrCell(0) = Split(strCellPosition, ",")(0)
                arrCell(1) = Split(strCellPosition, ",")(1)

                If IsNumeric(Split(arrCell(0), ":")(0)) = True AndAlso IsNumeric(Split(arrCell(0), ":")(1)) = True AndAlso
                    IsNumeric(Split(arrCell(1), ":")(0)) = True AndAlso IsNumeric(Split(arrCell(1), ":")(1)) = True Then
                    intCol = Split(arrCell(0), ":")(0)
                    intRow = Split(arrCell(0), ":")(1)
                    intMergeCol = Split(arrCell(1), ":")(0)
                    intMergeRow = Split(arrCell(1), ":")(1)
                Else
                    Throw New ApplicationException("座標は整数で指定してください。[" & strCellPosition & "]")
                End If

            ElseIf System.Text.RegularExpressions.Regex.IsMatch(strCellPosition, "\d{1,}:\d{1,}", System.Text.RegularExpressions.RegexOptions.ECMAScript) = True Then
                '座標が文字列なら正規表現
                arrCell(0) = strCellPosition
                arrCell(1) = ""

                ' Only the first two ':' parts are checked and used, so '1:2:3' yields col 1 and
                ' row 2.
                If IsNumeric(Split(arrCell(0), ":")(0)) = True AndAlso IsNumeric(Split(arrCell(0), ":")(1)) = True Then
                    intCol = Split(arrCell(0), ":")(0)
                    intRow = Split(arrCell(0), ":")(1)
                Else
                    Throw New ApplicationException("座標は整数で指定してください。[" & strCellPosition & "]")
                End If

            Else
                Throw New ApplicationException("座標の書式が正しくありません。[" & strCellPosition & "]")
            End If

            Return True

        Catch ex As Exception
            intRow = 1
            intCol = 1
            MessageBox.Show(ex.Message, "Cell_GetPosition")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


End Class
