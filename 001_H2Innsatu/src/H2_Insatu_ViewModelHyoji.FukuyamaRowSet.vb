' Formats one row of a GcSpreadGrid preview and resets numeric cells in it. The row setup applies
' borders, fills and number cell types at column positions derived from a fixed start column of 4.
' The two clear overloads walk every row from intRowStartOffset+14 to the grid's last row. In each
' row they zero any non-blank value in a column window shifted 14 to the right. The four-argument
' overload takes an explicit start column and also blanks the row just above the zeroed rows.
Imports System.ComponentModel
Imports H2.Kihon.Models.kihonModel
Imports GrapeCity.Windows.SpreadGrid
Imports SkCls = SkClasses
Imports SkCtl = SkClasses.WPF.Controls
Imports SkClasses
Imports SkClasses.WPF.Controls

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements INotifyPropertyChanged, IDisposable

    Public Sub Disp_Preview_Hiroshima労務調書_SSRowSet_Fukuyama(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ByVal intRowIndex As Integer)
        ' Every column position below derives from this value. Editable number cells start at
        ' column 4, and the locked cells at columns 2 and 3 sit just before it.
        Dim intColStart As Integer = 4

        GcSp.Rows(intRowIndex).Height = 20

        GcSp(intRowIndex, 0).HorizontalAlignment = GrapeCity.Windows.SpreadGrid.CellHorizontalAlignment.Right

        '1xの枠表示-------------------------------------------------------------------------------------------------------
        ''結合している枠を表示'B2
        GcSp.SetBorder(New CellRange(intRowIndex, 0, 1, 2), New BorderLine(System.Windows.Media.Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Dot),
                      SetBorderOptions.TopOutside Or SetBorderOptions.BottomOutside Or SetBorderOptions.LeftOutside Or SetBorderOptions.RightOutside)

        'D2:N2
        GcSp.SetBorder(New CellRange(intRowIndex, 2, 1, intColStart + 19), New BorderLine(System.Windows.Media.Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Dot),
                       SetBorderOptions.TopOutside Or SetBorderOptions.BottomOutside Or SetBorderOptions.LeftOutside Or SetBorderOptions.RightOutside Or SetBorderOptions.InsideHorizontal Or SetBorderOptions.InsideVertical)

        ' Draws a solid bottom line under every second column from 5. intCol 0 gives 0*2+4+1=5 and
        ' intCol 10 gives 25, so the lines fall on columns 5, 7 and so on up to 25. The dotted
        ' range above spans columns 2 through 24 (start 2, width 4+19=23).
        For intCol As Integer = 0 To 10
            GcSp.SetBorder(New CellRange(intRowIndex, intCol * 2 + intColStart + 1, 1, 1), New BorderLine(System.Windows.Media.Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Solid),
                          SetBorderOptions.Bottom)
        Next

        ' Columns 0 and 1, the cells inside the first dotted box, get a pale yellow fill.
        GcSp(intRowIndex, 0).Background = New System.Windows.Media.SolidColorBrush(CType(System.Windows.Media.ColorConverter.ConvertFromString("#FFFFFFCC"), System.Windows.Media.Color))
        GcSp(intRowIndex, 1).Background = New System.Windows.Media.SolidColorBrush(CType(System.Windows.Media.ColorConverter.ConvertFromString("#FFFFFFCC"), System.Windows.Media.Color))

        ' Columns 4 through 25 (intColStart+21) each get their own NumberCellType instance, with a
        ' spin button shown and the drop-down hidden.
        For intIdx As Integer = intColStart To intColStart + 21
            Dim ObjCellType As New GrapeCity.Windows.SpreadGrid.NumberCellType
            ObjCellType.SpinButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.Visible
            ObjCellType.DropDownButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.Collapsed
            ObjCellType.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
            GcSp.Cells(intRowIndex, intIdx).CellType = ObjCellType
        Next

        ' With intColStart fixed at 4 this block runs on every call. It makes columns 2 and 3
        ' locked number cells with both buttons shown and a stronger yellow fill.
        If intColStart > 3 Then
            For intIdx As Integer = 2 To 3
                Dim ObjCellType As New GrapeCity.Windows.SpreadGrid.NumberCellType
                ObjCellType.SpinButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.Visible
                ObjCellType.DropDownButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.Visible
                ObjCellType.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
                GcSp.Cells(intRowIndex, intIdx).CellType = ObjCellType
                GcSp.Cells(intRowIndex, intIdx).Locked = True
                GcSp(intRowIndex, intIdx).Background = New System.Windows.Media.SolidColorBrush(CType(System.Windows.Media.ColorConverter.ConvertFromString("#FFFFFF80"), System.Windows.Media.Color))
            Next
        End If
    End Sub

    ''' <summary>
    ''' プレビュー＞労務調書 GcSpクリア 現場用 福山用
    ''' </summary>
    ''' <param name="Gcsp"></param>
    ''' <param name="intColEnd"></param>
    ''' <param name="intRowStartOffset"></param>
    ''' <remarks></remarks>
    Public Sub Disp_Preview_Hiroshima_内訳書データClear_Fukuyama(ByVal Gcsp As GcSpreadGrid, ByVal intColEnd As Integer, ByVal intRowStartOffset As Integer)
        Dim intOffseColumnIdx As Integer
        ' Processing starts at row intRowStartOffset+14, so an offset of 0 starts at row 14. For
        ' intColEnd = 3 the cells checked are columns 15, 16 and 17, since each index from 1 to
        ' intColEnd is shifted by 14.
        Dim intRowOffset As Integer = intRowStartOffset + 14
        For intRowIdx As Integer = intRowOffset To Gcsp.RowCount - 1

            ' Column 11's foreground is reset on every processed row, so any earlier text color
            ' falls back to the grid default.
            Gcsp.Cells(intRowIdx, 11).Foreground = Nothing

            For intColIdx As Integer = 1 To intColEnd
                intOffseColumnIdx = 14

                ' Only cells holding a non-empty value are set to 0. Cells that are Nothing or an
                ' empty string stay blank, so clearing never fills empty cells with zeros.
                If Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value IsNot Nothing AndAlso
                    String.IsNullOrEmpty(CStr(Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value)) = False Then

                    Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value = 0

                End If
            Next
        Next
    End Sub
    Public Sub Disp_Preview_Hiroshima_内訳書データClear_Fukuyama(ByVal Gcsp As GcSpreadGrid, ByVal intColStart As Integer, ByVal intColEnd As Integer, ByVal intRowStartOffset As Integer)
        Dim intOffseColumnIdx As Integer
        ' This overload does the same zeroing over columns intColStart+14 to intColEnd+14, so a
        ' caller can clear part of the range. With intColStart = intColEnd = 2, only column 16 is
        ' touched.
        intOffseColumnIdx = 14
        For intColIdx As Integer = intColStart To intColEnd
            ' Row 13+offset, directly above the first zeroed row, is set to Nothing rather than 0
            ' across the same columns, which leaves it blank.
            Gcsp.Cells(13 + intRowStartOffset, intColIdx + intOffseColumnIdx).Value = Nothing
        Next

        Dim intRowOffset As Integer = intRowStartOffset + 14
        For intRowIdx As Integer = intRowOffset To Gcsp.RowCount - 1

            Gcsp.Cells(intRowIdx, 11).Foreground = Nothing

            For intColIdx As Integer = intColStart To intColEnd
                intOffseColumnIdx = 14

                ' This uses the same non-blank check as the other overload, so empty cells in the
                ' chosen range stay empty.
                If Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value IsNot Nothing AndAlso
                    String.IsNullOrEmpty(CStr(Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value)) = False Then

                    Gcsp.Cells(intRowIdx, intColIdx + intOffseColumnIdx).Value = 0

                End If
            Next
        Next
    End Sub


End Class
