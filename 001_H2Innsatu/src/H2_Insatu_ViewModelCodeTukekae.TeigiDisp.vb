' Lays out and fills a SpreadGrid sheet for editing code-assignment settings.
' GcSSCodeTukekaeTeigi_Disp is the entry point. It runs the one-time layout in
' GcSSCodeTukekaeTeigi_Disp_Syokika while the grid still has 10 columns, then gets values for
' strprm from Get_PropertySettei. It writes them into the settings cells and fills two ten-row
' blocks through GcSSCodeTukekaeTeigi_Disp_Sub. 明細種別_明細種類_設定_表示 reads the settings cells back and
' refreshes the right block's labels and format dropdowns from lstT400. Every method here depends
' on fixed cell coordinates: settings in rows 3-9 of column 4, block headers in row 13, and data
' rows 14-23 in columns 1-9 and 11-19.
Imports H2.Innsatu
Imports System
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports DORVEVIA.Innsatu
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.IO
Imports SkClasses.Model
Imports SkClasses.Protection.Common
Imports System.Data.SqlClient
Imports H2Classes.Model.DataSet_Sonota
Imports SkClasses.Common
Imports System.Diagnostics
Namespace Global.H2.Innsatu
    Partial Public Class H2_Insatu_ViewModelCodeTukekae
        Implements INotifyPropertyChanged, IDisposable

        ''' <summary>
        ''' Fills strKomokumei with 21 labels. Indices 0-9 are the ten detail kinds used for the
        ''' grid's ten data rows, and 11-20 are level labels. The caller must pass an array that
        ''' reaches index 20, as in Dim x(20). A shorter array throws on the first out-of-range
        ''' assignment, and the Catch turns that into a plain False with nothing logged.
        ''' </summary>
        Public Function 明細種別_明細種類_設定(ByRef strKomokumei() As String, ByVal strTateyoko As String, ByVal str明細種類リスト As String, blnレベル優先 As Boolean) As Boolean
            Try
                strKomokumei(0) = "内訳表"
                strKomokumei(1) = "標準単価表"
                strKomokumei(2) = "特別単価表"
                strKomokumei(3) = "標準基礎単価"
                strKomokumei(4) = "特殊基礎単価"
                strKomokumei(5) = "施工Ｐ"
                ' Index 6 is left blank. The display method then builds the bare key "コードフォーマット"
                ' for that row, so it only matches T400 rows whose list ID is exactly that text.
                strKomokumei(6) = ""
                strKomokumei(7) = "標準損料単価"
                strKomokumei(8) = "特殊損料単価"
                strKomokumei(9) = "機械運転単価表"
                strKomokumei(10) = ""
                strKomokumei(11) = "レベル０"
                strKomokumei(12) = "レベル１"
                strKomokumei(13) = "レベル２"
                strKomokumei(14) = "レベル３"
                strKomokumei(15) = "レベル４"
                strKomokumei(16) = "レベル５"
                strKomokumei(17) = "レベル６"
                strKomokumei(18) = "レベル７"
                strKomokumei(19) = "レベル８"
                strKomokumei(20) = "レベル９"
                ' The direction combo offers "明細種類_縦" and "明細種類_横". Either of these replaces
                ' labels 0-9 with the user's comma-separated list, so the rows follow the user's
                ' own kinds instead of the fixed ones.
                If strTateyoko.Contains("明細種類") Then
                    For i = 0 To 9
                        ' Example: the list "A, B ,C" gives 0="A", 1="B", 2="C" and 3-9="". Each
                        ' entry is trimmed, and any entries after the tenth are ignored.
                        If Split(str明細種類リスト, ",").Count > i Then
                            strKomokumei(i) = Split(str明細種類リスト, ",")(i).Trim
                        Else
                            strKomokumei(i) = ""
                        End If
                    Next
                End If
                Return True
            Catch ex As Exception

            End Try
            ' False is reached only when an exception was swallowed above.
            Return False
        End Function
        ''' <summary>
        ''' Refreshes the right block (rows 14-23) from whatever is currently in the settings cells,
        ''' not from strprm. This lets it follow the user's edits to direction and kind list.
        ''' </summary>
        Public Function 明細種別_明細種類_設定_表示(ByRef gcss As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, lstT400 As List(Of T400Row)) As Boolean
            Try
                Dim strKomokumei(20) As String
                Dim strTateyoko As String
                ' Indexing is gcss(row, column). Row 6, row 9 and row 3 of column 4 are the
                ' direction, list and level-check value cells created by
                ' GcSSCodeTukekaeTeigi_Disp_Syokika.
                strTateyoko = gcss(6, 4).Value
                Dim str明細種類リスト As String
                str明細種類リスト = gcss(9, 4).Value
                ' The cell value is converted implicitly. An empty cell becomes False, while text
                ' that cannot convert throws and lands in the Catch below.
                Dim blnレベル優先 As Boolean = gcss(3, 4).Value
                Me.明細種別_明細種類_設定(strKomokumei, strTateyoko, str明細種類リスト, blnレベル優先)
                Dim ColNo As Integer
                ' Row 14 is the first data row, directly under header row 13.
                ColNo = 14
                For i = 0 To 9
                    Dim strKeyName As String
                    ' Column 11 is the 項目名 column of the right block.
                    gcss(ColNo + i, 11).Value = strKomokumei(i).Trim
                    ' Example: the label "標準単価表" gives the key "コードフォーマット標準単価表". Only T400 rows
                    ' whose A010_リストID equals that text exactly become choices.
                    strKeyName = "コードフォーマット" & strKomokumei(i).Trim
                    Dim cb1 As New ComboBoxCellType
                    ' Each row gets its own combo cell type because its filter differs. The LINQ
                    ' query is deferred, so it reads lstT400 when the combo enumerates it.
                    cb1.ItemsSource = From item In lstT400 Where item.A010_リストID = strKeyName
                    cb1.ContentPath = "A010_リストデータ"
                    ' Editable, so the user can type a format that is not in the list.
                    cb1.IsEditable = True
                    cb1.DropDownWidth = 150
                    ' Column 13 is the right block's フォーマット column.
                    gcss.Cells(ColNo + i, 13).CellType = cb1
                    gcss.Cells(ColNo + i, 13).Focusable = True
                Next
                Return True
            Catch ex As Exception
                ' Failures are written to both logs as warnings with event ID 1, then shown to the
                ' user, and the method returns False. Rows already updated before the failure keep
                ' their new values.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                System.Windows.MessageBox.Show("明細種別_明細種類_設定_表示 に失敗しました")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Entry point for showing a definition. strprm is handed to Get_PropertySettei, and
        ''' whatever that call leaves in the locals below is what appears in the grid.
        ''' </summary>
        Public Function GcSSCodeTukekaeTeigi_Disp(ByVal lstT400 As List(Of T400Row), ByRef gcSS As GcSpreadGrid, ByVal strprm As String) As Boolean
            Try
                ' GcSSCodeTukekaeTeigi_Disp_Syokika sets ColumnCount to 21, so the layout runs
                ' only on the first call for a grid. Later calls skip it and only rewrite values.
                If gcSS.ColumnCount = 10 Then
                    Call GcSSCodeTukekaeTeigi_Disp_Syokika(lstT400, gcSS)
                End If
                Dim intLevel As Integer = 0
                Dim intAll As Integer = 0
                Dim l_end(20) As Integer
                Dim l_start(20) As Integer
                Dim l_step(20) As Integer
                Dim l_endK(20) As Integer
                Dim l_startK(20) As Integer
                Dim l_cd1(20) As String
                Dim l_cd2(20) As String
                Dim lst明細名称(20) As String
                Dim lstA010Name(20) As String
                Dim lstCsvNo(20) As String

                Dim strレベル優先 As String = ""

                Dim strCodeTukekae As String = ""
                Dim str設計単位名 As String = ""
                Dim str明細種類 As String = ""
                Dim str明細種類リスト As String = ""
                ' The arrays are all sized 0-20, matching the 21 entries used by 明細種別_明細種類_設定.
                Call Get_PropertySettei(strprm, _
                intLevel, intAll, strレベル優先, str設計単位名, str明細種類, str明細種類リスト, _
                l_cd1, l_cd2, lstCsvNo, lst明細名称, lstA010Name, _
                l_end, l_start, l_endK, l_startK, strCodeTukekae)
                ' i steps from row 3 to row 9, so the seven values land in column 4 of those rows
                ' in the order written. These are the value cells created by
                ' GcSSCodeTukekaeTeigi_Disp_Syokika.
                Dim i As Integer
                i = 3
                gcSS.Cells(i, 4).Value = strレベル優先
                i = i + 1
                gcSS.Cells(i, 4).Value = intLevel
                i = i + 1
                gcSS.Cells(i, 4).Value = intAll
                i = i + 1
                gcSS.Cells(i, 4).Value = str設計単位名
                i = i + 1
                gcSS.Cells(i, 4).Value = str明細種類
                i = i + 1
                gcSS.Cells(i, 4).Value = str明細種類リスト
                i = i + 1
                gcSS.Cells(i, 4).Value = strCodeTukekae

                'レベル別
                Dim iSS As Integer = 14
                Dim iLevel As Integer = 10

                '直接指示
                iLevel = 10
                ' Both calls start at row 14 (iSS) and receive the same arrays, differing only in
                ' iLevel: 10, then 0. The value 10 equals SET枠, the column offset of the right
                ' block in the layout method.
                GcSSCodeTukekaeTeigi_Disp_Sub(iSS, iLevel, l_cd1, l_cd2, _
                lst明細名称, lstA010Name, lstCsvNo, l_end, l_start, l_endK, _
                l_startK, lstT400, gcSS)
                '直接設定
                iLevel = 0
                GcSSCodeTukekaeTeigi_Disp_Sub(iSS, iLevel, l_cd1, l_cd2, _
                lst明細名称, lstA010Name, lstCsvNo, l_end, l_start, l_endK, _
                l_startK, lstT400, gcSS)


                ' The grid is shown only after filling. Built-in row and column headers are hidden
                ' because the sheet draws its own headings in rows 2 and 13.
                gcSS.Visibility = Visibility.Visible
                gcSS.RowHeader.IsVisible = False
                gcSS.ColumnHeader.IsVisible = False

                Dim abx As New H2_Insatu_ViewModelCodeTukekae

                Return True
            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                System.Windows.MessageBox.Show("GcSSCodeTukekaeTeigi_Disp に失敗しました")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Builds the fixed sheet: a settings table in rows 2-9 and two mirrored level blocks in
        ''' rows 13-23. It must run before any values are written, since it grows the grid to 100
        ''' rows and 21 columns.
        ''' </summary>
        Public Function GcSSCodeTukekaeTeigi_Disp_Syokika(ByVal lstT400 As List(Of T400Row), ByRef gcSS As GcSpreadGrid) As Boolean
            Try
                ' The grid itself is made non-focusable, while each editable value cell below is
                ' marked Focusable individually.
                gcSS.Focusable = False
                ' Built-in grid lines are hidden, so only the borders drawn by SetBorder appear.
                gcSS.HorizontalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
                gcSS.VerticalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
                Dim l_end(20) As Integer
                Dim l_start(20) As Integer
                Dim l_step(20) As Integer
                Dim l_endK(20) As Integer
                Dim l_startK(20) As Integer

                Dim lst明細名称(20) As String
                Dim lst別名称1(20) As String
                Dim lst別名称2(20) As String
                ' Widths for columns 0-2 are set before the column count grows. Column 1's 150 is
                ' later replaced by 80 in the header section.
                gcSS.Rows(0).Height = 20
                gcSS.Columns(0).Width = 20
                gcSS.Columns(1).Width = 150
                gcSS.Columns(2).Width = 20

                ' Columns 0-20: the left block uses 1-9, column 10 is a spacer, and the right
                ' block uses 11-19.
                gcSS.RowCount = 100
                gcSS.ColumnCount = 21
                Dim ColNo As Integer
                ColNo = 3
                ' Row 3 is the level checkbox that 明細種別_明細種類_設定_表示 reads as a Boolean.
                gcSS.Cells(ColNo, 4).CellType = New CheckBoxCellType
                gcSS.Cells(ColNo, 1).Value = "レベル指定をする"
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                gcSS.Cells(ColNo, 1).Value = "レベル優先の範囲(直工)"
                Dim cb1 As New ComboBoxCellType
                ' One ComboBoxCellType instance, cb1, is assigned to both row 4 and row 5. Both
                ' offer levels 1 through 9.
                cb1.ItemsSource = {1, 2, 3, 4, 5, 6, 7, 8, 9}
                gcSS.Cells(ColNo, 4).CellType = cb1
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                gcSS.Cells(ColNo, 1).Value = "レベル優先の範囲(経費)"
                gcSS.Cells(ColNo, 4).CellType = cb1
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                Dim cb3 As New ComboBoxCellType
                ' The two choices containing 明細種類 are the ones that make 明細種別_明細種類_設定 use the
                ' user's kind list.
                cb3.ItemsSource = {"縦", "横", "A-B-C", "A-B-C_重複無視", "明細種類_縦", "明細種類_横"}
                gcSS.Cells(ColNo, 1).Value = "コード付方向"
                gcSS.Cells(ColNo, 4).CellType = cb3
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                Dim cb4 As New CheckBoxCellType
                gcSS.Cells(ColNo, 1).Value = "コード同一チェック"
                gcSS.Cells(ColNo, 4).CellType = cb4
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                Dim cb2 As New CheckBoxCellType
                gcSS.Cells(ColNo, 1).Value = "合算時に設計単位にコード付"
                gcSS.Cells(ColNo, 4).CellType = cb2
                gcSS.Cells(ColNo, 4).Focusable = True

                ColNo = ColNo + 1
                Dim ct4 As New TextCellType
                gcSS.Cells(ColNo, 1).Value = "明細種類リスト"
                gcSS.Cells(ColNo, 4).CellType = ct4
                gcSS.Cells(ColNo, 4).Focusable = True

                gcSS(2, 4).Background = New SolidColorBrush(Colors.LightBlue)

                ' In rows 2-9, each label spans columns 1-3 and each value spans columns 4-5. With
                ' the widths set later, that is 80+20+120=220 for labels and 60+60=120 for values.
                ' Rows 3-5, the level settings, get a green label.
                For i As Integer = 2 To 9
                    gcSS(i, 1).ColumnSpan = 3
                    gcSS(i, 4).ColumnSpan = 2
                    Select Case i
                        Case 3, 4, 5
                            gcSS(i, 1).Background = New SolidColorBrush(Colors.LightGreen)
                        Case Else
                            gcSS(i, 1).Background = New SolidColorBrush(Colors.LightBlue)
                    End Select
                Next
                gcSS(2, 1).Value = "項目名"
                gcSS(2, 4).Value = "設定値"
                '見出しだけに外枠
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    2, 1, 8, 5),
                    New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Inside)
                ' CellRange takes (row, column, rowCount, columnCount). So (2,1,8,5) covers rows
                ' 2-9 and columns 1-5: the thin lines above fill its inside, and this dash-dot-dot
                ' line frames it. The next two calls outline the label column and the header row.
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    2, 1, 8, 5),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                '項目名称
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    2, 1, 8, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                '項目名称
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    2, 1, 1, 5),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)

                ' ColS is the first data row, with headers on row ColS-1 = 13. SET枠 is both the
                ' spacer column and the right block's offset. The loops colour header row 13
                ' across columns 1-9 green and 11-19 blue, and column 1 green and column 11 blue
                ' down rows 13-23.
                Dim ColS As Integer
                Dim SET枠 As Integer
                ColS = 14
                SET枠 = 10
                For x As Integer = 1 To SET枠 - 1
                    gcSS(ColS - 1, x).Background = New SolidColorBrush(Colors.LightGreen)
                    gcSS(ColS - 1, SET枠 + x).Background = New SolidColorBrush(Colors.LightBlue)
                Next
                For x As Integer = ColS - 1 To ColS + 9
                    gcSS(x, 1).Background = New SolidColorBrush(Colors.LightGreen)
                    gcSS(x, SET枠 + 1).Background = New SolidColorBrush(Colors.LightBlue)
                Next
                '################  level  左
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 1, 11, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                ' Rows 13-23 are one header plus ten data rows, matching labels 0-9. Columns 1-9
                ' form the left block.
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 1, 11, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Inside)
                '項目名称
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 1, 1, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                ' Separate outlines around columns 2-3 and 6-7 split each block into its 直工 group
                ' and its 経費 group.
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 2, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 3, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 6, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, 7, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)

                '################  level  右
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 1, 11, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                ' The right block repeats the left one's borders, shifted by SET枠 to columns
                ' 11-19.
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 1, 11, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Inside)
                '項目名称
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 1, 1, SET枠 - 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 2, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 3, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 6, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)
                gcSS.SetBorder(New GrapeCity.Windows.SpreadGrid.CellRange(
                    ColS - 1, SET枠 + 7, 11, 1),
                    New BorderLine(Colors.Black, BorderLineStyle.DashDotDot), SetBorderOptions.Outline)

                '####################################
                '### 見出し 左
                gcSS.Cells(ColS - 1, 1).Value = "項目名"
                ' These widths apply to whole columns, so they also size the settings table in
                ' rows 2-9 above.
                gcSS.Cells.Columns(1).Width = 80
                gcSS.Cells(ColS - 1, 2).Value = "✔"
                gcSS.Cells.Columns(2).Width = 20
                gcSS.Cells(ColS - 1, 3).Value = "フォーマット"
                gcSS.Cells.Columns(3).Width = 120
                gcSS.Cells(ColS - 1, 4).Value = "直工始No"
                gcSS.Cells.Columns(4).Width = 60
                gcSS.Cells(ColS - 1, 5).Value = "直工ｽﾃｯﾌﾟ"
                gcSS.Cells.Columns(5).Width = 60

                gcSS.Cells(ColS - 1, 6).Value = "✔"
                gcSS.Cells.Columns(6).Width = 20
                gcSS.Cells(ColS - 1, 7).Value = "経費フォーマット"
                gcSS.Cells.Columns(7).Width = 120
                gcSS.Cells(ColS - 1, 8).Value = "経費始No"
                gcSS.Cells.Columns(8).Width = 60
                gcSS.Cells(ColS - 1, 9).Value = "経費ｽﾃｯﾌﾟ"
                gcSS.Cells.Columns(9).Width = 60
                '### 見出し 右
                gcSS.Cells.Columns(SET枠).Width = 10
                ' The right headers mirror the left ones at offset SET枠. Its columns 11 and 13 are
                ' the ones 明細種別_明細種類_設定_表示 refills.
                gcSS.Cells(ColS - 1, SET枠 + 1).Value = "項目名"
                gcSS.Cells.Columns(SET枠 + 1).Width = 80
                gcSS.Cells(ColS - 1, SET枠 + 2).Value = "✔"
                gcSS.Cells.Columns(SET枠 + 2).Width = 20
                gcSS.Cells(ColS - 1, SET枠 + 3).Value = "フォーマット"
                gcSS.Cells.Columns(SET枠 + 3).Width = 120
                gcSS.Cells(ColS - 1, SET枠 + 4).Value = "直工始No"
                gcSS.Cells.Columns(SET枠 + 4).Width = 60
                gcSS.Cells(ColS - 1, SET枠 + 5).Value = "直工ｽﾃｯﾌﾟ"
                gcSS.Cells.Columns(SET枠 + 5).Width = 60

                gcSS.Cells(ColS - 1, SET枠 + 6).Value = "✔"
                gcSS.Cells.Columns(SET枠 + 6).Width = 20
                gcSS.Cells(ColS - 1, SET枠 + 7).Value = "経費フォーマット"
                gcSS.Cells.Columns(SET枠 + 7).Width = 120
                gcSS.Cells(ColS - 1, SET枠 + 8).Value = "経費始No"
                gcSS.Cells.Columns(SET枠 + 8).Width = 60
                gcSS.Cells(ColS - 1, SET枠 + 9).Value = "経費ｽﾃｯﾌﾟ"
                gcSS.Cells.Columns(SET枠 + 9).Width = 60

                Return True
            Catch ex As Exception
                ' Same handling as the other methods. On failure the sheet keeps whatever layout
                ' was applied before the exception.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                System.Windows.MessageBox.Show("GcSSCodeTukekaeTeigi_Disp_Syokika に失敗しました")
            End Try
            Return False
        End Function

    End Class

End Namespace
