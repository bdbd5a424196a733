' Builds the footer notes and detail-row layout of Hiroshima-style breakdown sheets on a
' GcSpreadGrid passed in by the caller. The two footer functions work from the grid's current
' RowCount, either reusing its last row or appending after it, and then grow the grid to hold the
' notes. Which note text appears depends on the sheet type, FukuyamaVersion or 書式年版. The row
' routine formats one detail row: borders, locking, backgrounds, numeric editors, an R1C1 balance
' formula and a checkbox in column 0. Both footer functions log any exception to myFilelog when it
' is set, swallow it, and end with 0.
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Editors
Imports SkClasses.Common
Imports System.ComponentModel
Imports System.IO.Compression
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Resources
Imports System.Windows.Media
Imports SkClasses.Win.SkGcSpread
Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged

    ''' <summary>
    ''' 福山市版の内訳書フッダ（注意書き）をセットする
    ''' </summary>
    ''' <param name="GcSp"></param>
    ''' <param name="広島内訳設計書Data"></param>
    Public Function Disp_Preview_Hiroshima_内訳書フッダ_Fukuyama(ByVal GcSp As GcSpreadGrid,
                                                        ByVal 広島内訳設計書Data As H2_HiroshimaUtiwake) As Integer
        ' An exception here is logged only if myFilelog exists and is then swallowed. The function
        ' has no Return, so it yields the default 0.
        Try
            ' The notes begin on the last existing row rather than a new one. For example,
            ' RowCount 40 gives iRow 39 and a new RowCount of 42, so the notes fill rows 39, 40
            ' and 41.
            Dim iRow As Integer = GcSp.RowCount - 1
            GcSp.RowCount = iRow + 3
            Dim txtType As New TextCellType
            txtType.TextWrapping = System.Windows.TextWrapping.WrapWithOverflow

            GcSp.Cells(iRow, 5).Text = "（注１）"
            GcSp.Cells(iRow, 5).HorizontalAlignment = CellHorizontalAlignment.Right
            ' Note 1 depends on the sheet type and version. From version 20200706 on, civil
            ' engineering sheets say the bid is disqualified (失格) on a total error, while water
            ' and building sheets say it is void (無効). Older versions and all other types get the
            ' generic wording.
            Select Case 広島内訳設計書Data.帳票種類
                Case 広島県内訳書種類.福山市土木
                    If 広島内訳設計書Data.FukuyamaVersion < 20200706 Then
                        GcSp.Cells(iRow, 6).Text = "設計書に記載されている項目を全て記載すること。"
                    Else
                        GcSp.Cells(iRow, 6).Text = "縦横の合計において，計算間違いがあった場合は，失格になります。"
                    End If
                Case 広島県内訳書種類.福山市上下水道, 広島県内訳書種類.福山市建築
                    If 広島内訳設計書Data.FukuyamaVersion < 20200706 Then
                        GcSp.Cells(iRow, 6).Text = "設計書に記載されている項目を全て記載すること。"
                    Else
                        GcSp.Cells(iRow, 6).Text = "縦横の合計において，計算間違いがあった場合は，無効になります。"
                    End If
                Case Else
                    GcSp.Cells(iRow, 6).Text = "設計書に記載されている項目を全て記載すること。"
            End Select
            GcSp.Cells(iRow, 6).HorizontalAlignment = CellHorizontalAlignment.Left
            ' The note text spans columns 6 to 15. Locking the row keeps users from editing the
            ' printed wording.
            GcSp.Cells(iRow, 6).ColumnSpan = 10
            GcSp.Rows(iRow).Locked = True
            GcSp.Rows(iRow).Height = 26.8

            iRow = iRow + 1
            GcSp.Cells(iRow, 5).Text = "（注２）"
            GcSp.Cells(iRow, 5).HorizontalAlignment = CellHorizontalAlignment.Right
            ' From version 20200706 on, the three Fukuyama types show the subcontractor
            ' instruction as note 2 instead of the price-equality note.
            Select Case 広島内訳設計書Data.帳票種類
                Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市上下水道, 広島県内訳書種類.福山市建築
                    If 広島内訳設計書Data.FukuyamaVersion < 20200706 Then
                        GcSp.Cells(iRow, 6).Text = "上記工事価格と入札時に提出した工事費内訳書の工事価格は同額であること。"
                    Else
                        GcSp.Cells(iRow, 6).Text = "全ての一次下請負予定者について記載すること（列が足りない場合は，列を追加）"
                    End If
                Case Else
                    GcSp.Cells(iRow, 6).Text = "上記工事価格と入札時に提出した工事費内訳書の工事価格は同額であること。"
            End Select
            GcSp.Cells(iRow, 6).HorizontalAlignment = CellHorizontalAlignment.Left
            GcSp.Cells(iRow, 6).ColumnSpan = 10
            GcSp.Rows(iRow).Locked = True
            GcSp.Rows(iRow).Height = 26.8

            iRow = iRow + 1
            ' The three Fukuyama types at version 20200706 or later have already used the
            ' subcontractor text in note 2, so both cells of the third row are cleared to Nothing.
            ' The row is still aligned, spanned, locked and sized.
            Select Case 広島内訳設計書Data.帳票種類
                Case 広島県内訳書種類.福山市土木, 広島県内訳書種類.福山市上下水道, 広島県内訳書種類.福山市建築
                    If 広島内訳設計書Data.FukuyamaVersion < 20200706 Then
                        GcSp.Cells(iRow, 5).Text = "（注３）"
                        GcSp.Cells(iRow, 6).Text = "全ての一次下請負予定者について記載すること（列が足りない場合は，列を追加してください）。"
                    Else
                        GcSp.Cells(iRow, 5).Text = Nothing
                        GcSp.Cells(iRow, 6).Text = Nothing
                    End If
                Case Else
                    GcSp.Cells(iRow, 5).Text = "（注３）"
                    GcSp.Cells(iRow, 6).Text = "全ての一次下請負予定者について記載すること（列が足りない場合は，列を追加してください）。"
            End Select
            GcSp.Cells(iRow, 5).HorizontalAlignment = CellHorizontalAlignment.Right
            GcSp.Cells(iRow, 6).HorizontalAlignment = CellHorizontalAlignment.Left
            GcSp.Cells(iRow, 6).ColumnSpan = 10
            GcSp.Rows(iRow).Locked = True
            GcSp.Rows(iRow).Height = 26.8
        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        End Try
    End Function

    ''' <summary>
    ''' 内訳書フッダ（注意書き）をセットする
    ''' </summary>
    ''' <param name="GcSp"></param>
    ''' <param name="広島内訳設計書Data"></param>
    Public Function Disp_Preview_Hiroshima_内訳書フッダ(ByVal GcSp As GcSpreadGrid,
                                                ByVal 広島内訳設計書Data As H2_HiroshimaUtiwake) As Integer
        Dim strText As String = Nothing
        Try
            ' When the technical-proposal column is hidden and 書式年版 is below 202309, the function
            ' leaves the grid untouched and returns 0.
            If Not 広島内訳設計書Data.技術提案列Visible AndAlso 広島内訳設計書Data.書式年版 < 202309 Then
                Return 0
            End If
            Dim iRow As Integer
            ' The simplified disaster sheet appends its footer after the last row, and every other
            ' type overwrites the last row. With RowCount 30 and a footer count of 3, the
            ' simplified sheet uses rows 30 to 32 (RowCount 33), while the others use rows 29 to
            ' 31 (RowCount 32).
            If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.土木災害簡略版 Then
                iRow = GcSp.RowCount
            Else
                iRow = GcSp.RowCount - 1
            End If
            GcSp.RowCount = iRow + 広島内訳設計書Data.GetFooterRowCount()
            Dim txtType As New TextCellType
            txtType.TextWrapping = System.Windows.TextWrapping.Wrap
            txtType.Multiline = True

            ' Note 1 is written only when its caption text is not blank and the technical column
            ' is visible. It spans all footer rows, covering columns 1 to 17, or only columns 1 to
            ' 12 for edition 202309 so that column 14 stays free for note 2.
            strText = 広島内訳設計書Data.Get項目名表示値("様式２注意書き1")
            If Not String.IsNullOrWhiteSpace(strText) AndAlso 広島内訳設計書Data.技術提案列Visible Then
                GcSp.Cells(iRow, 1).CellType = txtType
                GcSp.Cells(iRow, 1).Text = strText
                GcSp.Cells(iRow, 1).HorizontalAlignment = CellHorizontalAlignment.Left
                GcSp.Cells(iRow, 1).VerticalAlignment = CellVerticalAlignment.Top
                GcSp.Cells(iRow, 1).ColumnSpan = 17
                GcSp.Cells(iRow, 1).RowSpan = 広島内訳設計書Data.GetFooterRowCount()
                GcSp.Rows(iRow).Locked = True
                If 広島内訳設計書Data.書式年版 = 202309 Then
                    GcSp.Cells(iRow, 1).ColumnSpan = 12
                End If
            End If

            ' Edition 202309 puts note 2 at columns 14 to 23 across every footer row. This happens
            ' even when note 1 was skipped or the caption is blank.
            If 広島内訳設計書Data.書式年版 = 202309 Then
                Dim iCol As Integer = 14
                GcSp.Cells(iRow, iCol).CellType = txtType
                GcSp.Cells(iRow, iCol).HorizontalAlignment = CellHorizontalAlignment.Left
                GcSp.Cells(iRow, iCol).VerticalAlignment = CellVerticalAlignment.Top
                GcSp.Cells(iRow, iCol).Text = 広島内訳設計書Data.Get項目名表示値("様式２注意書き2")
                GcSp.Cells(iRow, iCol).ColumnSpan = 10
                GcSp.Cells(iRow, iCol).RowSpan = 広島内訳設計書Data.GetFooterRowCount()
            End If
        Catch ex As Exception
            If myFilelog IsNot Nothing Then
                myFilelog.Append(ex.Message, EventLogEntryType.Error, 0)
            End If
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' 該当行のセルをセットする
    ''' </summary>
    ''' <param name="GcSp"></param>
    ''' <param name="RowIndex"></param>
    ''' <param name="bln広島県業務委託"></param>
    Private Sub Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(ByRef GcSp As GcSpreadGrid,
                                                      ByVal RowIndex As Integer,
                                                      ByVal bln広島県業務委託 As Boolean,
                                                      ByVal FukuyamaVersion As Integer)
        ' When the row is not a prefectural consignment row, column 7 is reset to one column and
        ' column 9 spans columns 9 to 10.
        If bln広島県業務委託 = False Then
            GcSp.Cells(RowIndex, 7).ColumnSpan = 1
            GcSp.Cells(RowIndex, 9).ColumnSpan = 2
        End If
        GcSp.Rows(RowIndex).Height = 24
        If bln広島県業務委託 = True Then
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 8), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top + SetBorderOptions.Bottom + SetBorderOptions.Left + SetBorderOptions.Right)
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
        Else
            ' Version 20201001 adds separate left borders at columns 5 and 6. Other versions only
            ' mark the left edge of column 1.
            Select Case FukuyamaVersion
                Case 20201001 'に導入が決定した福山市版
                    GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 6), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top + SetBorderOptions.Bottom + SetBorderOptions.Left + SetBorderOptions.Right)
                    GcSp.SetBorder(New CellRange(RowIndex, 5, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
                    GcSp.SetBorder(New CellRange(RowIndex, 6, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
                    GcSp.SetBorder(New CellRange(RowIndex, 7, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top + SetBorderOptions.Bottom + SetBorderOptions.Left + SetBorderOptions.Right)
                Case Else
                    GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 6), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top + SetBorderOptions.Bottom + SetBorderOptions.Left + SetBorderOptions.Right)
                    GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Left)
                    GcSp.SetBorder(New CellRange(RowIndex, 7, 1, 2), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Top + SetBorderOptions.Bottom + SetBorderOptions.Left + SetBorderOptions.Right)
            End Select
        End If
        ' These borders apply to every variant: a full grid over columns 8 to 11, the right edge
        ' of 12, the bottom of 1 to 12, and a full grid over 14 to 24.
        GcSp.SetBorder(New CellRange(RowIndex, 8, 1, 4), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.All)
        GcSp.SetBorder(New CellRange(RowIndex, 12, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Right)
        GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 12), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.Bottom)
        GcSp.SetBorder(New CellRange(RowIndex, 14, 1, 11), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.All)
        Dim i As Integer
        ' Every column from 1 to 14 is locked first. Columns 8 to 10 are then unlocked with no
        ' background, column 11 gets one fixed fill colour, columns 12 and 13 are cleared, and the
        ' rest get the other fill colour.
        For i = 1 To 14
            GcSp(RowIndex, i).Locked = True
            If i = 12 OrElse i = 13 Then
                GcSp(RowIndex, i).Background = Nothing
            ElseIf i = 8 OrElse i = 9 OrElse i = 10 Then
                GcSp(RowIndex, i).Background = Nothing
                GcSp(RowIndex, i).Locked = False
            ElseIf i = 11 Then
                GcSp(RowIndex, i).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFFFFFC0"), Color))
            Else
                GcSp(RowIndex, i).Background = New SolidColorBrush(CType(ColorConverter.ConvertFromString("#FFFFFF80"), Color))
            End If
        Next
        Dim iStartNumber As Integer
        Dim iEndNumber As Integer
        ' Versions below 20200706, or exactly 20201001, get start 9 and end 8. Because the loop
        ' then starts at 9, the end case never matches. All other versions get start 8 and end 9:
        ' column 8 receives the dropdown editor and column 9 is skipped.
        Select Case FukuyamaVersion
            Case Is < 20200706 '福山に変更が決定している福山市版 なら
                iStartNumber = 9
                iEndNumber = 8
            Case 20201001
                iStartNumber = 9
                iEndNumber = 8
            Case Else
                iStartNumber = 8
                iEndNumber = 9
        End Select
        ' Select Case takes the first match, so iEndNumber is tested before iStartNumber, 10 and
        ' 12/13. Column 11 keeps the lock from the earlier loop and only gains black negatives.
        ' Columns 15 to 24 become unlocked dropdown editors.
        For i = iStartNumber To 24
            Dim skntn As New NumberCellType
            skntn.SpinButtonVisibility = CellButtonVisibility.ShowForCurrentCell
            Select Case i
                Case iEndNumber
                    '今はない
                    Continue For
                Case iStartNumber
                    skntn.DropDownButtonVisibility = CellButtonVisibility.ShowAlways
                    CType(GcSp.Cells(RowIndex, i), Cell).Locked = False
                Case 10
                    Continue For
                Case 11
                    skntn.NegativeForeground = Brushes.Black
                Case 12, 13
                    Continue For
                Case 14
                    skntn.DropDownButtonVisibility = CellButtonVisibility.ShowForCurrentCell
                    CType(GcSp.Cells(RowIndex, i), Cell).Locked = True
                    '自動なのでロック
                Case Else
                    skntn.DropDownButtonVisibility = CellButtonVisibility.ShowAlways
                    CType(GcSp.Cells(RowIndex, i), Cell).Locked = False
            End Select

            ' The start column keeps the default number display. Every other typed column shows a
            ' thousands-grouped format.
            If i <> iStartNumber Then
                skntn.DisplayFieldSet = New NumberDisplayFieldSet("#,###,###,##0,,,-,")
            End If
            If i <> 12 AndAlso i <> 10 AndAlso i <> 13 Then
                CType(GcSp.Cells(RowIndex, i), Cell).CellType = skntn
            End If
        Next
        ' Setting R1C1 changes the reference style for the whole grid, not only this row. The
        ' formula in column 14 is column 11 minus the sum of columns 15 to 24 in the same row,
        ' which is why column 14 was locked.
        GcSp.ReferenceStyle = GrapeCity.Windows.SpreadGrid.ReferenceStyle.R1C1
        GcSp.Cells(RowIndex, 14).Formula = "RC[-3] - SUM(RC[1]:RC[10])"
        GcSp(RowIndex, iEndNumber).HorizontalAlignment = CellHorizontalAlignment.Center
        GcSp(RowIndex, iStartNumber).HorizontalAlignment = CellHorizontalAlignment.Center

        ' Column 0 gets a two-state checkbox that starts checked. The PropertyChanged trigger
        ' commits each toggle at once rather than when the cell loses focus.
        Dim chktype As New CheckBoxCellType
        chktype.UpdateSourceTrigger = GrapeCity.Windows.SpreadGrid.SpreadUpdateSourceTrigger.PropertyChanged
        chktype.IsThreeState = False
        GcSp(RowIndex, 0).CellType = chktype
        GcSp.Cells(RowIndex, 0).Value = True
    End Sub
End Class
