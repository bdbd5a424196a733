' Builds the on-screen labour wage survey sheet (労務賃金調書) on a SpreadGrid and decides which
' cost-detail rows accept input. Three check functions wrap a detail row's level-1 name in
' semicolons and look it up in a semicolon-delimited list of item names, one list per form type.
' Disp_Preview_Hiroshima労務調書_SSSet lays out the whole sheet (headers, borders, frozen panes,
' numeric cells) and hands the Fukuyama form types to a separate layout method.
' Disp_Preview_Hiroshima労務調書_SSRowSet reapplies the data-row formatting to a single row. The sheet
' layout reads its input start column from _intCol労務入力開始列, whereas the single-row method uses a
' fixed start column of 4.
Option Strict Off
Imports System.ComponentModel
Imports System.Windows.Media
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports GrapeCity.Windows.SpreadGrid.Data.Foundation
Imports GrapeCity.Windows.SpreadGrid.Designer
Imports GrapeCity.Windows.SpreadGrid.Editors
Imports H2.Kihon
Imports H2.Sel
Imports H2.Sel.H2_Select_ViewModel
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.View
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Model
Imports SkClasses.Protection
Imports SkClasses.Win
Imports SkClasses.WPF
Imports SkClasses.WPF.Common
Imports System.Windows.Controls

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, ComponentModel.INotifyPropertyChanged

