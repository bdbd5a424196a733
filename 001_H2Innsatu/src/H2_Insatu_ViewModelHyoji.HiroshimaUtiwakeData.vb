' Fills a Hiroshima breakdown-sheet preview grid from an H2_HiroshimaUtiwake object, and clears
' that grid's amount area again. The set function sends the three Fukuyama formats to a separate
' method. Otherwise it walks the detail rows from row 12 plus the data's row offset, recording
' each row's original quantity and unit text in the data object and writing back any edited values
' in pink. When company information exists, it also writes the subcontractor headers and the
' per-column amounts, marks differing totals in red and returns a status code. The two clear
' overloads reset the same columns, starting at column 15.
Imports System.ComponentModel
Imports System.Windows.Input
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports GrapeCity.Windows.SpreadGrid.Data
Imports Kihon
Imports H2Kai
Imports H2Kai.ModelCode
Imports H2Kai.ViewModel
Imports System.Runtime.InteropServices
Imports System.Windows.Media.Animation
Imports System.Windows.Media
Imports SkClasses.CtrlBasic
Imports SkClasses
Imports SkClasses.SkDefine

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, INotifyPropertyChanged


    '---------------------------------------
    '広島の内訳書シートのデータをセットする 引数広島内訳設計書Data
    '---------------------------------------
    Public Function Disp_Preview_Hiroshima_内訳書データSet(ByVal GcSp As GcSpreadGrid, ByVal 広島内訳設計書Data As H2_HiroshimaUtiwake) As Integer

        Dim value As String

        ' With no data nothing is written and 0 is returned, the same code as the no-company path.
        If 広島内訳設計書Data Is Nothing Then
            Return 0
        End If

        ' The three Fukuyama formats use their own layout, so their result code comes entirely
        ' from that method.
        Select Case 広島内訳設計書Data.帳票種類
            Case 広島県内訳書種類.福山書式１, 広島県内訳書種類.福山書式２, 広島県内訳書種類.福山書式３
                Return Me.Disp_Preview_Hiroshima_内訳書データSet_Fukuyama(GcSp, 広島内訳設計書Data)
        End Select

        Dim intCount As Integer
        Dim clm As Integer
        ' The number of subcontractor columns shown bounds both the header loop and the amounts
        ' written from the split amount string.
        Dim intSimateCount As Integer = 広島内訳設計書Data.下請負表示列数

        ' Maps a grid row index to the amount stored for that row when it differs from column 11,
        ' and is handed to the data object at the end.
        Dim dic金額変更有明細行 As New Dictionary(Of Integer, Decimal)
        Dim intOffset As Integer = 0

        ' The row offset shifts the first detail row, normally 12, and the company-name row,
        ' normally 11.
        intOffset = 広島内訳設計書Data.Get内訳明細開始RowOffset()

        ' Without company information, only quantity and unit edits are applied, and the result is
        ' always 0.
        If 広島内訳設計書Data.dic会社情報 Is Nothing = True Then
            For I As Integer = 12 + intOffset To GcSp.RowCount - 1
                Dim dr As Row_Sekisan_meisai = 広島内訳設計書Data.Get明細Data(I)
                If dr Is Nothing = False Then
                    Dim KeyName As String
                    ' Expense rows are keyed by design number and name, with the level-1 name
                    ' added only for 現場環境改善費 rows whose level-1 name contains "_レベル". Other rows
                    ' also carry the count ID, for example "設計番号_3_階層ID_5_名称_X".
                    If dr.明細種別 = "経費明細" Then
                        If dr.名称 = "現場環境改善費" AndAlso dr.レベル1名称.Contains("_レベル") Then
                            KeyName = "設計番号_" & dr.設計番号 & "_名称_" & dr.名称 & "_レベル1名称_" & dr.レベル1名称
                        Else
                            KeyName = "設計番号_" & dr.設計番号 & "_名称_" & dr.名称
                        End If
                    Else
                        KeyName = "設計番号_" & dr.設計番号 & "_階層ID_" & dr.カウントID & "_名称_" & dr.名称
                    End If

                    広島内訳設計書Data.Add数量Originalデータ(KeyName, GcSp.Cells(I, 10).Text)
                    ' Column 10 holds the quantity and column 9 the unit. Originals are stored
                    ' before edits are applied, so the pre-edit text is kept. An edited cell turns
                    ' light pink, and an unedited one has its background reset.
                    If 広島内訳設計書Data.Get数量編集データ(KeyName, value) = True Then
                        GcSp.Cells(I, 10).Element.Background = Brushes.LightPink
                        GcSp.Cells(I, 10).Value = value
                    Else
                        GcSp.Cells(I, 10).Element.Background = Nothing
                    End If
                    広島内訳設計書Data.Add単位Originalデータ(KeyName, GcSp.Cells(I, 9).Text)
                    If 広島内訳設計書Data.Get単位編集データ(KeyName, value) = True Then
                        GcSp.Cells(I, 9).Element.Background = Brushes.LightPink
                        GcSp.Cells(I, 9).Value = value
                    Else
                        GcSp.Cells(I, 9).Element.Background = Nothing
                    End If
                End If
            Next
            Return 0
        Else
            Dim dic会社 = 広島内訳設計書Data.dic会社情報

            ' Each header key is a keyword plus "_" plus the column number, for example "会社名_2"
            ' for the second subcontractor.
            Dim strKeyWord() As String = {"会社名", "建設業許可番号", "配置技術者相当職の年収", "所要工期"}
            For intColNo As Integer = 0 To intSimateCount

                ' Column 0 is written at grid column 11, and column n at 14 + n, so subcontractor
                ' 1 lands in column 15.
                If intColNo = 0 Then
                    clm = 11
                Else
                    clm = 14
                End If

                Dim key As String
                For counter As Integer = 0 To 3
                    ' In simplified output only the company name, counter 0, is written.
                    If counter = 1 AndAlso 広島内訳設計書Data.内訳鑑出力項目簡略 Then
                        Exit For
                    End If
                    key = strKeyWord(counter) & "_" & intColNo.ToString
                    If dic会社.ContainsKey(key) = True Then
                        value = dic会社(key)
                    Else
                        value = ""
                    End If

                    If value <> "" Then
                        ' Header rows are counter + 6, so rows 6 to 9. The company name is also
                        ' copied into the detail header row at 11 + offset.
                        GcSp.Cells(counter + 3 + 3, intColNo + clm).Text = value
                        If strKeyWord(counter) = "会社名" Then
                            GcSp.Cells(11 + intOffset, intColNo + 14).Text = value

                        End If
                    End If
                Next
            Next

            If 広島内訳設計書Data.dic明細金額データ Is Nothing = True Then
                Return 0
            End If

            広島内訳設計書Data.明細データ工事費数変更対応()
            Dim dic明細 = 広島内訳設計書Data.dic明細金額データ

            Dim dr明細 As Row_Sekisan_meisai

            Dim KeyName As String
            Dim 返却 = 0
            For I As Integer = 12 + intOffset To GcSp.RowCount - 1
                dr明細 = 広島内訳設計書Data.Get明細Data(I)
                If dr明細 Is Nothing = False Then
                    If dr明細.明細種別 = "経費明細" Then
                        KeyName = "設計番号_" & dr明細.設計番号 & "_名称_" & dr明細.名称
                        If dr明細.名称 = "現場環境改善費" AndAlso dr明細.レベル1名称.Contains("_レベル") Then
                            KeyName = "設計番号_" & dr明細.設計番号 & "_名称_" & dr明細.名称 & "_レベル1名称_" & dr明細.レベル1名称
                        Else
                            KeyName = "設計番号_" & dr明細.設計番号 & "_名称_" & dr明細.名称
                        End If
                        ' For a merged design sheet with fewer than 11 work counts, a "* *工事費* *"
                        ' row of a design number other than "11" falls back to that design's "*
                        ' *工事費計* *" key. This happens only when its own key is missing and the
                        ' total key exists.
                        If 広島内訳設計書Data.Is合算設計書 = True AndAlso 広島内訳設計書Data.複数工事費数 < 11 Then
                            If dr明細.名称 = "* *工事費* *" AndAlso dr明細.設計番号 <> "11" Then
                                If dic明細.ContainsKey(KeyName) = False AndAlso
                                    dic明細.ContainsKey("設計番号_" & dr明細.設計番号 & "_名称_" & "* *工事費計* *") = True Then
                                    KeyName = "設計番号_" & dr明細.設計番号 & "_名称_" & "* *工事費計* *"
                                End If
                            End If
                        End If
                    Else
                        KeyName = "設計番号_" & dr明細.設計番号 & "_階層ID_" & dr明細.カウントID & "_名称_" & dr明細.名称
                    End If
                    広島内訳設計書Data.Add数量Originalデータ(KeyName, GcSp.Cells(I, 10).Text)
                    If 広島内訳設計書Data.Get数量編集データ(KeyName, value) = True Then
                        GcSp.Cells(I, 10).Element.Background = Brushes.LightPink
                        GcSp.Cells(I, 10).Value = value
                    Else
                        GcSp.Cells(I, 10).Element.Background = Nothing
                    End If
                    広島内訳設計書Data.Add単位Originalデータ(KeyName, GcSp.Cells(I, 9).Text)
                    If 広島内訳設計書Data.Get単位編集データ(KeyName, value) = True Then
                        GcSp.Cells(I, 9).Element.Background = Brushes.LightPink
                        GcSp.Cells(I, 9).Value = value
                    Else
                        GcSp.Cells(I, 9).Element.Background = Nothing
                    End If

                    ' The name cell's red mark from an earlier run is reset before this row is
                    ' checked again.
                    GcSp.Cells(I, dr明細.列Index + 1).Element.Foreground = Nothing

                    If dic明細.ContainsKey(KeyName) = True Then
                        value = dic明細(KeyName)
                        If String.IsNullOrWhiteSpace(value) = False Then
                            Dim strHenkou() As String
                            ' The stored amount string is split on "[_列_]". Element 0 is the total
                            ' compared with column 11, and elements 1 to 10 are subcontractor
                            ' amounts for columns 15 to 24. Element 11 equal to "×" unchecks
                            ' column 0, and element 12 is text for column 12.
                            strHenkou = Split(value, "[_列_]")
                            Dim dc As Decimal
                            For intCount = 1 To 10
                                clm = 14
                                ' The loop stops when elements run out. With 4 elements, only
                                ' columns 15 to 17 are written.
                                If strHenkou.Length < intCount + 1 Then
                                    Exit For
                                End If
                                ' Columns beyond the displayed subcontractor count are emptied,
                                ' whatever the string holds. Unparsable values leave the cell
                                ' unchanged.
                                If intCount > intSimateCount Then
                                    GcSp.Cells(I, intCount + clm).Value = Nothing
                                Else
                                    If strHenkou(intCount) IsNot Nothing AndAlso
                                    Decimal.TryParse(strHenkou(intCount), dc) = True Then
                                        GcSp.Cells(I, intCount + clm).Value = dc
                                    End If
                                End If
                            Next
                            If strHenkou.Length >= 12 AndAlso strHenkou(11) IsNot Nothing AndAlso strHenkou(11) = "×" Then
                                GcSp.Cells(I, 0).Value = False
                            End If
                            If strHenkou.Length >= 13 Then
                                If strHenkou(12) IsNot Nothing Then
                                    GcSp.Cells(I, 12).Text = strHenkou(12)
                                Else
                                    GcSp.Cells(I, 12).Text = ""
                                End If
                            End If

                            Dim dcValue As Decimal
                            If strHenkou.Length > 0 AndAlso strHenkou(0) IsNot Nothing AndAlso
                                Decimal.TryParse(strHenkou(0), dcValue) = True Then

                                Dim dcGetValue As Decimal
                                ' Unparsable text in column 11 counts as 0. If the stored total
                                ' matches, a red mark is removed; if it differs, the row is
                                ' recorded and its total turns red.
                                If Decimal.TryParse(GcSp.Cells(I, 11).Text, dcGetValue) = False Then
                                    dcGetValue = 0
                                End If
                                If dcGetValue = dcValue Then
                                    If TypeOf GcSp.Cells(I, 11).Element.Foreground Is SolidColorBrush AndAlso DirectCast(GcSp.Cells(I, 11).Element.Foreground, SolidColorBrush).Color = Colors.Red Then
                                        GcSp.Cells(I, 11).Element.Foreground = Nothing
                                    End If
                                Else
                                    dic金額変更有明細行.Add(I, dcValue)
                                    GcSp.Cells(I, 11).Element.Foreground = New SolidColorBrush(Colors.Red)
                                End If
                            End If

                        End If
                    Else
                        ' A missing key is tolerated for expense rows. For other rows the name
                        ' cell turns red and the result becomes -1.
                        If dr明細.明細種別 = "経費明細" Then
                        Else
                            返却 = -1
                            GcSp.Cells(I, dr明細.列Index + 1).Element.Foreground = New SolidColorBrush(Colors.Red)

                        End If
                    End If
                End If
            Next
            ' The codes combine: a missing row gives -1, an amount mismatch adds -2, and both give
            ' -3. Without either, 1 is returned.
            If dic金額変更有明細行.Count > 0 Then
                返却 = 返却 + -2
            End If
            広島内訳設計書Data.内訳書金額変更有明細行番号 = dic金額変更有明細行
            If 返却 < 0 Then
                Return 返却
            End If
            Return 1
        End If

    End Function

    '---------------------------------------
    '内訳書明細のクリア
    '---------------------------------------
    Public Sub Disp_Preview_Hiroshima_内訳書データClear(ByVal Gcsp As GcSpreadGrid,
        ByVal intColEnd As Integer, ByVal intRowStartOffset As Integer)

        Dim clm As Integer
        ' Clearing starts at the same first detail row, 12 plus offset, that the set function
        ' uses.
        Dim intStRow As Integer = 12 + intRowStartOffset 'starRow

        For I As Integer = intStRow To Gcsp.RowCount - 1
            Gcsp.Cells(I, 11).Element.Foreground = Nothing
            For intColNo = 1 To intColEnd
                clm = 14
                Gcsp.Cells(I, intColNo + clm).Value = 0
                ' On the last row, a blank column 14 turns the just-written zeros back into empty
                ' cells.
                If I = Gcsp.RowCount - 1 AndAlso String.IsNullOrWhiteSpace(Gcsp.Cells(I, clm).Text) = True Then
                    Gcsp.Cells(I, intColNo + clm).Value = Nothing
                End If
            Next
        Next
    End Sub

    '内訳書明細のクリア
    Public Sub Disp_Preview_Hiroshima_内訳書データClear(ByVal Gcsp As GcSpreadGrid,
        ByVal intColStart As Integer, ByVal intColEnd As Integer, ByVal intRowStartOffset As Integer)

        Dim clm As Integer

        clm = 14
        ' Header rows 6 through 8 plus the offset are emptied for the chosen columns, for example
        ' rows 6 to 8 when the offset is 0.
        For i = 6 To 8 + intRowStartOffset
            For intColNo = intColStart To intColEnd
                Gcsp.Cells(i, intColNo + clm).Value = Nothing
            Next
        Next

        Dim intStRow As Integer = 12 + intRowStartOffset 'starRow

        For I As Integer = intStRow To Gcsp.RowCount - 1
            Gcsp.Cells(I, 11).Element.Foreground = Nothing
            For intColNo = intColStart To intColEnd

                ' Detail amounts are reset to 0 from column intColStart + 14 to intColEnd + 14,
                ' and the red marks in column 11 are cleared.
                clm = 13
                clm = 14
                Gcsp.Cells(I, intColNo + clm).Value = 0
            Next
        Next
    End Sub

End Class
