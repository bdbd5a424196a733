' Lays out and fills a spreadsheet preview of a wage survey sheet, form 様式第３号. The sheet lists job
' types down the rows and gives each contractor a pair of minimum/maximum daily wage columns. The
' layout method must run first: it fixes the seven header rows, the frozen panes and the numeric
' cell types for data rows 7 onward. The fill method then writes company names into header row 4
' and one job per row from row 7. Both methods place the contractor column pairs from the shared
' start column _intCol労務入力開始列.
Option Strict On
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Media

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Header cells use rows 0–6 and the data area covers rows 7 to maxrow + 6. Every contractor
    ''' column loop runs from 開始列 to 開始列 + 21, which is eleven two-column pairs: the prime
    ''' contractor plus ten subcontractors.
    ''' </summary>
    Sub Disp_Preview_Hiroshima労務調書_SSSet_Fukuyama(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, Hirosimautiwake As H2_HiroshimaUtiwake)
        With GcSp
            ' The column loops reach 開始列 + 21, so with 26 columns they fit only while the start
            ' column is at most 4; a start column of 4 ends exactly at column 25.
            .ColumnCount = 26
            GcSp.RowCount = 7
            '１番目の版
            GcSp.RowCount = 79
            ' This one pale brush is shared by every header cell and by the number and name
            ' columns of the data rows.
            Dim scolor As Brush = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFFFFFCC"), Color))


            ' Holds the number of data rows, not a row index; ranges below start at row 7 and span
            ' maxrow rows, so the last formatted row is 7 + 67 - 1 = 73.
            Dim maxrow As Integer = 67
            'ゴミを表示させない
            GcSp.VerticalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
            GcSp.HorizontalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)

            If Global_Variable.Program_Mode = 1 Then
                GcSp.ColumnHeader.IsVisible = False
            Else
                GcSp.ColumnHeader.IsVisible = False
            End If
            GcSp.RowHeader.IsVisible = False

            ' The font is set on the control as a whole, so it applies to every cell that does not
            ' override it.
            CType(GcSp, System.Windows.Controls.Control).FontFamily = New System.Windows.Media.FontFamily("ＭＳ Ｐ明朝")
            With GcSp.Cells(0, 0)
                .Text = "様式第３号"
                .FontSize = 18.666
                .HorizontalAlignment = CellHorizontalAlignment.Left
                .ColumnSpan = 2
            End With
            GcSp.Rows(0).Height = 23
            '1-1
            With GcSp.Cells(1, 6)
                .Text = Hirosimautiwake.Get項目名表示値("労務賃金調書")
                .FontSize = 26.666
                .ColumnSpan = 6
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            GcSp.Rows(1).Height = 32
            '1-2
            '○会社名等
            Dim 開始列 As Integer = _intCol労務入力開始列

            ' Columns 0–1 hold the "業者名" caption and the job name for each row, and rows 3–4 merge
            ' so the caption sits beside both the header and the company-name rows.
            With GcSp.Cells(3, 0)
                .Text = "業者名"
                .ColumnSpan = 2
                .RowSpan = 2
                .Locked = True
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            GcSp.Rows(3).Height = 30
            ' The placeholder text is overwritten at once with the lookup label; only the second
            ' assignment survives.
            With GcSp.Cells(3, 開始列)
                .Text = "元請負人"
                .Text = Hirosimautiwake.Get項目名表示値("元請負人")
                .ColumnSpan = 2
                .Locked = True
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            GcSp.Rows(4).Height = 64
            With GcSp.Cells(4, 開始列)
                .Text = ""
                .ColumnSpan = 2
                .Locked = True
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            Dim str出力会社名 As String = ""
            ' A missing key or a blank value leaves the prime contractor's name cell empty; the
            ' fill method may still overwrite it from 会社名_0.
            If Me._dic定数.ContainsKey("出力会社名") Then
                str出力会社名 = CType(Me._dic定数("出力会社名"), String)
            End If
            If Not String.IsNullOrWhiteSpace(str出力会社名) Then
                GcSp.Cells(4, 開始列).Text = str出力会社名
            End If

            ' Subcontractor n lands at column 開始列 + 2n; for example with 開始列 = 4, subcontractor 3
            ' is at column 10, spanning 10–11.
            For ix As Integer = 1 To 10
                With GcSp.Cells(3, 開始列 + ix * 2)
                    .Text = Hirosimautiwake.Get項目名表示値("下請負人") & "-" & CType(ix, String)
                    .ColumnSpan = 2
                    .Locked = True
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
                With GcSp.Cells(4, 開始列 + ix * 2)
                    .ColumnSpan = 2
                    .Locked = True
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                End With
            Next
            '2-1
            With GcSp.Cells(5, 0)
                .Text = "職　種"
                .ColumnSpan = 2
                .RowSpan = 2
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                .Locked = True
            End With
            GcSp.Rows(5).Height = 45
            GcSp.Rows(6).Height = 45
            ' Runs 0 To 10 inclusive, eleven pairs, so the prime contractor gets the same min/max
            ' header as the ten subcontractors.
            For ixx As Integer = 0 To 10
                With GcSp.Cells(5, ixx * 2 + 開始列)
                    .Text = "日当り賃金(円／日)"
                    .ColumnSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With
                With GcSp.Cells(6, ixx * 2 + 開始列)
                    .Text = "最低額"
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With
                With GcSp.Cells(6, ixx * 2 + 開始列 + 1)
                    .Text = "最高額"
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With
            Next

            '罫線
            GcSp.SetBorder(New CellRange(3, 0, 2, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top Or SetBorderOptions.Left Or SetBorderOptions.Bottom Or SetBorderOptions.Right)
            ' The two left-hand captions are outlined as 2×2 blocks (rows 3–4 and 5–6, columns
            ' 0–1).
            GcSp.SetBorder(New CellRange(5, 0, 2, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top Or SetBorderOptions.Left Or SetBorderOptions.Bottom Or SetBorderOptions.Right)

            ' Each header row is bordered from column 2 across 開始列 + 20 columns, ending at column
            ' 開始列 + 21, the last maximum column.
            GcSp.SetBorder(New CellRange(3, 2, 1, 開始列 + 20), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom Or SetBorderOptions.Right Or SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.All)
            GcSp.SetBorder(New CellRange(4, 2, 1, 開始列 + 20), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom Or SetBorderOptions.Right Or SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.All)
            GcSp.SetBorder(New CellRange(5, 2, 1, 開始列 + 20), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom Or SetBorderOptions.Right Or SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.All)
            GcSp.SetBorder(New CellRange(6, 2, 1, 開始列 + 20), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom Or SetBorderOptions.Right Or SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.All)
            ' A dotted left edge on each maximum column visually splits the min/max pair while
            ' keeping the solid border between contractors.
            For ix As Integer = 0 To 10
                GcSp.SetBorder(New CellRange(6, ix * 2 + 開始列 + 1, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Dotted), SetBorderOptions.Left)
            Next
            ' Rows 3, 5 and 6 are tinted from column 0 through the last contractor column; row 4,
            ' the company names, stays untinted.
            For ix = 0 To 開始列 + 21
                GcSp(3, ix).Background = scolor
                GcSp(5, ix).Background = scolor
                GcSp(6, ix).Background = scolor
            Next
            ' Only the prime contractor's caption cell is highlighted in yellow, overriding the
            ' pale tint set just above.
            GcSp(3, 開始列).Background = New SolidColorBrush(Colors.Yellow)
            ' Rows 0 to 6 are locked as whole rows, so no header cell is editable even where its
            ' cell was not locked individually.
            For ix2 = 0 To 6
                CType(GcSp.Rows(ix2), Row).Locked = True
            Next

            ' Same outline-plus-inner-vertical pattern as the header, applied to all maxrow data
            ' rows of columns 0–1.
            GcSp.SetBorder(New CellRange(7, 0, maxrow, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top Or SetBorderOptions.Left Or SetBorderOptions.Bottom Or SetBorderOptions.Right)
            GcSp.SetBorder(New CellRange(7, 0, maxrow, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.InsideVertical) '2番目の罫線

            ' The data grid repeats the header's border layout over all maxrow rows, including the
            ' dotted min/max divider.
            GcSp.SetBorder(New CellRange(7, 2, maxrow, 開始列 + 20), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom Or SetBorderOptions.Right Or SetBorderOptions.Left Or SetBorderOptions.Top Or SetBorderOptions.All)
            For ix As Integer = 0 To 10
                GcSp.SetBorder(New CellRange(7, ix * 2 + 開始列 + 1, maxrow, 1), New BorderLine(Colors.Black, BorderLineStyle.Dotted), SetBorderOptions.Left) '追加
            Next
            ' 7 To maxrow + 6 covers exactly the maxrow data rows, matching the CellRange spans
            ' above.
            For ix2 As Integer = 7 To maxrow + 6
                GcSp(ix2, 0).Background = scolor
                GcSp(ix2, 1).Background = scolor
            Next

            GcSp.Columns(0).Width = 33
            GcSp.Columns(1).Width = 188
            ' Covers the same 22 contractor columns as the tint and border loops.
            For icol As Integer = 開始列 To 開始列 + 21
                GcSp.Columns(icol).Width = 72
            Next

            '2015/4/7追加
            GcSp.FrozenColumnCount = _intCol労務入力開始列
            ' With the start column and seven rows frozen, the job names and the header stay
            ' visible while scrolling through contractors or rows.
            GcSp.FrozenRowCount = 7

            ' A fresh NumberCellType is created for every cell instead of one shared instance;
            ' each data cell in the contractor columns gets one.
            For ix3 As Integer = 開始列 To 開始列 + 21
                For iy As Integer = 7 To maxrow + 6
                    Dim celltype As NumberCellType
                    celltype = New NumberCellType
                    celltype.SpinButtonVisibility = CellButtonVisibility.HiddenEditing
                    ' The drop-down shows while editing in the contractor columns; in the design
                    ' price columns below it is hidden.
                    celltype.DropDownButtonVisibility = CellButtonVisibility.VisibleEditing
                    celltype.DisplayFieldSet = New Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
                    CType(GcSp.Cells(iy, ix3), Cell).CellType = celltype
                Next
            Next

            '設計単価
            If 開始列 > 3 Then
                ' This block runs only when a start column above 3 leaves room; columns 2–3 then
                ' become a read-only reference pair for the design and adjustment unit prices.
                .Columns(2).Width = 72
                .Columns(3).Width = 72
                With .Cells(3, 2)
                    .Text = ""
                    .RowSpan = 2
                    .ColumnSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With
                With .Cells(5, 2)
                    .Text = "設計書の単価（参考）"
                    .ColumnSpan = 2
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With

                With .Cells(6, 2)
                    .Text = "設計単価"
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With
                With .Cells(6, 3)
                    .Text = "調整単価"
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .Locked = True
                End With

                ' The design price cells are locked and tinted a different yellow from the input
                ' area, marking them as values filled by the code rather than typed in.
                For ix4 As Integer = 2 To 3
                    For iy As Integer = 7 To maxrow + 6
                        Dim celltype As NumberCellType
                        celltype = New NumberCellType
                        celltype.SpinButtonVisibility = CellButtonVisibility.HiddenEditing
                        celltype.DropDownButtonVisibility = CellButtonVisibility.HiddenEditing
                        celltype.DisplayFieldSet = New Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
                        CType(.Cells(iy, ix4), Cell).CellType = celltype
                        CType(.Cells(iy, ix4), Cell).Locked = True
                        .Cells(iy, ix4).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFFFFF80"), Color))
                    Next
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Must run after the layout method, because it writes into cells that the layout has already
    ''' typed and bordered. Data rows begin at row 7 and every written row gets an "n)" label, where
    ''' n = row index − 6. Returns False after logging any exception; cells written before the
    ''' exception remain.
    ''' </summary>
    Function Disp_Preview_Hiroshima_労務調書労務費Set_Fukuyama(GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, 広島内訳設計書Data As H2_HiroshimaUtiwake) As Boolean
        Dim cnt As Integer
        Dim 出力列数 As Integer
        Dim dicページ As Dictionary(Of Integer, Decimal)
        Dim strOutPut As String = ""
        '出力列数
        出力列数 = 広島内訳設計書Data.下請負表示列数
        ' Created but never read below.
        dicページ = New Dictionary(Of Integer, Decimal)
        Try
            ' Keys run 会社名_0 through 会社名_出力列数. Index 0 is the prime contractor and index n is
            ' subcontractor n at column start + 2n; missing or empty names leave the cell as the
            ' layout made it.
            If Not 広島内訳設計書Data.dic会社情報 Is Nothing Then
                With 広島内訳設計書Data.dic会社情報
                    '会社情報
                    For ix = 0 To 出力列数
                        Dim strKey As String = "会社名_" & ix.ToString
                        If .ContainsKey(strKey) Then
                            strOutPut = CType(.Item(strKey), String)
                        Else
                            strOutPut = ""
                        End If
                        If strOutPut <> "" Then
                            GcSp.Cells(4, _intCol労務入力開始列 + ix * 2).Text = strOutPut
                        End If
                    Next
                End With
            End If

            ' Reads the 職種表示 option out of each row's parameter string.
            Dim StrD As New SkClasses.Common.SkStringMath.SkStringData
            cnt = 7 '0番目（表示行）を起点とする
            ' Grows the grid to at least count + 7 rows so that the first write at row cnt has a
            ' row; separator rows added later are not counted here.
            If GcSp.RowCount < (広島内訳設計書Data.T114労務費.Count + 6) + 1 Then
                GcSp.RowCount = (広島内訳設計書Data.T114労務費.Count + 6) + 1
            End If

            Dim strユーザー集計区分 As String = ""

            ' Rows whose 設計書No is above 10000 are skipped entirely and do not advance cnt.
            For Each row As H2Classes.Model.Row_T114 In 広島内訳設計書Data.T114労務費
                If row.L000_設計書No <= 10000 Then
                    ' cnt - 6 > 1 means at least one data row has been written, so the first row
                    ' never gets a separator even when its group key differs from the initial "".
                    If cnt - 6 > 1 Then
                        'キー切り替わり行での処理
                        If strユーザー集計区分 <> row.A020_ユーザー集計区分 Then
                            '(2013/6/12)名称が欄外の場合には改頁しない。代わりに空白行とする
                            If strユーザー集計区分 = "規格:" AndAlso String.IsNullOrWhiteSpace(row.A020_ユーザー集計区分) Then
                            Else
                                '(2013/6/12)ここまで

                                For ix = 0 To 1      ' 2020/2/5 改ページをヘッダー付きに変更
                                    ' On a group change, two numbered blank rows are inserted. For
                                    ' example, if the second row changes group at cnt 8, rows 8–9
                                    ' become "2)" and "3)", and the data goes to row 10, labelled
                                    ' "4)".
                                    Disp_Preview_Hiroshima労務調書_SSRowSet_Fukuyama(GcSp, cnt)
                                    GcSp.Cells(cnt, 0).Value = CType(cnt - 6, String) & ")"
                                    cnt += 1
                                Next

                            End If

                        End If

                    End If

                    ' Past row index 50 the row-setup helper is called for the row before anything
                    ' is written to it.
                    If cnt > 50 Then
                        Disp_Preview_Hiroshima労務調書_SSRowSet_Fukuyama(GcSp, cnt)
                    End If
                    strユーザー集計区分 = row.A020_ユーザー集計区分
                    ' The label is always derived from the physical row, so separator rows shift
                    ' the numbering of later data rows.
                    GcSp.Cells(cnt, 0).Value = CType(cnt - 6, String) & ")"
                    GcSp.Rows(cnt).Height = 20
                    CType(GcSp.Cells(cnt, 0), Cell).HorizontalAlignment = CellHorizontalAlignment.Right
                    ' A non-blank 職種表示 option overrides the name; the same three renamings are
                    ' then applied to whichever source is used.
                    strOutPut = StrD.PrmGet(row.M900_M_予備1, "職種表示")
                    If String.IsNullOrWhiteSpace(strOutPut) Then
                        ' Names other than the three listed pass through unchanged.
                        Select Case row.A011_名称
                            Case "機械設備製作工"
                                strOutPut = "機械設備製作工標準賃金"
                            Case "交通誘導警備員A"
                                strOutPut = "交通誘導員A"
                            Case "交通誘導警備員B"
                                strOutPut = "交通誘導員B"
                            Case Else
                                strOutPut = row.A011_名称
                        End Select
                        GcSp.Cells(cnt, 1).Value = strOutPut
                    Else
                        Select Case strOutPut
                            Case "機械設備製作工"
                                strOutPut = "機械設備製作工標準賃金"
                            Case "交通誘導警備員A"
                                strOutPut = "交通誘導員A"
                            Case "交通誘導警備員B"
                                strOutPut = "交通誘導員B"
                        End Select
                        GcSp.Cells(cnt, 1).Value = strOutPut
                    End If

                    '設計単価
                    If 広島内訳設計書Data.設計単価 IsNot Nothing AndAlso 広島内訳設計書Data.設計単価.ContainsKey(row.A011_名称) AndAlso 広島内訳設計書Data.設計単価(row.A011_名称) > 0 Then
                        '01/06追加 1ページを40行に変更により設定
                        If GcSp.ColumnCount < 26 Then
                            GcSp.ColumnCount = 26
                        End If
                        ' The design price is used only when it is present and above zero;
                        ' otherwise the entered price is used if its key exists, whatever its
                        ' value, and with neither present column 2 stays empty.
                        GcSp.Cells(cnt, 2).Value = 広島内訳設計書Data.設計単価(row.A011_名称)
                    ElseIf 広島内訳設計書Data.入力単価 IsNot Nothing AndAlso 広島内訳設計書Data.入力単価.ContainsKey(row.A011_名称) Then
                        If GcSp.ColumnCount < 26 Then
                            GcSp.ColumnCount = 26
                        End If
                        GcSp.Cells(cnt, 2).Value = 広島内訳設計書Data.入力単価(row.A011_名称)
                    End If
                    '最低額
                    If 広島内訳設計書Data.労務単価Min IsNot Nothing AndAlso 広島内訳設計書Data.労務単価Min.ContainsKey(row.A011_名称) Then
                        If GcSp.ColumnCount < 26 Then
                            GcSp.ColumnCount = 26
                        End If
                        ' Column 3 receives the minimum labour price for the same name,
                        ' independently of which source column 2 used.
                        GcSp.Cells(cnt, 3).Value = 広島内訳設計書Data.労務単価Min(row.A011_名称)
                    End If
                    ' Advances only for rows that were written, so cnt always points at the next
                    ' free row.
                    cnt += 1
                End If
            Next
            '必要な場合は改行を行って下さい。
            If (cnt - 6) < 55 Then
                ' Pads with numbered blank rows until cnt − 6 reaches 55, so rows 7–60 carry
                ' labels 1) to 54) whenever the data ends sooner; for example, data ending at cnt
                ' 20 adds labels 14) through 54).
                Do While (cnt - 6) < 55
                    Disp_Preview_Hiroshima労務調書_SSRowSet_Fukuyama(GcSp, cnt)
                    GcSp.Cells(cnt, 0).Value = CType(cnt - 6, String) & ")"
                    cnt += 1
                Loop
            End If


        Catch ex As Exception
            ' The message is logged both to the event log and to the file log as a warning with id
            ' 1; the stack trace is not logged.
            Me.myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            Me.myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
        ' Reached only when no exception occurred, including when the data source had no rows at
        ' all and only padding was written.
        Return True
    End Function

End Class
