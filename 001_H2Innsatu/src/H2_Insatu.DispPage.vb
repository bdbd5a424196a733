' Renders one page of a report into the tab's working spreadsheet grid by copying a template grid
' and then overlaying item data. dispPage works out where this page's block starts in the
' template, copies template cells from there, and shows or hides the output ranges' row heights.
' It then writes each "[項目]" record at its Row/RowTop/Col position and applies the merges, cell
' types, number formats, colours and R1C1 formulas those records carry. Per-page row heights and
' an optional bottom border are applied last. The last page number and tab index are kept in
' _intPageNo_old and _intTabindex_old so that repeating a call for the same page does nothing.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common
Partial Public Class H2_Insatu
    Inherits System.Windows.Window
    Implements System.IDisposable


    ''' <summary>
    ''' 現在のページを表示する。
    ''' 明細もセットする。
    ''' 引数はこのページが含まれるテンプレートシートのタブ番号
    ''' </summary>
    ''' <param name="intPageNo">実ページ番号</param>
    ''' <param name="intTabindex">テンプレートのタブ番号</param>
    ''' <param name="strKomoku">見積シートの1ページ目の表題項目データ</param>
    ''' <param name="intPage数">【表題属性】の[帳票の中の実ページ数]のデータ</param>
    Public Overloads Function dispPage(ByVal intPageNo As Integer, ByVal intTabindex As Integer, ByVal strKomoku As String, ByVal recTemplateProperty As TemplateProperty, ByVal strPageHenkanData As String, ByVal dicRowHeightData As Dictionary(Of Integer, Double), intPageCount As Integer, intPage数 As Integer) As Boolean
        ' ｓ and sd are helper objects; sd.PrmGet reads a named value out of a delimited parameter
        ' string and is used for every item field below.
        Dim ｓ As New SkClasses.Common.SkStringMath.SkStringMath
        Dim sd As New SkClasses.Common.SkStringMath.SkStringData
        Dim dic定数 As New Dictionary
        Try
            Dim rowIndex As Integer           'テンプレートの開始行
            Dim row最大 As Integer            'ひとつのテンプレートの行数
            Dim celltype As GrapeCity.Windows.SpreadGrid.TextCellType

            ' The page is already on screen when both the page number and the tab match the values
            ' stored at the end of the last successful call, so the grid is left as it is.
            If intPageNo = _intPageNo_old And intTabindex = _intTabindex_old Then Return True


            ' The six decimal-digit settings are passed with _dic定数 to ValueSet. They are read
            ' back later by name, for example "単価欄小数桁" when a decimal format is built, and _dic定数
            ' is also handed to H2_Insatu_Kansu for rounding.
            If _dic帳票(_パターンID).containskey("定義情報") = True Then

                dic定数.ValueSet(_dic定数, "数量欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "数量欄小数桁"))
                dic定数.ValueSet(_dic定数, "単価欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "単価欄小数桁"))
                dic定数.ValueSet(_dic定数, "金額欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "金額欄小数桁"))
                dic定数.ValueSet(_dic定数, "表題数量_桁指定欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題数量_桁指定欄小数桁"))
                dic定数.ValueSet(_dic定数, "表題単位当_桁指定欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題単位当_桁指定欄小数桁"))
                dic定数.ValueSet(_dic定数, "表題合計_桁指定欄小数桁", sd.PrmGet(_dic帳票(_パターンID)("定義情報"), "表題合計_桁指定欄小数桁"))
            End If

            '帳票パターン名を定数に加える
            Dim strパターン名 As String = ""
            ' The key is a comma path such as "<pattern ID>,パターン名". The name is only used later to
            ' skip grid formulas when it contains 【計算式】.
            If String.IsNullOrWhiteSpace(dic定数.valueGet2(_dic帳票, _パターンID & ",パターン名", "")) = False Then
                strパターン名 = dic定数.valueGet2(_dic帳票, _パターンID & ",パターン名", "")
            End If

            'テンプレートの開始行から1ページ行数分、テンプレートから表にコピー
            Dim strタブ番号 As String = ｓ.StrSuti("D2", intTabindex)
            ' Each tab holds a visible grid and a template grid whose names share the tab number,
            ' formatted with the two-digit "D2" spec, so tab 3 looks up GcSS_03 and
            ' GcSS_Template_03.
            Dim grid As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TabControl1.FindName("GcSS_" & strタブ番号)
            Dim gridテンプレート As GrapeCity.Windows.SpreadGrid.GcSpreadGrid = TabControl1.FindName("GcSS_Template_" & strタブ番号)

            Dim str非表示 As String = ""
            '表題属性部分があれば、分離(テンプレートに加える場合がある)
            If strKomoku.Contains("[表題属性]") = True Then
                ' Text before the marker keeps the hidden attributes that are read later for
                ' A001_明細ID. Text after the marker carries the "[項目]" item records.
                str非表示 = Split(strKomoku, "[表題属性]")(0)
                strKomoku = Split(strKomoku, "[表題属性]")(1)
            End If

            '各テンプレートは同じシート内に縦方向に並べられている
            rowIndex = 1 '1行目が開始行(エクセルではゼロ行目=タイトル行)

            ' For report type 1, page 1 starts at row 1 and later pages start at the top-left row
            ' of another output range. The last page uses 出力範囲3 when that range is set, and every
            ' other later page uses 出力範囲2. ExcelColRowBunkatu receives the range's start cell and
            ' fills rowIndex. The literal 0 is given for the column because it isn't needed here.
            If recTemplateProperty.帳票種類 = 1 And intPageNo > 1 Then
                If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False AndAlso
                    intPage数 = intPageNo Then
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲3, ":")(0), 0, rowIndex)
                Else
                    _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲2, ":")(0), 0, rowIndex)
                End If
            End If

            '帳票の行数(ページあたりの)
            _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.出力範囲1, ":")(1), 0, row最大)

            '1帳票に複数単価表がある場合と、ない場合で処理が異なる
            If recTemplateProperty.Is1ページ複数単価表 = True Then
                'このテンプレートから必要とされる表の行数は、１行目のテンプレートの行数　＋　単価表の行数　×　(単価表の数-1)
                rowIndex = rowIndex + row最大 * (intPageCount - 1)
                '表の行数が　帳票の全単価表の分の行数より少ないとき
                If grid.Rows.Count < row最大 * intPageCount Then
                    ' Only one block of row最大 rows is added per call, and only when the grid is
                    ' shorter than intPageCount blocks.
                    grid.Rows.AddUnboundRow(row最大)
                End If
            End If

            '少なくとも1ページ目のテンプレートだけで１ページ表示できる程度の行数(15行等)を同じ高さでそのまま出力
            '(1)まず、施工パッケージテンプレートの行数分、表に展開

            '2ページ目より後のとき、表の開始位置を増やして重複表示を避ける
            For R = rowIndex To gridテンプレート.Rows.Count - 1
                For C = 0 To gridテンプレート.Rows(R).Cells.Count - 1
                    grid(R, C).Value = gridテンプレート(R, C).Value
                    grid(R, C).Foreground = gridテンプレート(R, C).Foreground
                    grid(R, C).Background = gridテンプレート(R, C).Background
                    grid(R, C).RowSpan = gridテンプレート(R, C).RowSpan
                    grid(R, C).ColumnSpan = gridテンプレート(R, C).ColumnSpan
                Next
            Next

            '行高
            Dim int行高処理 As Integer = 0
            ' The "行高" entry in その他 is passed unchanged to every dispPage_GyoHeight call. For type
            ' 1 the ranges are toggled only when it is not empty, and int行高処理 then stays 0.
            Dim str行高 As String = sd.PrmGet(recTemplateProperty.その他, "行高")
            '1出力範囲固定の時は行高を元に戻すか調べる.
            If recTemplateProperty.帳票種類 = 1 Then
                '2出力範囲(左右の表)のテンプレートのとき
                If str行高 <> "" Then
                    ' int行高処理 records which output range is shown (1, 2 or 3) and is passed to
                    ' dispPage_Shokika. Page 1 shows range 1. Middle pages show range 2. The last
                    ' page shows range 3 when 出力範囲3 is set. The other ranges are hidden in each
                    ' case.
                    If intPageNo > 1 Then
                        If intPageNo = intPage数 And String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                            int行高処理 = 3

                            '1ページ目処理
                            'もしくは前回処理そして、出力範囲2の表のときは1範囲目をセル非表示.
                            Call dispPage_GyoHeight("元に戻す", grid, recTemplateProperty.出力範囲3, str行高)
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲1, str行高)
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲2, str行高)
                        Else
                            int行高処理 = 2
                            Call dispPage_GyoHeight("元に戻す", grid, recTemplateProperty.出力範囲2, str行高)
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲1, str行高)
                            If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                                Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲3, str行高)
                            End If
                        End If
                    Else
                        int行高処理 = 1
                        Call dispPage_GyoHeight("元に戻す", grid, recTemplateProperty.出力範囲1, str行高)
                        Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲2, str行高)
                        If String.IsNullOrWhiteSpace(recTemplateProperty.出力範囲3) = False Then
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲3, str行高)
                        End If
                    End If
                End If
            Else
                ' For report types other than 1, range 1 is the default. Range 2 is swapped in
                ' only when its output condition mentions 施工パッケージ.
                int行高処理 = 1
                If recTemplateProperty.出力範囲2 <> "" Then
                    If sd.PrmGet(recTemplateProperty.定義情報, "出力範囲2の出力条件").Contains("施工パッケージ") = True Then
                        Dim a001 As String = sd.PrmGet(str非表示, "A001_明細ID")
                        ' A trimmed A001_明細ID longer than three characters that starts with "B3"
                        ' selects range 2 and hides range 1. Any other ID shows range 1 and hides
                        ' range 2.
                        If Trim(a001).Length > 3 AndAlso Trim(a001).Substring(0, 2) = "B3" Then
                            Call dispPage_GyoHeight("元に戻す", grid, recTemplateProperty.出力範囲2, str行高)
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲1, str行高)
                        Else
                            Call dispPage_GyoHeight("元に戻す", grid, recTemplateProperty.出力範囲1, str行高)
                            Call dispPage_GyoHeight("表示しない", grid, recTemplateProperty.出力範囲2, str行高)
                        End If
                    Else
                        ' The message only warns. Processing continues with int行高処理 = 1 and
                        ' neither range toggled.
                        MessageBox.Show("帳票定義で[出力範囲2]の指定がされていますが、[出力範囲2の出力条件]の設定が正しくありません。[出力範囲2]を使用しないときはこの項目を空白にしてください。")
                    End If
                End If
            End If


            '表題属性が残っていれば取り除く
            If strKomoku.Contains("[表題属性]") = True Then strKomoku = Split(strKomoku, "[表題属性]")(1)
            ' Element 0 is the text before the first "[項目]". The loops below skip it and any other
            ' element that lacks numeric Row, RowTop and Col values.
            Dim strKomokus() As String = Split(strKomoku, "[項目]")

            '初期化条件があればそれを見て初期化する。なければ、項目名だけ空白に 
            Call dispPage_Shokika(recTemplateProperty, strKomokus, int行高処理, grid, gridテンプレート, rowIndex - 1)
            Try
                ' Spans are copied from the template only for type-2 reports with _intSakuseiF =
                ' 1. Each item's 1-based RowTop/Col is read in the template at block 1, and the
                ' span is applied at the same position within the current block.
                If recTemplateProperty.帳票種類 = 2 AndAlso _intSakuseiF = 1 Then
                    For Each strKey As String In strKomokus
                        Dim row As Integer
                        Dim col As Integer
                        If Integer.TryParse(sd.PrmGet(strKey, "RowTop", "[;]"), row) = True AndAlso
                        Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), col) = True Then
                            Dim spanInfo = gridテンプレート.GetSpanInfo(row - 1, col - 1)
                            If spanInfo IsNot Nothing Then
                                With grid(rowIndex - 1 + row - 1, col - 1)
                                    .RowSpan = spanInfo.RowCount
                                    .ColumnSpan = spanInfo.ColumnCount
                                End With
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Any exception while copying spans shows this fixed message and the item loop
                ' still runs.
                MessageBox.Show("ページ初期_0-0-1-1")
            End Try

            '項目処理(頭からキーでなく、データkomoku(1)から)
            For Each strKey As String In strKomokus
                Dim row As Integer
                Dim rowTop As Integer
                Dim col As Integer
                Dim マージ2行 As Integer
                Dim マージ2列 As Integer
                ' An item's Row/RowTop/Col values are 1-based within its template block. Its cell
                ' is grid(rowIndex - 1 + RowTop - 1, Col - 1), so rowIndex 17, RowTop 3, Col 2
                ' writes to grid(18, 1).
                If String.IsNullOrWhiteSpace(strKey) = False AndAlso
                Integer.TryParse(sd.PrmGet(strKey, "Row", "[;]"), row) = True AndAlso
                Integer.TryParse(sd.PrmGet(strKey, "RowTop", "[;]"), rowTop) = True AndAlso
                Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), col) = True Then

                    Dim strValue As String = sd.PrmGet(strKey, "値", "[;]")
                    Dim boolFLG1 As Boolean = False
                    Dim strマージ2行 As String = sd.PrmGet(strKey, "MergeRow", "[;]")
                    Dim strマージ2列 As String = sd.PrmGet(strKey, "MergeCol", "[;]")
                    ' Merge data is applied only when both MergeRow and MergeCol are present and
                    ' parse as integers. The spans are measured from Row and Col but set on the
                    ' cell at RowTop.
                    If strマージ2行.Length > 0 And strマージ2列.Length > 0 Then
                        If Integer.TryParse(strマージ2行, マージ2行) = True AndAlso
                        Integer.TryParse(strマージ2列, マージ2列) = True Then

                            If (マージ2行 - row) >= 1 Then
                                ' The end row is inclusive: Row 5 with MergeRow 7 gives RowSpan 3.
                                grid(rowIndex - 1 + rowTop - 1, col - 1).RowSpan = マージ2行 - row + 1
                                boolFLG1 = True
                            ElseIf (マージ2行 - row) = 0 Then
                                '結合されていないセルに結合範囲を指定すると行高さ結合できなくなる他
                                'ConvertExcelSpanメソッドの後の不整合マージセル個所でエラーになる。
                                'gridに行を追加してシート貼り付けする場合と同じ様に結合は可能だった。
                                grid(rowIndex - 1 + rowTop - 1, col - 1).RowSpan = 1
                                boolFLG1 = True
                            End If
                            If (マージ2列 - col) >= 1 Then
                                ' The end column is inclusive: Col 2 with MergeCol 4 gives
                                ' ColumnSpan 3.
                                grid(rowIndex - 1 + rowTop - 1, col - 1).ColumnSpan = マージ2列 - col + 1
                                boolFLG1 = True
                            End If
                            ' Merged cells get a wrapping multi-line text type so that text can
                            ' spread over the merged area.
                            celltype = New GrapeCity.Windows.SpreadGrid.TextCellType()
                            celltype.Multiline = True
                            celltype.TextWrapping = System.Windows.TextWrapping.Wrap

                            grid(rowIndex - 1 + rowTop - 1, col - 1).CellType = celltype
                        End If
                    End If

                    'レベル指定の場合で、レベル指定セルのマージ - しないのとき
                    If boolFLG1 = False Then
                        ' Level cells with no explicit merge are handed to
                        ' dispPage_KoshuBetsuLevel unless the definition's "レベル指定セルのマージ" says しない.
                        If sd.PrmGet(strKey, "IsLevel", "[;]") = "True" Then
                            If sd.PrmGet(recTemplateProperty.定義情報, "レベル指定セルのマージ") <> "しない" Then
                                Call dispPage_KoshuBetsuLevel(grid, gridテンプレート, rowIndex - 1, rowTop - 1, col - 1, strKey)
                            End If
                        End If
                        boolFLG1 = True
                    End If

                    Dim strIs選択条件 As String = sd.PrmGet(strKey, "Is選択条件", "[;]")
                    Dim strIs明細範囲結合 As String = sd.PrmGet(strKey, "Is明細範囲結合", "[;]")
                    If strIs選択条件 = "True" Then
                        Dim row選択条件 As Integer = 0
                        Dim col選択条件 As Integer = 0
                        ' row選択条件 and col選択条件 start at 0 and are passed with the item to
                        ' dispPage_SentakuJouken. The branches below test them for positive values
                        ' afterwards.
                        Call dispPage_SentakuJouken(grid, strKey, recTemplateProperty, row選択条件, col選択条件, rowTop, rowIndex)
                        Dim str条件計算式等 As String = sd.PrmGet(strKey, "条件計算式等", "[;]")
                        Call Replace(strValue, vbCr, vbCrLf)
                        ' For 明細範囲結合 items the condition text goes to the cell given by
                        ' row選択条件/col選択条件, but only when both are positive. Other items write it,
                        ' top-left aligned, to their own cell when the computed indexes are not
                        ' negative.
                        If strIs明細範囲結合 = "True" Then
                            If row選択条件 > 0 AndAlso col選択条件 > 0 Then
                                With grid(row選択条件 - 1, col選択条件 - 1)
                                    .VerticalAlignment = CellVerticalAlignment.Top
                                    .HorizontalAlignment = CellHorizontalAlignment.Left
                                    .Value = str条件計算式等
                                End With
                            End If
                        ElseIf rowIndex - 1 + rowTop - 1 >= 0 AndAlso col - 1 >= 0 Then
                            With grid(rowIndex - 1 + rowTop - 1, col - 1)
                                .VerticalAlignment = CellVerticalAlignment.Top
                                .HorizontalAlignment = CellHorizontalAlignment.Left
                                .Value = str条件計算式等
                            End With
                            Call grid.GetSpanInfo(rowIndex - 1 + rowTop - 1, col - 1)
                        End If
                        boolFLG1 = False
                    Else

                        ' The type string can carry a suffix after "_", for example a date format,
                        ' and only the part before it chooses the Case below.
                        Dim strType As String = sd.PrmGet(strKey, "型", "[;]")

                        celltype = New GrapeCity.Windows.SpreadGrid.TextCellType()

                        ' colX holds the grid row index and rowY holds the column index, and both
                        ' are used in that order throughout the Select.
                        Dim colX As Integer = rowIndex - 1 + rowTop - 1
                        Dim rowY As Integer = col - 1
                        Dim str項目名 As String = sd.PrmGet(strKey, "項目名", "[;]")
                        ' An item with no type whose name contains 名称 or 規格 is treated as text.
                        If String.IsNullOrWhiteSpace(strType) AndAlso
                            Not String.IsNullOrWhiteSpace(str項目名) Then
                            If str項目名.Contains("名称") OrElse
                                str項目名.Contains("規格") Then
                                strType = "文字型"
                            End If
                        End If
                        Select Case Split(strType, "_")(0)
                            Case "文字型"
                                ' 文字型 reuses an existing TextCellType on the cell so the
                                ' template's settings carry over, and turns on Multiline when that
                                ' type already wraps. For a GeneralCellType whose inherited type
                                ' wraps, wrapping is set on the fresh TextCellType instead.
                                Dim CellType_T As GrapeCity.Windows.SpreadGrid.TextCellType = TryCast(grid.Cells(colX, rowY).CellType, GrapeCity.Windows.SpreadGrid.TextCellType)
                                Dim CellType_G As GrapeCity.Windows.SpreadGrid.GeneralCellType = TryCast(grid.Cells(colX, rowY).CellType, GrapeCity.Windows.SpreadGrid.GeneralCellType)

                                If IsNothing(CellType_T) = False Then
                                    celltype = CellType_T
                                    If celltype.TextWrapping = TextWrapping.Wrap Then
                                        celltype.Multiline = True
                                    End If
                                End If
                                If IsNothing(CellType_G) = False Then
                                    If CType(grid.Cells(colX, rowY).InheritedCellType, GrapeCity.Windows.SpreadGrid.GeneralCellType).TextWrapping = TextWrapping.Wrap Then
                                        celltype.Multiline = True
                                        celltype.TextWrapping = System.Windows.TextWrapping.Wrap
                                    End If

                                End If
                                grid.Cells(colX, rowY).CellType = celltype
                                grid.Cells(colX, rowY).Value = strValue
                            ' 数値文字型 keeps the value as a right-aligned, non-wrapping string, so no
                            ' number format is applied.
                            Case "数値文字型"
                                celltype.TextWrapping = System.Windows.TextWrapping.NoWrap
                                grid(colX, rowY).HorizontalAlignment = CellHorizontalAlignment.Right
                                grid(colX, rowY).CellType = celltype
                                grid(colX, rowY).Value = strValue
                            Case "日付型"
                                ' The text is normalised by Date_Time first. Only a result that
                                ' IsDate accepts becomes a DateTime in a date cell that displays
                                ' with Japanese era fields. Any other result is written as plain
                                ' text.
                                strValue = ｓ.Date_Time("日付型", strValue)
                                If IsDate(strValue) Then
                                    Dim DT As DateTime = CType(strValue, System.DateTime)
                                    Dim DateTimeCT As New GrapeCity.Windows.SpreadGrid.DateTimeCellType
                                    DateTimeCT.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.DateDisplayFieldSet("ggge年M月d日")
                                    DateTimeCT.DropDownButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.ShowForCurrentCell
                                    grid(colX, rowY).CellType = DateTimeCT
                                    grid(colX, rowY).Value = DT

                                Else
                                    grid(colX, rowY).Value = strValue
                                End If
                            Case "日付文字型"
                                ' With a suffix such as 日付文字型_<format>, sd.日付文字列 is given the
                                ' format and the value. Without a suffix, a parsable date is
                                ' rewritten as era text using ja-JP with JapaneseCalendar, and
                                ' unparsable text is kept as it is.
                                If Split(strType, "_").Count > 1 Then
                                    Dim str書式 As String = Split(strType, "_")(1)
                                    sd.日付文字列(str書式, strValue)
                                    grid(colX, rowY).Value = strValue
                                Else
                                    Dim DTFormat As CultureInfo = New CultureInfo("ja-JP")
                                    DTFormat.DateTimeFormat.Calendar = New JapaneseCalendar
                                    Dim dtm As DateTime
                                    If DateTime.TryParse(strValue, dtm) Then
                                        strValue = dtm.ToString("ggy年M月d日", DTFormat)
                                    End If
                                    grid(colX, rowY).CellType = New GrapeCity.Windows.SpreadGrid.TextCellType
                                    grid(colX, rowY).Value = strValue
                                End If
                                grid(colX, rowY).Value = strValue
                            ' Non-numeric input is written unchanged. Numeric input is rounded as
                            ' text by 数値項目_小数桁合わせ and shown through a GeneralCellType number
                            ' format.
                            Case "数値型", "通貨型"
                                '現時点で数量は全てTextBcellTypeの文字型なので、ここは必要ない
                                If IsNumeric(strValue) Then
                                    Dim dec値 As Decimal = CType(strValue, Decimal)
                                    Dim GeneCell As New GrapeCity.Windows.SpreadGrid.GeneralCellType
                                    Dim str通貨記号 As String = ""
                                    ' For 通貨型 this literal is placed in front of the number format
                                    ' string.
                                    If Split(strType, "_")(0) = "通貨型" Then str通貨記号 = "\\"
                                    Dim _H2_Insatu_Kansu As New H2_Insatu_Kansu(_dic定数, 0, "")


                                    Dim Fldkomoku_mei As String = sd.PrmGet(strKey, "項目名", "[;]")
                                    Dim recTemplateKomokuProperty As New TemplateKomokuProperty
                                    recTemplateKomokuProperty.項目名 = Fldkomoku_mei
                                    recTemplateKomokuProperty.型 = Split(strType, "_")(0)


                                    ''帳票タイトル行
                                    If String.IsNullOrWhiteSpace(recTemplateKomokuProperty.項目名) = False AndAlso recTemplateKomokuProperty.項目名.StartsWith("表題") AndAlso recTemplateKomokuProperty.項目名.Contains("桁指定") Then
                                        If recTemplateKomokuProperty.項目名 = "表題合計_桁指定" Then
                                            strValue = _H2_Insatu_Kansu.数値項目_小数桁合わせ("表題合計_桁指定", strValue, recTemplateKomokuProperty)
                                        Else
                                            strValue = _H2_Insatu_Kansu.数値項目_小数桁合わせ("表題数量_桁指定", strValue, recTemplateKomokuProperty)
                                        End If
                                    ElseIf Fldkomoku_mei.Contains("単価") Or Fldkomoku_mei.Contains("金額") Or Fldkomoku_mei.Contains("計") Then
                                        ''2013/12/23
                                        strValue = _H2_Insatu_Kansu.数値項目_小数桁合わせ("金額", strValue, recTemplateKomokuProperty)
                                    Else
                                        strValue = _H2_Insatu_Kansu.数値項目_小数桁合わせ("数量", strValue, recTemplateKomokuProperty)
                                    End If
                                    ' The format gets a fractional part only when the original
                                    ' value's text contains a decimal point. AndAlso binds tighter
                                    ' than OrElse here, so 表題合計 and names containing both 金額 and 計
                                    ' read the "金額欄小数桁" setting.
                                    If dec値.ToString.Contains(".") Then
                                        If Fldkomoku_mei = "表題合計" OrElse Fldkomoku_mei.Contains("金額") AndAlso Fldkomoku_mei.Contains("計") Then
                                            Fldkomoku_mei = "金額"
                                        End If
                                        ' Any other name looks up "<name>欄小数桁", falling back to
                                        ' "0" when the lookup or its value isn't numeric. A
                                        ' setting of 2 gives "#,##0.##", so 1234.5 shows as
                                        ' 1,234.5.
                                        Dim str小数点以下の桁 As String = CType(dic定数.ValueGet(_dic定数, Fldkomoku_mei & "欄小数桁", "0"), String)
                                        If IsNumeric(str小数点以下の桁) = False Then
                                            str小数点以下の桁 = "0"
                                        End If
                                        Dim str以下の桁 As String = New String("#"c, CType(str小数点以下の桁, Integer))
                                        GeneCell.FormatString = str通貨記号 & "#,##0." & str以下の桁
                                    Else

                                        GeneCell.FormatString = str通貨記号 & "#,##0"
                                    End If
                                    grid(colX, rowY).CellType = GeneCell
                                    ' The rounded text is stored as a Decimal when it is numeric,
                                    ' so the cell format applies. Otherwise it is stored as text.
                                    If IsNumeric(strValue) Then
                                        dec値 = CType(strValue, Decimal)
                                        grid(colX, rowY).Value = dec値
                                    Else
                                        grid(colX, rowY).Value = strValue
                                    End If
                                Else
                                    grid(colX, rowY).Value = strValue
                                End If
                            Case Else
                                ' Untyped numeric text is stored as a Decimal.
                                If IsNumeric(strValue) Then
                                    grid.Cells(colX, rowY).Value = CType(strValue, Decimal)
                                Else
                                    '先頭が「' 」なら取り除く
                                    If strValue.StartsWith("' ") OrElse
                                    strValue.StartsWith("'　") OrElse
                                    strValue.Length > 1 AndAlso strValue.StartsWith("'") AndAlso IsNumeric(strValue.Substring(1)) Then
                                        strValue = strValue.Substring(1)
                                    End If

                                    grid.Cells(colX, rowY).Value = strValue
                                End If
                        End Select
                        ' The エクセル計算式 field is itself a parameter string whose entries are
                        ' separated by "[区切]". It holds optional text colour, background colour
                        ' and formula.
                        Dim strフォント色 As String = sd.PrmGet(sd.PrmGet(strKey, "エクセル計算式", "[;]"), "文字色", "[区切]")
                        Dim str背景色 As String = sd.PrmGet(sd.PrmGet(strKey, "エクセル計算式", "[;]"), "背景色", "[区切]")
                        Dim str計算式 As String = sd.PrmGet(sd.PrmGet(strKey, "エクセル計算式", "[;]"), "計算式", "[区切]")

                        Dim r1 As Integer = 0
                        Dim g1 As Integer = 0
                        Dim b1 As Integer = 0
                        If String.IsNullOrWhiteSpace(strフォント色) = False Then
                            ' RGB_変数変換 fills r1, g1 and b1 and returns True on success, and the
                            ' resulting brush is always fully opaque.
                            If RGB_変数変換(strフォント色, r1, g1, b1) = True Then
                                grid(colX, rowY).Foreground = New SolidColorBrush(Color.FromArgb(255, r1, g1, b1))
                            End If
                        End If
                        If String.IsNullOrWhiteSpace(str背景色) = False Then
                            If RGB_変数変換(str背景色, r1, g1, b1) = True Then
                                grid(colX, rowY).Background = New SolidColorBrush(Color.FromArgb(255, r1, g1, b1))
                            End If
                        End If
                        If String.IsNullOrWhiteSpace(str計算式) = False Then
                            Try
                                '簡易図面ではグリッドの計算式を使わない.
                                If String.IsNullOrWhiteSpace(strパターン名) OrElse strパターン名.Contains("【計算式】") = False Then
                                    ' The grid switches to R1C1 so that relative references such
                                    ' as R[-1]C[-1] are resolved from the target cell. The style
                                    ' then stays R1C1 for the rest of the grid's use.
                                    If grid.ReferenceStyle = ReferenceStyle.A1 Then
                                        grid.ReferenceStyle = ReferenceStyle.R1C1
                                    End If
                                    grid(colX, rowY).Formula = str計算式
                                End If
                            Catch ex As Exception
                                ' A rejected formula only shows the message with the offending
                                ' text, and the remaining items are still processed.
                                MessageBox.Show("指定された計算式が不正です。　計算式は相対座標 R[-1]C[-1] のような形式で指定してください。 現在の設定→" & str計算式 & vbCrLf & ex.Message)
                            End Try
                        End If
                        boolFLG1 = False
                    End If

                End If
            Next

            For Each strKey As String In strKomokus
                ' For 明細範囲結合 items, the page-number and in-table page-number texts are written
                ' only when their Row/Col values are numeric. Those positions are 1-based within
                ' the current block, like the item cells.
                If sd.PrmGet(strKey, "Is明細範囲結合", "[;]") = "True" Then
                    Dim str選択条件ページ番号 As String = (sd.PrmGet(strKey, "選択条件ページ番号", "[;]"))
                    Dim str選択条件表内ページ番号 As String = (sd.PrmGet(strKey, "選択条件表内ページ番号", "[;]"))

                    Dim int選択条件ページ番号行 As Integer = -1
                    Dim int選択条件ページ番号列 As Integer = -1
                    If str選択条件ページ番号 <> "" AndAlso
                        IsNumeric(sd.PrmGet(strKey, "選択条件ページ番号Row", "[;]")) AndAlso
                        IsNumeric(sd.PrmGet(strKey, "選択条件ページ番号Col", "[;]")) Then
                        int選択条件ページ番号行 = CType(sd.PrmGet(strKey, "選択条件ページ番号Row", "[;]"), Integer)
                        int選択条件ページ番号列 = CType(sd.PrmGet(strKey, "選択条件ページ番号Col", "[;]"), Integer)
                        grid(rowIndex - 1 + int選択条件ページ番号行 - 1, int選択条件ページ番号列 - 1).Value = str選択条件ページ番号
                    End If
                    If str選択条件表内ページ番号 <> "" AndAlso
                        IsNumeric(sd.PrmGet(strKey, "選択条件表内ページ番号Row", "[;]")) AndAlso
                        IsNumeric(sd.PrmGet(strKey, "選択条件表内ページ番号Col", "[;]")) Then
                        int選択条件ページ番号行 = CType(sd.PrmGet(strKey, "選択条件表内ページ番号Row", "[;]"), Integer)
                        int選択条件ページ番号列 = CType(sd.PrmGet(strKey, "選択条件表内ページ番号Col", "[;]"), Integer)
                        grid(rowIndex - 1 + int選択条件ページ番号行 - 1, int選択条件ページ番号列 - 1).Value = str選択条件表内ページ番号
                    End If
                End If
            Next
            '2013/9/24追加
            If recTemplateProperty.Is1ページ複数単価表 = True Then
                '単価表部分
                If strPageHenkanData.Contains("[表題属性]") = True Then strPageHenkanData = Split(strPageHenkanData, "[表題属性]")(1)
                strKomokus = Split(strPageHenkanData, "[項目]") '2014/01/13変更
                '項目処理
                For Each strKey As String In strKomokus
                    Dim row As Integer
                    Dim rowTop As Integer
                    Dim col As Integer
                    If String.IsNullOrWhiteSpace(strKey) = False AndAlso
                    Integer.TryParse(sd.PrmGet(strKey, "Row", "[;]"), row) = True AndAlso
                    Integer.TryParse(sd.PrmGet(strKey, "RowTop", "[;]"), rowTop) = True AndAlso
                    Integer.TryParse(sd.PrmGet(strKey, "Col", "[;]"), col) = True Then
                        Dim strValue As String = sd.PrmGet(strKey, "値", "[;]")
                        grid(rowIndex - 1 + rowTop - 1, col - 1).Value = strValue
                    End If
                Next
            End If


            '2011.12.13
            '複数行の場合、h1ページ目以降戻すと、縮小されていたテンプレート行が少しだけ残る　2011/12/15 情報は行レベルなので、
            '表内でいちばんいい方法。
            '複数行ではテンプレートは使えない。ただの行
            Dim rowTo As Integer
            ' The first rowTo covers every block above the current one and is given to
            ' dispPage_GyoHeight_Reset. It is then reused as the offset of this page's entries in
            ' dicRowHeightData.
            rowTo = (intPageCount - 1) * row最大
            If dicRowHeightData IsNot Nothing Then
                Call dispPage_GyoHeight_Reset(grid, recTemplateProperty.出力範囲1, sd.PrmGet(recTemplateProperty.その他, "行高"), rowTo)
                rowTo = (intPageNo - 1) * row最大
                ' dicRowHeightData keys are 1-based report rows counted across pages. With row最大
                ' 16, page 2 reads keys 17 to 32 and maps key R + rowTo to grid row R - 1 +
                ' rowIndex - 1.
                For R = 1 To row最大 '15(エクセル1行目～16行目)
                    If dicRowHeightData.ContainsKey(R + rowTo) Then
                        ' A hidden row is made visible again only for a positive height. A
                        ' negative height collapses the row to 0, and a zero height is applied
                        ' without changing visibility.
                        If grid.Rows(R - 1 + rowIndex - 1).IsVisible = False Then
                            If dicRowHeightData(R + rowTo) > 0 Then
                                grid.Rows(R - 1 + rowIndex - 1).IsVisible = True
                            End If
                        End If
                        If dicRowHeightData(R + rowTo) < 0 Then
                            grid.Rows(R - 1 + rowIndex - 1).Height = 0
                        Else
                            grid.Rows(R - 1 + rowIndex - 1).Height = dicRowHeightData(R + rowTo)
                        End If
                    End If
                Next
            End If

            ' When several tables are stacked, the bottom border of the template's last detail row
            ' is copied onto one row at index (intPageCount - 1) × row最大. That row spans the
            ' detail columns from 明細範囲1, so columns 2 to 8 give a range 7 columns wide.
            If recTemplateProperty.IsPDF読込の表に合わせる AndAlso
            intPageCount > 1 Then
                Dim row最後の明細 As Integer
                Dim col最初の明細 As Integer
                Dim col最後の明細 As Integer
                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.明細範囲1, ":")(0), col最初の明細, 0)
                _H2_Insatu_ViewModel1.ExcelColRowBunkatu(Split(recTemplateProperty.明細範囲1, ":")(1), col最後の明細, row最後の明細)
                Dim _CellRange As CellRange = New CellRange((intPageCount - 1) * row最大, col最初の明細 - 1, 1, col最後の明細 - col最初の明細 + 1)
                Dim _BorderLine As BorderLine = gridテンプレート.Cells(row最後の明細 - 1, col最初の明細 - 1).BorderBottom
                grid.SetBorder(_CellRange, _BorderLine, 4)
            End If

            ' These values are stored only after the page has rendered without an exception. A
            ' failed call therefore does not block a retry of the same page.
            _intPageNo_old = intPageNo
            _intTabindex_old = intTabindex

            dispPage = True

        Catch ex As Exception
            ' Any failure is logged as a warning to both the event log and the file log, and the
            ' method returns False.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            dispPage = False
        End Try
    End Function


End Class