#Region "側"
    ''' <summary>
    ''' Wrapping the name as ";name;" makes Contains match only a whole list entry, never a
    ''' substring. For example "一般管理費" gives False here, because only longer entries such as
    ''' "一般管理費率分" are listed, while the 業務委託土木 variant lists it and returns True.
    ''' </summary>
    Private Function Disp_Preview_Hiroshima_経費明細入力対象Check(meisai As Row_Sekisan_meisai) As Boolean
        ' A missing row or a blank name is never an input target.
        If meisai Is Nothing OrElse String.IsNullOrWhiteSpace(meisai.レベル1名称) Then Return False
        Dim str一般管理費 As String = ";" & meisai.レベル1名称 & ";"
        Dim str入力対象項目名一覧 As String
        str入力対象項目名一覧 = ";共通仮設費率額;共通仮設費率分;共通仮設費(率分);現場管理費;一般管理費率分;一般管理費率額;一般管理費(率分);一般管理費計;一般管理費(契約保証費含む);一般管理計;" _
                  & "一般管理費等;一般管理費等（契約保証費含む）;一般管理費等(契約保証費含む);一般管理費率額;契約保証費;"
        str入力対象項目名一覧 &= "内契約保証補正額;"
        str入力対象項目名一覧 &= "間接労務費（鋼橋製作工）;工場管理費（鋼橋製作工）;"
        ' Names that carry a variable suffix after "＜" (or after "（" for 機器管理費) are reduced to
        ' their base name so they can match the fixed list entry. For example "工場管理費（鋼橋製作工）＜…" is
        ' looked up as ";工場管理費（鋼橋製作工）;".
        If meisai.レベル1名称.StartsWith("間接労務費（鋼橋製作工）＜") Then
            str一般管理費 = ";間接労務費（鋼橋製作工）;"
        ElseIf meisai.レベル1名称.StartsWith("工場管理費（鋼橋製作工）＜") Then
            str一般管理費 = ";工場管理費（鋼橋製作工）;"
        ElseIf meisai.レベル1名称.StartsWith("機器管理費（") Then
            str一般管理費 = ";機器管理費;"
        End If
        ' The lookup runs only after the list is complete, so appending these entries after the
        ' name has been normalized changes nothing.
        str入力対象項目名一覧 &= "一般管理費率分額;技術者間接費;機器管理費;"

        ' Contains is an ordinal, case-sensitive comparison, so full-width and half-width
        ' parentheses count as different names. That is why both spellings, such as "（契約保証費含む）"
        ' and "(契約保証費含む)", appear in the lists.
        Return str入力対象項目名一覧.Contains(str一般管理費)
    End Function
    ''' <summary>
    ''' Same whole-entry lookup for commissioned civil-engineering work, with its own list. No
    ''' suffix normalization is done here, so a name must match an entry exactly.
    ''' </summary>
    Private Function Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(meisai As Row_Sekisan_meisai) As Boolean
        If meisai Is Nothing OrElse String.IsNullOrWhiteSpace(meisai.レベル1名称) Then Return False
        Dim str一般管理費 As String = ";" & meisai.レベル1名称 & ";"
        Dim str入力対象項目名一覧 As String

        str入力対象項目名一覧 = ";諸経費;その他原価;一般管理費;現場管理費;一般管理費率分;一般管理費率額;一般管理費(率分);一般管理費計;一般管理費(契約保証費含む);一般管理費等（契約保証費含む）;" _
                  & "一般管理費等(契約保証費含む);一般管理計;一般管理費等;一般管理費率額;契約保証費;" _
                  & "電子成果品作成費;材料費等(率計算);施工管理費(率分);安全費(率分);"

        Return str入力対象項目名一覧.Contains(str一般管理費)

    End Function
    ''' <summary>
    ''' Whole-entry lookup for the simplified disaster form, whose list also holds the combined (合算)
    ''' totals.
    ''' </summary>
    Private Function Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(meisai As Row_Sekisan_meisai) As Boolean
        If meisai Is Nothing OrElse String.IsNullOrWhiteSpace(meisai.レベル1名称) Then Return False
        Dim str一般管理費 As String = ";" & meisai.レベル1名称 & ";"
        Dim str入力対象項目名一覧 As String
        str入力対象項目名一覧 = ";合算直接工事費計;合算一般管理費計;合算現場管理費;合算共通仮設費計;直接工事費計;一般管理費計;一般管理費計(契約保証費含む);一般管理費等（契約保証費含む）;一般管理費(契約保証費含む);現場管理費;共通仮設費計;"
        Return str入力対象項目名一覧.Contains(str一般管理費)
    End Function
    ''' <summary>
    ''' Reapplies the data-row formatting of the main layout to one row: borders, the label-cell
    ''' colour, and numeric cell types for the 11 min/max column pairs.
    ''' </summary>
    Public Sub Disp_Preview_Hiroshima労務調書_SSRowSet(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, intRowIndex As Integer)

        ' The fixed 4 puts the input columns at 4 through 25, the last column of a 26-column
        ' sheet.
        Dim Col入金額計 As Integer = 4

        ' CellRange takes a start row and column followed by a row count and column count. This
        ' one covers columns 1 through Col入金額計+21, which is 1 to 25.
        GcSp.SetBorder(New CellRange(intRowIndex, 1, 1, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)
        ' Thin left lines at columns 5, 7, …, 25 mark the boundary between the minimum and maximum
        ' column of each of the 11 pairs.
        For i As Integer = 0 To 10
            GcSp.SetBorder(New CellRange(intRowIndex, i * 2 + Col入金額計 + 1, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.LeftLine)

        Next
        GcSp(intRowIndex, 1).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))

        Dim numCellType2 As NumberCellType

        ' Each cell gets its own NumberCellType instance rather than one shared object.
        For i As Integer = Col入金額計 To Col入金額計 + 21
            numCellType2 = New NumberCellType With {
                .SpinButtonVisibility = CellButtonVisibility.Visible
            }
            numCellType2.DropDownButtonVisibility = CellButtonVisibility.Hidden
            numCellType2.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")

            GcSp.Cells(intRowIndex, i).CellType = numCellType2
        Next


        ' Columns 2 and 3 hold the reference design and adjusted unit prices. They are formatted
        ' only when the input area starts after them, which is always true with the fixed value 4.
        If Col入金額計 > 3 Then
            For i As Integer = 2 To 3
                numCellType2 = New NumberCellType With {
                    .SpinButtonVisibility = CellButtonVisibility.Visible,
                    .DropDownButtonVisibility = CellButtonVisibility.Visible
                }
                numCellType2.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")
                GcSp.Cells(intRowIndex, i).CellType = numCellType2
                GcSp.Cells(intRowIndex, i).Locked = True
                GcSp(intRowIndex, i).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))

            Next
        End If

    End Sub


    ''' <summary>
    ''' Builds the full sheet: 7 frozen header rows, 54 formatted data rows (7 to 60), and 11
    ''' company column pairs starting at _intCol労務入力開始列.
    ''' </summary>
    Public Sub Disp_Preview_Hiroshima労務調書_SSSet(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, Hirosimautiwake As H2_HiroshimaUtiwake)

        ' The Fukuyama form types have their own layout, so the method returns right after
        ' delegating to it.
        Select Case Hirosimautiwake.帳票種類
            Case 広島県内訳書種類.官積算方式_福山県土_橋梁下部工, 広島県内訳書種類.官積算方式_福山県土_橋梁架設工, 広島県内訳書種類.官積算方式_福山県土_土木一式工事
                Disp_Preview_Hiroshima労務調書_SSSet_Fukuyama(GcSp, Hirosimautiwake)
                Exit Sub
        End Select

        GcSp.ColumnCount = 26
        GcSp.RowCount = 7
        ' Only the final count of 66 takes effect: 7 header rows, 54 data rows, and unformatted
        ' rows 61 to 65.
        GcSp.RowCount = 66
        Dim intOffset9列目 As Integer = 54

        GcSp.VerticalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
        GcSp.HorizontalGridLine = New BorderLine(Colors.Transparent, BorderLineStyle.None)
        ' Both branches hide the column header, so the program mode makes no visible difference.
        If Global_Variable.Program_Mode = EnmProgram_Mode.創造モード Then
            GcSp.ColumnHeader.IsVisible = False
        Else
            GcSp.ColumnHeader.IsVisible = False
        End If
        GcSp.RowHeader.IsVisible = False
        GcSp.FontFamily = New System.Windows.Media.FontFamily("ＭＳ Ｐ明朝")
        GcSp.Cells(0, 1).Text = "様式３"
        ' The 地域維持業務 form type replaces the form label set just above.
        If Hirosimautiwake.帳票種類 = 広島県内訳書種類.地域維持業務 Then GcSp.Cells(0, 1).Text = "様式3の1"

        GcSp.Cells(0, 1).FontSize = 21

        With GcSp.Cells(1, 6)
            .Text = "労務賃金調書"
            .FontSize = 26
            .FontFamily = New System.Windows.Media.FontFamily("ＭＳ Ｐゴシック")
            .ColumnSpan = 6
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        GcSp.Rows(1).Height = GcSp.DefaultRowHeight * 1.5
        ' The company columns run from Col入金額計 to Col入金額計+21, so with 26 columns the start column
        ' must be at most 4 for every pair to fit.
        Dim Col入金額計 As Integer = _intCol労務入力開始列
        With GcSp.Cells(3, 1)
            .Text = "会社名"
            .RowSpan = 2
            .Locked = True
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(3, Col入金額計)
            .Text = "元請負人"
            ' This display value replaces the literal text assigned just before it.
            .Text = Hirosimautiwake.Get項目名表示値("元請負人")

            .ColumnSpan = 2
            .Locked = True
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        With GcSp.Cells(4, Col入金額計)
            .Text = ""
            .ColumnSpan = 2
            .Locked = True
            .HorizontalAlignment = CellHorizontalAlignment.Center
        End With
        ' Row 4 under the primary contractor stays empty unless _dic定数 holds a non-blank "出力会社名".
        Dim v会社名 As String = ""
        If _dic定数.ContainsKey("出力会社名") Then v会社名 = _dic定数("出力会社名")
        If Not String.IsNullOrWhiteSpace(v会社名) Then
            GcSp.Cells(4, Col入金額計).Text = v会社名
        End If
        ' Subcontractor n occupies columns Col入金額計+2n and +2n+1. For example, with a start column
        ' of 4, subcontractor 3 sits at columns 10 and 11, labelled with the display value plus
        ' "-3".
        For i As Integer = 1 To 10
            With GcSp.Cells(3, Col入金額計 + i * 2)
                .Text = Hirosimautiwake.Get項目名表示値("下請負人") & "-" & i
                .ColumnSpan = 2
                .Locked = True
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
            With GcSp.Cells(4, Col入金額計 + i * 2)
                .ColumnSpan = 2
                .Locked = True
                .HorizontalAlignment = CellHorizontalAlignment.Center
            End With
        Next
        With GcSp.Cells(5, 1)
            .Text = "職　種"
            .RowSpan = 2
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = GrapeCity.Windows.SpreadGrid.CellVerticalAlignment.Center
            .Locked = True
        End With
        ' i = 0 is the primary contractor and i = 1 to 10 are the subcontractors, each with a
        ' minimum and a maximum wage column.
        For i As Integer = 0 To 10
            With GcSp.Cells(5, i * 2 + Col入金額計)
                .Text = "日当り賃金(円／日)"
                .ColumnSpan = 2
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .Locked = True
            End With
            With GcSp.Cells(6, i * 2 + Col入金額計)
                .Text = "最低額"
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .Locked = True
            End With
            With GcSp.Cells(6, i * 2 + Col入金額計 + 1)
                .Text = "最高額"
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .Locked = True
            End With
        Next

        GcSp.SetBorder(New CellRange(3, 1, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.OuterEdges)
        GcSp.SetBorder(New CellRange(5, 1, 2, 1), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.OuterEdges)
        GcSp.SetBorder(New CellRange(3, 1, 1, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)
        GcSp.SetBorder(New CellRange(4, 1, 1, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)
        GcSp.SetBorder(New CellRange(5, 1, 1, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)
        GcSp.SetBorder(New CellRange(6, 1, 1, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)
        For i As Integer = 0 To 10
            GcSp.SetBorder(New CellRange(6, i * 2 + Col入金額計 + 1, 1, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.LeftLine)

        Next

        For i As Integer = 1 To Col入金額計 + 21
            GcSp(3, i).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))
            GcSp(5, i).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))
            GcSp(6, i).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))
        Next
        For i As Integer = 0 To 6
            GcSp.Rows(i).Locked = True
        Next
        ' intOffset9列目 (54) is used here as a row count, so the data borders span rows 7 to 60,
        ' matching the loops below that run to 54+5+1.
        GcSp.SetBorder(New CellRange(7, 1, intOffset9列目, Col入金額計 + 21), New BorderLine(Colors.Black, BorderLineStyle.Thick), SetBorderOptions.AllLines)

        For i As Integer = 0 To 10
            GcSp.SetBorder(New CellRange(7, i * 2 + Col入金額計 + 1, intOffset9列目, 1), New BorderLine(Colors.Black, BorderLineStyle.Thin), SetBorderOptions.LeftLine)

        Next

        For i As Integer = 7 To intOffset9列目 + 5 + 1
            GcSp(i, 1).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFFC0"))

        Next
        GcSp.Columns(0).Width = 25
        GcSp.Columns(1).Width = 150

        For i As Integer = Col入金額計 To Col入金額計 + 21
            GcSp.Columns(i).Width = 80
        Next
        ' Freezing every column before the input area keeps the job-type names and reference
        ' prices visible while scrolling across the company columns.
        GcSp.FrozenColumnCount = _intCol労務入力開始列
        GcSp.FrozenRowCount = 7

        Dim numCellType As NumberCellType
        ' Every data cell in the company columns becomes a numeric cell with a visible spin button
        ' and a hidden drop-down button.
        For j As Integer = Col入金額計 To Col入金額計 + 21
            For i As Integer = 7 To intOffset9列目 + 5 + 1
                numCellType = New NumberCellType With {
                    .SpinButtonVisibility = CellButtonVisibility.Visible
                }
                numCellType.DropDownButtonVisibility = CellButtonVisibility.Hidden
                numCellType.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")

                GcSp.Cells(i, j).CellType = numCellType
            Next
        Next

        ' The reference-price block uses columns 2 and 3, so it is built only when the input area
        ' starts after them; otherwise it would overwrite company columns.
        If Col入金額計 > 3 Then
            GcSp.Columns(2).Width = 80
            GcSp.Columns(3).Width = 80
            GcSp.Cells(3, 2).Text = ""
            GcSp.Cells(3, 2).RowSpan = 2
            GcSp.Cells(3, 2).ColumnSpan = 2
            GcSp.Cells(3, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            GcSp.Cells(3, 2).Locked = True

            GcSp.Cells(5, 2).Text = "設計書の単価（参考）"
            GcSp.Cells(5, 2).ColumnSpan = 2
            GcSp.Cells(5, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            GcSp.Cells(5, 2).Locked = True

            GcSp.Cells(6, 2).Text = "設計単価"
            GcSp.Cells(6, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            GcSp.Cells(6, 2).Locked = True

            GcSp.Cells(6, 3).Text = "調整単価"
            GcSp.Cells(6, 3).HorizontalAlignment = CellHorizontalAlignment.Center
            GcSp.Cells(6, 3).Locked = True

            For j As Integer = 2 To 3
                For i As Integer = 7 To intOffset9列目 + 5 + 1
                    numCellType = New NumberCellType With {
                        .SpinButtonVisibility = CellButtonVisibility.Visible
                    }
                    numCellType.DropDownButtonVisibility = CellButtonVisibility.Visible
                    numCellType.DisplayFieldSet = New GrapeCity.Windows.SpreadGrid.Editors.NumberDisplayFieldSet("#,###,###,##0,,,-,")

                    GcSp.Cells(i, j).CellType = numCellType
                    ' The reference-price cells are locked and shaded in a darker yellow, which
                    ' sets them apart from the editable company cells.
                    GcSp.Cells(i, j).Locked = True
                    GcSp(i, j).Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFFFFF80"))

                Next
            Next
        End If


    End Sub
#End Region

End Class
