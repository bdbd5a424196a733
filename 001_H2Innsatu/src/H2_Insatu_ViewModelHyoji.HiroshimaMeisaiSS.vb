' Formats one detail row of the Hiroshima invoice preview on a GrapeCity SpreadGrid, with every
' cell addressed by a fixed column index. The SS setup method builds a new row. It draws borders
' that depend on bln広島県業務委託 and bln技術提案Visible, sets lock and fill states, gives columns 10 to 24
' numeric cell types, puts an R1C1 formula in column 14 and adds a checked box in column 0. The
' ReadOnlyRow method reworks an existing row, found through the meisai's RowIndex, so that column
' 10 is the only editable cell from column 10 to 24. Both methods rely on the same column layout,
' so a column shift must be made in both.
Option Strict Off
Imports System.ComponentModel
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports H2.Innsatu.H2EnumClass
Imports H2Classes.ViewModel.Bunsyo
Imports H2Classes.ViewModel.Common
Imports H2Classes.WPF.Design
Imports H2Classes.WPF.Design.Common
Imports H2Classes.WPF.Design.Meisai
Imports SkClasses.WPF.Common
Imports SkClasses.Model.Common

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements INotifyPropertyChanged, IDisposable

#Region "印刷_プレビュー"

#Region "広島 請求書 ReadOnlyRow設定"
    ''' <summary>
    ''' Dispプレビュー_広島_請求書 ReadOnlyRow設定
    ''' </summary>
    ''' <param name="GcSp"></param>
    Private Sub Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(ByRef GcSp As GcSpreadGrid, ByVal meisai As Row_Sekisan_meisai)
        ' A missing detail row leaves the grid untouched, and the row position comes from the
        ' meisai itself rather than from a parameter.
        If meisai Is Nothing Then Exit Sub
        Dim rowindex As Integer = meisai.RowIndex

        For i As Integer = 10 To 24
            Dim sp As GrapeCity.Windows.SpreadGrid.NumberCellType
            ' TryCast yields Nothing for non-numeric cell types, so only numeric cells lose their
            ' dropdown button; the existing cell type object is changed in place, not replaced.
            sp = TryCast(GcSp.Cells(rowindex, i).CellType, GrapeCity.Windows.SpreadGrid.NumberCellType)
            If sp IsNot Nothing Then
                sp.DropDownButtonVisibility = GrapeCity.Windows.SpreadGrid.CellButtonVisibility.Collapsed
            End If
            ' Every column from 10 to 24 is locked first, and the Select below reopens only column
            ' 10.
            GcSp.Cells(rowindex, i).Locked = True
            Select Case i
                Case 10
                    GcSp.Cells(rowindex, i).Locked = False
                ' Columns 11 and 14 keep whatever background they already had.
                Case 11

                Case 12
                    GcSp(rowindex, i).Background = Nothing

                Case 13
                    GcSp(rowindex, i).Background = Nothing

                Case 14

                Case Else
                    ' Columns 15 to 24 get the #FFFFFF80 fill, while columns 12 and 13 lose any
                    ' fill.
                    GcSp(rowindex, i).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
            End Select
        Next

    End Sub
#End Region

