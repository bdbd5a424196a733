' Lays out the header area of a Hiroshima breakdown sheet in a GcSpreadGrid: form and title rows,
' the project and contractor block, ten subcontractor columns, the caption row above the detail
' lines, then borders, backgrounds and column widths. Header locking is left to the
' H2_HiroshimaUtiwake object at the end. Fukuyama report kinds go to a separate layout method and
' return at once. The 内訳鑑出力項目簡略 flag switches between a short block (rows 5–6) and a full one
' (rows 5–9). The caption row sits at 11 plus the offset from Get内訳明細開始RowOffset, and most label
' text is looked up through Get項目名表示値 by a fixed key.
Option Strict Off
Imports System.ComponentModel
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged
    ''' <summary>設計書、見積書の内訳書入力シートのSpread設定を行います。</summary>
    ''' <param name="GcSp"></param>
    ''' <param name="Hirosimautiwake"></param>
    Public Sub Disp_Preview_Hiroshima_SSSet(
            ByRef GcSp As GcSpreadGrid, Hirosimautiwake As H2_HiroshimaUtiwake, blnLocked As Boolean?)

        ' The three Fukuyama kinds use their own layout. Exit Sub skips everything below for them,
        ' including this method's own Set内訳書_HeaderLock call.
        Select Case Hirosimautiwake.帳票種類
            Case 広島県内訳書種類.福山市上下水道工事, 広島県内訳書種類.福山市道路, 広島県内訳書種類.福山市下水道
                Call Disp_Preview_Hiroshima_SSSet_Fukuyama(GcSp, Hirosimautiwake, blnLocked)
                Exit Sub
        End Select

        ' The stored height is applied only when it is positive, so zero or a negative value keeps
        ' the grid's current default. This must run before rows 1 and 3 are set to twice
        ' DefaultRowHeight, or those rows would double the old height.
        If _SSHiroshimaDefaultHeight > 0 Then
            If GcSp.DefaultRowHeight <> _SSHiroshimaDefaultHeight Then GcSp.DefaultRowHeight = _SSHiroshimaDefaultHeight
        End If

        ' Columns are used as: 0 left margin, 1–11 the main-contractor side, 12 the
        ' technical-proposal column, 13 a narrow gap, 14 a second main-contractor column, 15–24
        ' the subcontractors and 25 a right margin.
        GcSp.ColumnCount = 26
        Dim StartRowOffset = 0

        ' The offset moves only the warning row (10 + offset) and the caption row (11 + offset).
        ' The header block in rows 0–9 stays fixed. With an offset of 0 the captions land on row
        ' 11; with 2 they land on row 13.
        StartRowOffset = Hirosimautiwake.Get内訳明細開始RowOffset

        ' Default grid lines are hidden, so the only lines shown are those drawn with SetBorder
        ' below.
        GcSp.VerticalGridLine = New BorderLine(System.Windows.Media.Colors.Transparent, BorderLineStyle.None)
        GcSp.HorizontalGridLine = New BorderLine(System.Windows.Media.Colors.Transparent, BorderLineStyle.None)

        ' This single light-yellow brush is shared by every cell that gets the yellow background
        ' below.
        Dim bgc As Windows.Media.Brush = New Windows.Media.SolidColorBrush(System.Windows.Media.ColorConverter.ConvertFromString("#FFFFFFC0"))
        ' Column headers end up hidden whatever Program_Mode is; row headers are hidden as well.
        If Global_Variable.Program_Mode = 1 Then
            GcSp.ColumnHeader.IsVisible = False
        Else
            GcSp.ColumnHeader.IsVisible = False
        End If
        GcSp.RowHeader.IsVisible = False

        ' This sets the base font for the whole grid. The title cells below override it with ＭＳ
        ' Ｐゴシック.
        GcSp.FontFamily = New Windows.Media.FontFamily("MS PMincho")

        ' Row 0 shows the form label, which is "様式3" for 地域維持業務 and "様式２" otherwise.
        With GcSp.Cells(0, 1)
            .Text = "様式２"
            If Hirosimautiwake.帳票種類 = 広島県内訳書種類.地域維持業務 Then
                .Text = "様式3"
            End If
            .ColumnSpan = 23
            .FontSize = 21
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With

        ' Row 3 holds two title boxes, each 11 columns wide: columns 1–11 for the main
        ' contractor's breakdown and 14–24 for the subcontractors.
        With GcSp.Cells(3, 1)
            .Text = Hirosimautiwake.Get項目名表示値("工事費の内訳")
            .ColumnSpan = 11
            .FontSize = 21
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .FontFamily = New Windows.Media.FontFamily("ＭＳ Ｐゴシック")
        End With
        With GcSp.Cells(3, 14)
            .Text = Hirosimautiwake.Get項目名表示値("下請負人及び見積額")
            .ColumnSpan = 11
            .FontSize = 21
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .FontFamily = New Windows.Media.FontFamily("ＭＳ Ｐゴシック")
        End With
        GcSp.Rows(3).Height = GcSp.DefaultRowHeight * 2

        With GcSp.Cells(1, 1)
            .Text = Hirosimautiwake.Get項目名表示値("「工事費の内訳」及び「下請負人及び見積額」")
            .ColumnSpan = 23
            .FontSize = 26
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .FontFamily = New Windows.Media.FontFamily("ＭＳ Ｐゴシック")
        End With
        GcSp.Rows(1).Height = GcSp.DefaultRowHeight * 2

        With GcSp.Cells(6, 1)
            .Text = "工事名"
            ' The literal assigned just above is immediately replaced, so only the lookup result
            ' is displayed.
            .Text = Hirosimautiwake.Get項目名表示値("工事名")
            .ColumnSpan = 4
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With
        ' The project-location row 8 is labelled only in the full layout; the short layout has no
        ' rows 7–9.
        If Not Hirosimautiwake.内訳鑑出力項目簡略 Then
            With GcSp.Cells(8, 1)
                .Text = "工事場所"
                .Text = Hirosimautiwake.Get項目名表示値("工事場所")
                .ColumnSpan = 4
                .HorizontalAlignment = CellHorizontalAlignment.Left
            End With
        End If
        ' The row 5 label cell spans columns 8–10, matching the label column used by rows 6–9.
        GcSp.Cells(5, 8).ColumnSpan = 3
        With GcSp.Cells(6, 8)
            .Text = "会社名"
            .Text = Hirosimautiwake.Get項目名表示値("商号又は名称")
            .ColumnSpan = 3
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        If Not Hirosimautiwake.内訳鑑出力項目簡略 Then
            With GcSp.Cells(7, 8)
                .Text = Hirosimautiwake.Get項目名表示値("建設業許可番号")
                .ColumnSpan = 3
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            With GcSp.Cells(8, 8)
                .Text = Hirosimautiwake.Get項目名表示値("配置技術者相当職の年収(万円)")
                .ColumnSpan = 3
                .FontSize = 12
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            With GcSp.Cells(9, 8)
                .Text = Hirosimautiwake.Get項目名表示値("所要工期(日数)")
                .ColumnSpan = 3
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
        End If
        ' Step 3 visits only columns 11 and 14, labelling both as the main contractor in row 5.
        ' Their spans in rows 5–9 are reset to 1 so that no earlier span runs over the
        ' neighbouring columns.
        For lngColumn As Integer = 11 To 14 Step 3
            GcSp.Cells(5, lngColumn).Text = Hirosimautiwake.Get項目名表示値("元請負人")
            For lngRow = 5 To 9
                GcSp.Cells(lngRow, lngColumn).ColumnSpan = 1
                GcSp.Cells(lngRow, lngColumn).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
        Next
        ' One number cell type instance is shared by every annual-income (row 8) and days (row 9)
        ' input cell below.
        Dim V_Ct_NumberType As New GrapeCity.Windows.SpreadGrid.NumberCellType
        V_Ct_NumberType.SpinButtonVisibility = CellButtonVisibility.Visible
        V_Ct_NumberType.DropDownButtonVisibility = CellButtonVisibility.Hidden
        V_Ct_NumberType.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")

        If Not Hirosimautiwake.内訳鑑出力項目簡略 Then
            Select Case Hirosimautiwake.帳票種類
                ' The two sewer kinds leave row 8 with the default cell type; every other kind
                ' gets the number type there.
                Case 広島県内訳書種類.広島市下水道工事, 広島県内訳書種類.広島県下水道工事

                Case Else
                    GcSp.Cells(8, 11).CellType = V_Ct_NumberType
            End Select

            GcSp.Cells(9, 11).CellType = V_Ct_NumberType

        End If


        ' Labels the ten subcontractor columns 15–24 in row 5. For example, lngColumn 3 puts the
        ' looked-up label followed by "-3" in column 17. The number types for rows 8 and 9 are
        ' added only in the full layout, with the same sewer exception as column 11.
        For lngColumn As Integer = 1 To 10

            GcSp.Cells(5, (14 + lngColumn)).Text = Hirosimautiwake.Get項目名表示値("下請負人") & "-" & lngColumn
            If Hirosimautiwake.内訳鑑出力項目簡略 Then
                For lngRow = 5 To 6
                    GcSp.Cells(lngRow, (14 + lngColumn)).HorizontalAlignment = CellHorizontalAlignment.Center
                Next lngRow
            Else
                For lngRow = 5 To 9
                    GcSp.Cells(lngRow, (14 + lngColumn)).HorizontalAlignment = CellHorizontalAlignment.Center
                Next lngRow

                Select Case Hirosimautiwake.帳票種類
                    Case 広島県内訳書種類.広島市下水道工事, 広島県内訳書種類.広島県下水道工事
                    Case Else
                        GcSp.Cells(8, (14 + lngColumn)).CellType = V_Ct_NumberType
                End Select

                GcSp.Cells(9, (14 + lngColumn)).CellType = V_Ct_NumberType

            End If
        Next lngColumn
        ' CellRange takes (row, column, rowCount, columnCount), so the row count is 2 for the
        ' short block and 5 for the full one. Columns 8–11 get a medium outer box with a thin
        ' bottom. Column 11 gets a thin left line, and columns 14–24 get a full thin grid.
        If Hirosimautiwake.内訳鑑出力項目簡略 Then
            GcSp.SetBorder(New CellRange(5, 8, 2, 4), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
            GcSp.SetBorder(New CellRange(5, 8, 2, 4), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
            GcSp.SetBorder(New CellRange(5, 11, 2, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
            GcSp.SetBorder(New CellRange(5, 14, 2, 11), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top Or SetBorderOptions.Middle Or SetBorderOptions.Bottom)
        Else
            GcSp.SetBorder(New CellRange(5, 8, 5, 4), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
            GcSp.SetBorder(New CellRange(5, 8, 5, 4), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
            GcSp.SetBorder(New CellRange(5, 11, 5, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
            GcSp.SetBorder(New CellRange(5, 14, 5, 11), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top Or SetBorderOptions.Middle Or SetBorderOptions.Bottom)
        End If
        ' These draw the two row 3 title boxes. The left line on column 25 draws the edge between
        ' columns 24 and 25.
        GcSp.SetBorder(New CellRange(3, 1, 1, 11), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
        GcSp.SetBorder(New CellRange(3, 14, 1, 11), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
        GcSp.SetBorder(New CellRange(3, 25, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)

        ' The project box in columns 1–6 covers row 6 only in the short layout and rows 6–9
        ' otherwise. In the full layout, row 8 also gets a thin right line on column 6.
        If Hirosimautiwake.内訳鑑出力項目簡略 Then
            GcSp.SetBorder(New CellRange(6, 1, 1, 6), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
        Else
            GcSp.SetBorder(New CellRange(6, 1, 4, 6), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
            GcSp.SetBorder(New CellRange(8, 1, 1, 6), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Right)
        End If
        ' Label columns 8–10 are yellow and column 14 is black for each block row; the row range
        ' follows the same short or full split as the borders.
        If Hirosimautiwake.内訳鑑出力項目簡略 Then
            For lngRow = 5 To 6
                GcSp(lngRow, 8).Background = bgc
                GcSp(lngRow, 9).Background = bgc
                GcSp(lngRow, 10).Background = bgc
                GcSp(lngRow, 14).Background = Windows.Media.Brushes.Black
            Next lngRow
        Else
            For lngRow = 5 To 9
                GcSp(lngRow, 8).Background = bgc
                GcSp(lngRow, 9).Background = bgc
                GcSp(lngRow, 10).Background = bgc
                GcSp(lngRow, 14).Background = Windows.Media.Brushes.Black
            Next lngRow
        End If

        GcSp(5, 11).Background = bgc
        For lngColumn = 14 To 24
            ' A new green brush is created for each cell. Row 5 of column 14 starts out black from
            ' the loop above and is turned green here.
            GcSp(5, lngColumn).Background = New Windows.Media.SolidColorBrush(System.Windows.Media.ColorConverter.ConvertFromString("#FF92D050"))
        Next
        'システム使用時
        For lngColumn = 1 To 11
            ' The left title box in columns 1–11 is yellow. The right box in 14–24 is green, and
            ' its Foreground is cleared so that no cell-level text colour is set.
            GcSp(3, lngColumn).Background = bgc
        Next
        For lngColumn = 14 To 24
            GcSp(3, lngColumn).Background = New Windows.Media.SolidColorBrush(System.Windows.Media.ColorConverter.ConvertFromString("#FF92D050"))
            GcSp(3, lngColumn).Foreground = Nothing
        Next
        If Hirosimautiwake.内訳鑑出力項目簡略 Then
            Select Case Hirosimautiwake.帳票種類
                Case 広島県内訳書種類.植栽管理業務
                    ' The range is 1 row, matching the short layout, which colours
                    ' only row 6.
                    GcSp.SetBorder(New CellRange(6, 5, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
                    For lngColumn As Integer = 1 To 4
                        GcSp(6, lngColumn).Background = bgc
                    Next
            End Select

        Else
            Select Case Hirosimautiwake.帳票種類
                Case 広島県内訳書種類.植栽管理業務
                    ' For 植栽管理業務 the project cells in columns 1–4 are also yellow, with a thin
                    ' line at the left of column 5, across rows 6–9 in the full layout.
                    GcSp.SetBorder(New CellRange(6, 5, 4, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
                    For lngRow As Integer = 6 To 9
                        For lngColumn As Integer = 1 To 4
                            GcSp(lngRow, lngColumn).Background = bgc
                        Next
                    Next
            End Select
        End If

        GcSp.Cells(11 + StartRowOffset, 1).Text = "費目・工種明細など"
        ' As with the other labels, the lookup result replaces the literal assigned on the line
        ' before.
        GcSp.Cells(11 + StartRowOffset, 1).Text = Hirosimautiwake.Get項目名表示値("費目・工種明細など")
        GcSp.Cells(11 + StartRowOffset, 1).ColumnSpan = 6
        GcSp.Cells(11 + StartRowOffset, 1).HorizontalAlignment = CellHorizontalAlignment.Center

        GcSp.Cells(11 + StartRowOffset, 7).Text = "規格１・規格２"
        GcSp.Cells(11 + StartRowOffset, 7).Text = Hirosimautiwake.Get項目名表示値("規格１・規格２")
        ' A lookup result of "NULL" means no standard column is shown. The cell is then cleared
        ' and the item caption is widened from 6 to 8 columns, covering 1–8. Otherwise columns 7–8
        ' hold the standard caption.
        If GcSp.Cells(11 + StartRowOffset, 7).Text = "NULL" Then
            GcSp.Cells(11 + StartRowOffset, 7).Text = Nothing
            GcSp.Cells(11 + StartRowOffset, 1).ColumnSpan = 8
        Else
            GcSp.Cells(11 + StartRowOffset, 7).ColumnSpan = 2
            GcSp.Cells(11 + StartRowOffset, 7).HorizontalAlignment = CellHorizontalAlignment.Center
        End If

        GcSp.Cells(11 + StartRowOffset, 9).Text = "単位"
        GcSp.Cells(11 + StartRowOffset, 9).HorizontalAlignment = CellHorizontalAlignment.Center

        GcSp.Cells(11 + StartRowOffset, 10).Text = "数量"
        GcSp.Cells(11 + StartRowOffset, 10).HorizontalAlignment = CellHorizontalAlignment.Center

        GcSp.Cells(11 + StartRowOffset, 11).Text = "金額(円)"
        GcSp.Cells(11 + StartRowOffset, 11).HorizontalAlignment = CellHorizontalAlignment.Center

        GcSp.Cells(11 + StartRowOffset, 14).HorizontalAlignment = CellHorizontalAlignment.Center
        For lngColumn = 1 To 10
            GcSp.Cells(11 + StartRowOffset, 14 + lngColumn).HorizontalAlignment = CellHorizontalAlignment.Center
        Next lngColumn
        ' The technical-proposal captions (rows 10 and 11 + offset, column 12) are written only
        ' when the column is visible. The centre alignment after the block is applied either way.
        If Hirosimautiwake.技術提案列Visible Then
            GcSp.Cells(10 + StartRowOffset, 12).Text = Hirosimautiwake.Get項目名表示値("(※)")
            GcSp.Cells(10 + StartRowOffset, 12).HorizontalAlignment = CellHorizontalAlignment.Right
            GcSp.Cells(11 + StartRowOffset, 12).Text = Hirosimautiwake.Get項目名表示値("技術提案の内容")
            GcSp.Cells(11 + StartRowOffset, 12).FontSize = 12
        End If
        GcSp.Cells(11 + StartRowOffset, 12).HorizontalAlignment = CellHorizontalAlignment.Center

        '2010/09/16:コメントを付加
        Dim V_Ct_TextType As New GrapeCity.Windows.SpreadGrid.TextCellType
        ' The same message is used as the watermark and as the text. The cell is red and locked,
        ' and it spans columns 0–9 in the row just above the captions.
        V_Ct_TextType.WatermarkNull = "↓Excelに出力しない明細行はチェックを外してください。"
        V_Ct_TextType.TextWrapping = System.Windows.TextWrapping.WrapWithOverflow
        With GcSp.Cells(10 + StartRowOffset, 0)
            .Text = "↓Excelに出力しない明細行はチェックを外してください。"
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .CellType = V_Ct_TextType
            .ColumnSpan = 10
            .Foreground = Windows.Media.Brushes.Red
            .Locked = True
        End With

        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 1, 1, 6), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 7, 1, 2), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top)
        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 9, 1, 3), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top Or SetBorderOptions.Middle Or SetBorderOptions.Bottom)
        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 14, 1, 11), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left Or SetBorderOptions.Center Or SetBorderOptions.Right Or SetBorderOptions.Top Or SetBorderOptions.Middle Or SetBorderOptions.Bottom)
        ' Columns 1–12 get a medium right edge at column 12, and column 1 gets a medium left edge,
        ' framing the main-contractor captions.
        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 1, 1, 12), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Right)
        GcSp.SetBorder(New CellRange(11 + StartRowOffset, 1, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Left)
        If Hirosimautiwake.技術提案列Visible Then
            GcSp.SetBorder(New CellRange(11 + StartRowOffset, 12, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Center)
        Else
            GcSp.SetBorder(New CellRange(11 + StartRowOffset, 11, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, BorderLineStyle.Medium), SetBorderOptions.Center)
        End If

        ' In the caption row, columns 1–11 are yellow and 14–24 are green. Columns 12 and 13 keep
        ' their existing background.
        For lngColumn = 1 To 24
            If lngColumn <> 12 AndAlso lngColumn <> 13 Then
                If lngColumn > 13 Then
                    GcSp(11 + StartRowOffset, lngColumn).Background = New Windows.Media.SolidColorBrush(System.Windows.Media.ColorConverter.ConvertFromString("#FF92D050"))
                    GcSp(11 + StartRowOffset, lngColumn).Foreground = Nothing '黒文字

                Else
                    GcSp(11 + StartRowOffset, lngColumn).Background = bgc

                    '黒文字
                    GcSp(11 + StartRowOffset, lngColumn).Foreground = Nothing

                End If
            Else

            End If
        Next lngColumn

        ' Widths are fixed per column: the narrow columns 1–5 sit beside a wide column 6 for item
        ' names. Columns 11–24 are 100 wide except for the gap column 13, which is 10.
        GcSp.Columns(0).Width = 25
        For lngColumn As Integer = 1 To 5
            GcSp.Columns(lngColumn).Width = 17
        Next
        GcSp.Columns(6).Width = 200
        GcSp.Columns(7).Width = 80
        GcSp.Columns(8).Width = 70
        GcSp.Columns(9).Width = 50
        GcSp.Columns(10).Width = 60
        For lngColumn As Integer = 11 To 24
            If lngColumn = 13 Then
                GcSp.Columns(lngColumn).Width = 10
            ElseIf lngColumn = 12 Then
                GcSp.Columns(lngColumn).Width = 100
            Else
                GcSp.Columns(lngColumn).Width = 100
            End If

        Next
        ' ColumnCount was set to 26 at the start of this path, so the right margin column 25
        ' normally exists when this line runs.
        If GcSp.ColumnCount = 26 Then GcSp.Columns(25).Width = 25

        ' Locking is applied last, after every header cell has its type and text. blnLocked is
        ' passed on unchanged, including Nothing.
        Hirosimautiwake.Set内訳書_HeaderLock(GcSp, blnLocked)
    End Sub


End Class
