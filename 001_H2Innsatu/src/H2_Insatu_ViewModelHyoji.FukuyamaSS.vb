' Lays out the fixed header area of a two-part breakdown sheet on a GrapeCity spread grid: a title
' block, orderer, work name and place lines, a signature block, and two headed tables side by
' side, with the cost breakdown in columns 1–11 and the prime and subcontractor estimates in
' columns 14–24. Label text comes from the passed H2_HiroshimaUtiwake through Get項目名表示値, and its
' FukuyamaVersion value picks one of three column header layouts. The grid's previous default row
' height is kept in _SSHiroshimaDefaultHeight before it is changed. The grid and the lock flag are
' then handed to Set内訳書_HeaderLock on the same object as the final step.
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports SkClasses

Imports GrapeCity.Windows.SpreadGrid.Editors


Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged


    '2020/10/06現在福山バージョンからの条件
    Public Sub Disp_Preview_Hiroshima_SSSet_Fukuyama(ByRef GcSp As GcSpreadGrid, Hirosimautiwake As H2_HiroshimaUtiwake, blnLocked As Boolean?)


        '内訳書 ******************************************************************------01013 2020/10/01
        GcSp.ColumnCount = 26
        ' Grid lines are hidden so that only the borders set explicitly below show on the sheet.
        GcSp.VerticalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
        GcSp.HorizontalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)

        ' Two fill brushes: the first shades the title and header cells of the left breakdown
        ' table (columns 1–11), and the second shades those of the right contractor table (columns
        ' 14–24).
        Dim targetBrush As SolidColorBrush = New SolidColorBrush(ColorConverter.ConvertFromString("#FFDCE6F1"))
        Dim targetBrush1 As SolidColorBrush = New SolidColorBrush(ColorConverter.ConvertFromString("#FFEBF1DE"))

        ' nn_Pos holds the header layout (0, 1 or 2), which is derived from intZyusei further
        ' down; both start at zero and are assigned before they are read.
        Dim nn_Pos As Integer = 0
        Dim intZyusei As Integer = 0
        '見出し行 

        If Global_Variable.Program_Mode = 1 Then
            GcSp.ColumnHeader.IsVisible = False
        Else
            GcSp.ColumnHeader.IsVisible = False
        End If
        GcSp.RowHeader.IsVisible = False
        GcSp.FontFamily = New FontFamily("MS PMincho")
        ' The old height is recorded only when the grid is not already at 18, so calling this
        ' method again on the same grid keeps the earlier saved height instead of storing 18 over
        ' it.
        If GcSp.DefaultRowHeight <> 18.0# Then
            _SSHiroshimaDefaultHeight = GcSp.DefaultRowHeight
            GcSp.DefaultRowHeight = 18.0#
        End If
        ' Row 0 carries the form number across columns 0–22.
        With GcSp.Cells(0, 0)
            .Text = "様式第２号"
            .ColumnSpan = 23
            .FontSize = 14.666#
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With
        GcSp.Rows(0).Height = 18.0#

        With GcSp.Cells(2, 5)
            .Text = Hirosimautiwake.Get項目名表示値("発注者")
            .ColumnSpan = 4
            .FontSize = 14.666#
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With
        GcSp.Rows(2).Height = 23.0#


        ' Row 10 holds the two table titles, each spanning 11 columns (1–11 on the left and 14–24
        ' on the right), which leaves columns 12 and 13 as the gap between the tables.
        With GcSp.Cells(10, 1)
            .Text = Hirosimautiwake.Get項目名表示値("工事費の内訳")
            .ColumnSpan = 11
            .FontSize = 16
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(10, 14)
            .Text = Hirosimautiwake.Get項目名表示値("下請負人及び見積額")
            .ColumnSpan = 11
            .FontSize = 16
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        GcSp.Rows(10).Height = 26.8


        ' The main title spans columns 1–25 in the tall row 1.
        With GcSp.Cells(1, 1)
            .Text = Hirosimautiwake.Get項目名表示値("「工事費の内訳」及び「下請負人及び見積額」")
            .ColumnSpan = 25
            .FontSize = 26.666#
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        GcSp.Rows(1).Height = 62.0#

        ' The row 7 and row 8 labels sit in column 5, and the bottom borders drawn later on
        ' columns 6–11 form the writing lines beside them.
        With GcSp.Cells(7, 5)
            .Text = "工事名"
            .Text = Hirosimautiwake.Get項目名表示値("工事名")
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
        GcSp.Rows(7).Height = 30.0#
        With GcSp.Cells(8, 5)
            .Text = "工事場所"
            .Text = Hirosimautiwake.Get項目名表示値("工事場所")
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
        GcSp.Rows(8).Height = 30.0#

        ' Rows 3–5 each pair a centred label in column 11 with a four-column entry area that
        ' starts at column 14 and is underlined later by bottom borders on columns 14–17.
        With GcSp.Cells(3, 11)
            .Text = "所" & "　　" & "在" & "　　" & "地"
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(3, 14)
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnSpan = 4
        End With
        GcSp.Rows(3).Height = 46.0#
        With GcSp.Cells(4, 11)
            .Text = Hirosimautiwake.Get項目名表示値("商号又は名称")
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(4, 14)
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnSpan = 4

        End With
        GcSp.Rows(4).Height = 35.0#
        With GcSp.Cells(5, 11)

            .Text = "代　表　者　名"
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(5, 14)
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnSpan = 4
        End With
        GcSp.Rows(5).Height = 35.0#


        ' The seal mark for the representative block sits in row 4 at column 18, just past the
        ' four-column entry area.
        With GcSp.Cells(4, 18)
            .Text = "印"
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With
        With GcSp.Cells(4, 25)

            ' Column 25 lies just past the last subcontractor column and gets the mark only when
            ' 下請負表示列数 is 3 or less; a value of 4, for example, leaves the cell blank.
            If Hirosimautiwake.下請負表示列数 > 3 Then .Text = "" Else .Text = "印"
            .HorizontalAlignment = CellHorizontalAlignment.Left
        End With

        ' Column 14 of the header rows is the prime contractor column, and both of its rows are
        ' locked so its heading stays fixed.
        GcSp.Cells(12, 14).Text = Hirosimautiwake.Get項目名表示値("元請負人")
        CType(GcSp.Cells(12, 14), SpreadElement).Locked = True
        CType(GcSp.Cells(13, 14), SpreadElement).Locked = True
        GcSp.Rows(12).Height = 23.0#
        GcSp.Rows(13).Height = 51.0#

        '14行目
        Dim NTY As New NumberCellType
        NTY.SpinButtonVisibility = 1
        NTY.DropDownButtonVisibility = 2
        NTY.DisplayFieldSet = New Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
        For Wk計 = 1 To 10
            ' Subcontractor headings fill columns 15–24 and are numbered 1 to 10; for example,
            ' column 17 gets the label followed by -3.
            GcSp.Cells(12, 14 + Wk計).Text = Hirosimautiwake.Get項目名表示値("下請負人") & "-" & Wk計
            CType(GcSp.Cells(12, 14 + Wk計), SpreadElement).HorizontalAlignment = CellHorizontalAlignment.Center
        Next
        '罫線
        GcSp.SetBorder(New CellRange(10, 1, 1, 11), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders)
        GcSp.SetBorder(New CellRange(10, 14, 1, 11), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders)
        GcSp.SetBorder(New CellRange(10, 25, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)

        For Wk計 = 1 To 11
            CType(GcSp(10, Wk計), SpreadElement).Background = targetBrush
        Next
        For Wk計 = 14 To 24
            CType(GcSp(10, Wk計), SpreadElement).Background = targetBrush1
        Next

        ' The version value chooses the layout: a value below the lower threshold gives 0, a value
        ' exactly equal to the other threshold gives 2, and every other value gives 1, including
        ' any value between the two thresholds.
        intZyusei = Hirosimautiwake.FukuyamaVersion

        ' n工種 is the first of the two header rows (12 and 13), and the note row above it is n工種 -
        ' 1.
        Dim n工種 As Integer = 12
        If intZyusei < 20200706 Then
            nn_Pos = 0
        Else
            If intZyusei = 20201001 Then
                '福山規定
                nn_Pos = 2
            Else
                nn_Pos = 1
            End If
        End If

        Select Case nn_Pos
            ' Layout 0 uses one item cell over columns 1–6 and a spec cell in column 7, and both
            ' span the two header rows.
            Case 0
                With GcSp.Cells(n工種, 1)
                    .Text = "費目・工種明細など"
                    .Text = Hirosimautiwake.Get項目名表示値("費目・工種明細など")
                    .ColumnSpan = 6
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 7)
                    .Text = "規格１・規格２"
                    .Text = Hirosimautiwake.Get項目名表示値("規格１・規格２")
                    .ColumnSpan = 1
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With


            ' Layout 2 splits the item area into four cells: columns 1–4 together, then columns 5,
            ' 6 and 7 each on their own.
            Case 2
                '福山規定
                With GcSp.Cells(n工種, 1)
                    .Text = Hirosimautiwake.Get項目名表示値("費目")
                    .ColumnSpan = 4
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 5)
                    .Text = Hirosimautiwake.Get項目名表示値("工種")
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 6)
                    .Text = Hirosimautiwake.Get項目名表示値("種別")
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 7)
                    .Text = Hirosimautiwake.Get項目名表示値("細別")
                    .ColumnSpan = 1
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With


            ' Layout 1, and any other value, uses a single item cell over columns 1–7.
            Case Else
                With GcSp.Cells(n工種, 1)
                    .Text = "費目・工種明細など"
                    .Text = Hirosimautiwake.Get項目名表示値("費目・工種・施工名称など")
                    .ColumnSpan = 7
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With


        End Select


        '数量・単位
        Select Case nn_Pos
            ' Layout 1 puts quantity in column 8 and unit in columns 9–10, while layouts 0 and 2
            ' swap the two.
            Case 1
                With GcSp.Cells(n工種, 8)
                    .Text = "数量"
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 9)
                    .Text = "単位"
                    .ColumnSpan = 2
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With

            Case 0, 2
                With GcSp.Cells(n工種, 8)
                    .Text = "単位"
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(n工種, 9)
                    .Text = "数量"
                    .ColumnSpan = 2
                    .RowSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
        End Select

        '金額(円)
        With GcSp.Cells(n工種, 11)
            ' The amount heading sits in column 11, the last column of the left table.
            .Text = "金額(円)"
            .RowSpan = 2
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        ' Headings in the contractor columns 14–24 are centred; their text was already set in row
        ' 12 above.
        GcSp.Cells(n工種, 14).HorizontalAlignment = CellHorizontalAlignment.Center
        '工事費の内訳 下請負人 
        For Wk計 = 1 To 10
            GcSp.Cells(n工種, 14 + Wk計).HorizontalAlignment = CellHorizontalAlignment.Center

        Next

        ' NU is a wrapping text cell type whose watermark repeats the note, so the hint still
        ' shows when the cell holds no value.
        Dim NU As New TextCellType
        NU.WatermarkNull = "↓Excelに出力しない明細行はチェックを外してください。"

        NU.TextWrapping = TextWrapping.WrapWithOverflow


        ' The red instruction note goes in row 11, just above the header rows, spanning columns
        ' 0–9, and it is locked.
        With GcSp.Cells(n工種 - 1, 0)
            .Text = "↓Excelに出力しない明細行はチェックを外してください。"
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .CellType = NU
            .ColumnSpan = 10
            .Foreground = Brushes.Red
            .Locked = True
        End With

        '枠線
        GcSp.SetBorder(New CellRange(n工種, 1, 2, 6), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders)
        ' Only layout 2 has separate cells at columns 5 and 6, so only it needs the extra left
        ' borders that divide the item box drawn over columns 1–6.
        If nn_Pos = 2 Then
            GcSp.SetBorder(New CellRange(n工種, 5, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
            GcSp.SetBorder(New CellRange(n工種, 6, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
        End If

        GcSp.SetBorder(New CellRange(n工種, 7, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders)
        ' The unit, quantity and amount columns (8–11) and the contractor columns (14–24) get
        ' inner lines as well as an outline.
        GcSp.SetBorder(New CellRange(n工種, 8, 2, 4), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders Or SetBorderOptions.Inside)
        GcSp.SetBorder(New CellRange(n工種, 14, 2, 11), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.AllBorders Or SetBorderOptions.Inside)

        GcSp.SetBorder(New CellRange(n工種, 14, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.None)

        ' A top line over columns 1–11, together with side lines on columns 1 and 11, frames the
        ' whole left header.
        GcSp.SetBorder(New CellRange(n工種, 1, 1, 11), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top)

        GcSp.SetBorder(New CellRange(n工種, 1, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
        GcSp.SetBorder(New CellRange(n工種, 11, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Right)

        ' These lines underline the work name and place rows and the three entry rows of the
        ' signature block.
        GcSp.SetBorder(New CellRange(7, 6, 1, 6), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
        GcSp.SetBorder(New CellRange(8, 6, 1, 6), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)

        GcSp.SetBorder(New CellRange(3, 14, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
        GcSp.SetBorder(New CellRange(4, 14, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
        GcSp.SetBorder(New CellRange(5, 14, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)

        ' Shades both header rows, using the first brush for columns 1–11 and the second for
        ' columns 14–24, and skips the gap columns 12 and 13.
        For Wk計 = 1 To 24
            If Wk計 <> 12 AndAlso Wk計 <> 13 Then
                If Wk計 > 13 Then
                    CType(GcSp(n工種, Wk計), SpreadElement).Background = targetBrush1
                    CType(GcSp(n工種 + 1, Wk計), SpreadElement).Background = targetBrush1
                Else
                    CType(GcSp(n工種, Wk計), SpreadElement).Background = targetBrush
                    CType(GcSp(n工種 + 1, Wk計), SpreadElement).Background = targetBrush
                End If
            End If
        Next
        GcSp.Columns(0).Width = 25.0#
        ' Layout 2 widens columns 1–4 to fit its separate first cell, so columns 1–10 total 496
        ' here, against 450 in the other layouts (52+73+121+101+45+29+29).
        If nn_Pos = 2 Then
            For Wk計 = 1 To 4
                GcSp.Columns(Wk計).Width = 30.0#
            Next
            GcSp.Columns(5).Width = 97.0#
            GcSp.Columns(6).Width = 97.0#
            GcSp.Columns(7).Width = 102.0#
            GcSp.Columns(8).Width = 40.0#
            GcSp.Columns(9).Width = 20.0#
            GcSp.Columns(10).Width = 20.0#
        Else
            For Wk計 = 1 To 4
                GcSp.Columns(Wk計).Width = 13.0#
            Next

            GcSp.Columns(5).Width = 73.0#
            GcSp.Columns(6).Width = 121.0#
            GcSp.Columns(7).Width = 101.0#
            GcSp.Columns(8).Width = 45.0#
            GcSp.Columns(9).Width = 29.0#
            GcSp.Columns(10).Width = 29.0#
        End If
        ' Column 11 is sized for the amount cell, 12 is hidden at zero width, 13 is a narrow gap,
        ' and 14–24 share one width; column 25 is not sized here.
        For Wk計 = 11 To 24
            If Wk計 = 11 Then
                GcSp.Columns(Wk計).Width = 101.0#
            ElseIf Wk計 = 12 Then
                GcSp.Columns(Wk計).Width = 0.0#

                GcSp.Columns(Wk計).IsVisible = False
            ElseIf Wk計 = 13 Then
                GcSp.Columns(Wk計).Width = 17.0#
            Else
                GcSp.Columns(Wk計).Width = 85.0#
            End If
        Next


        ' Runs last, after every header cell is placed, and passes the same grid and the nullable
        ' lock flag through unchanged.
        Hirosimautiwake.Set内訳書_HeaderLock(GcSp, blnLocked)
    End Sub


End Class