#Region "広島 明細 請求書 SS設定"
    ''' <summary>
    ''' The 10 to 24 loop runs after the 1 to 14 loop, so its Locked values win for columns 10 to
    ''' 14; columns 12 and 13 end editable even though the first loop locks them.
    ''' </summary>
    Private Sub Disp_Preview_Hiroshima_Meisai_SSSet(ByRef GcSp As GcSpreadGrid,
                                                    ByVal RowIndex As Integer,
                                                    ByVal bln広島県業務委託 As Boolean,
                                                    ByVal bln技術提案Visible As Boolean)
        ' When bln広島県業務委託 is False, column 7 spans columns 7 and 8, which matches the separate
        ' outline drawn on that pair below.
        If bln広島県業務委託 = False Then
            '広島県業務委託で使用する処理
            GcSp.Cells(RowIndex, 7).ColumnSpan = 2
        End If

        If bln広島県業務委託 = True Then
            ' CellRange takes the row, first column, row count and column count, so this outlines
            ' columns 1 to 8 as one block.
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 8), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.OutLine)
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 1), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Left)
        Else
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 6), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.OutLine)
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 1), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Left)
            GcSp.SetBorder(New CellRange(RowIndex, 7, 1, 2), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.OutLine)
        End If

        ' When bln技術提案Visible is True, the grid box covers columns 9 to 12 instead of 9 to 11, and
        ' the dashed right and bottom edges move out by one column to match.
        If bln技術提案Visible = True Then
            GcSp.SetBorder(New CellRange(RowIndex, 9, 1, 4), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.All)
            GcSp.SetBorder(New CellRange(RowIndex, 12, 1, 1), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Right)
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 12), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Bottom)
        Else
            GcSp.SetBorder(New CellRange(RowIndex, 9, 1, 3), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.All)
            GcSp.SetBorder(New CellRange(RowIndex, 11, 1, 1), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Right)
            GcSp.SetBorder(New CellRange(RowIndex, 1, 1, 11), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.DoubleDash), SetBorderOptions.Bottom)
        End If

        ' Columns 14 to 24 always get full thin grid lines, whatever either flag says.
        GcSp.SetBorder(New CellRange(RowIndex, 14, 1, 11), New BorderLine(Colors.Black, GrapeCity.Windows.SpreadGrid.BorderLineStyle.Thin), SetBorderOptions.All)

        ' Within columns 1 to 14, this loop unlocks only columns 9 and 10; column 11 gets its own
        ' fill, different from the others.
        For ii As Integer = 1 To 14

            GcSp(RowIndex, ii).Locked = True
            Select Case ii
                Case 13
                    GcSp(RowIndex, ii).Background = Nothing
                Case 12
                    GcSp(RowIndex, ii).Background = Nothing
                Case 9, 10
                    GcSp(RowIndex, ii).Background = Nothing
                    GcSp(RowIndex, ii).Locked = False
                Case 11
                    GcSp(RowIndex, ii).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))
                Case Else
                    GcSp(RowIndex, ii).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))
            End Select

        Next

        ' Each column gets a new NumberCellType instance, so per-column settings such as column
        ' 11's black negative text stay in that one cell.
        For i As Integer = 10 To 24

            Dim num As New NumberCellType
            num.SpinButtonVisibility = CellButtonVisibility.Collapsed
            If i = 11 Then
                num.NegativeForeground = Brushes.Black
                GcSp.Cells(RowIndex, 11).HorizontalAlignment = Nothing
            End If
            If i = 10 Then
                num.DropDownButtonVisibility = CellButtonVisibility.WhenNotEmpty
                GcSp.Cells(RowIndex, i).Locked = False
            ElseIf i = 12 Then
                GcSp.Cells(RowIndex, i).Locked = False
            ElseIf i = 13 Then
                GcSp.Cells(RowIndex, i).Locked = False
            ElseIf i < 15 Then
                ' Only columns 11 and 14 reach this branch, and they stay locked with no dropdown.
                num.DropDownButtonVisibility = CellButtonVisibility.Collapsed
                GcSp.Cells(RowIndex, i).Locked = True
            Else
                num.DropDownButtonVisibility = CellButtonVisibility.WhenNotEmpty
                GcSp.Cells(RowIndex, i).Locked = False
            End If

            ' Column 10 keeps the default numeric display, and every other column in the loop gets
            ' this display pattern.
            If i <> 10 Then
                num.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
            End If

            ' Columns 12 and 13 end with no cell type, so the NumberCellType built for them is
            ' thrown away.
            If i = 12 OrElse
                i = 13 Then
                GcSp.Cells(RowIndex, i).CellType = Nothing
            Else
                GcSp.Cells(RowIndex, i).CellType = num
            End If

        Next

        ' R1C1 must be set before the formula so that RC[-3] is read relative to the formula cell;
        ' the setting applies to the whole grid.
        GcSp.ReferenceStyle = ReferenceStyle.R1C1
        ' Column 14 holds column 11 minus the sum of columns 15 to 24; for example, 1,000 in
        ' column 11 and 300 spread over columns 15 to 24 gives 700.
        GcSp.Cells(RowIndex, 14).Formula = "RC[-3] - SUM(RC[1]:RC[10])"
        GcSp.Cells(RowIndex, 9).HorizontalAlignment = CellHorizontalAlignment.Right
        Dim ch As New CheckBoxCellType()
        ' The checkbox commits its value as soon as it toggles, and two-state mode keeps it
        ' strictly True or False; each new row starts checked.
        ch.UpdateSourceTrigger = SpreadUpdateSourceTrigger.PropertyChanged
        ch.IsThreeState = False
        GcSp.Cells(RowIndex, 0).CellType = ch
        GcSp.Cells(RowIndex, 0).Value = True
    End Sub
#End Region

#End Region

End Class
