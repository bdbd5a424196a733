' Fills a preview spreadsheet of a breakdown design document row by row, starting at a fixed first
' detail row. Each grid row is matched to a detail record, which yields a string key. That key is
' used to record the cell's original quantity and unit text, to overlay any edited values, and to
' look up per-row amount data. When company data is present, subcontractor company names go into
' the header row. Each amount string is then split into a contractor price, up to ten
' subcontractor amounts and a flag, and any contractor price that differs from the grid is marked
' in red. The return value is 0 when company or amount data is absent, 1 when every row matched,
' and negative when rows lacked amounts or prices differed.
Option Explicit On
Imports GrapeCity.Windows.SpreadGrid
Imports System.Windows.Media
Partial Public Class H2_Insatu_ViewModelHyoji
    ''' <summary>
    ''' 内訳設計書データセット、福山バージョン以降
    ''' </summary>
    ''' <param name="GcSp"></param>
    ''' <returns>エラー発生:マイナス値を返す</returns>
    Public Function Disp_Preview_Hiroshima_内訳書データSet_Fukuyama(GcSp As GcSpreadGrid, 広島内訳設計書Data As H2_HiroshimaUtiwake) As Integer
        ' Number of subcontractor columns in use; amount columns past this count are cleared
        ' rather than filled.
        Dim 下請列数 As Integer = 広島内訳設計書Data.下請負表示列数

        '会社情報表示
        Dim dic会社名 As Dictionary(Of String, Object)
        Dim sTxt As String
        Dim iColOfset As Integer
        Dim dic工事価格 As New Dictionary(Of Integer, Decimal)

        Dim irec0FirstRow As Integer = 14     'show_meisai.vbと併せて
        ' Detail rows begin at row 14 plus an offset from the data object, and the header row for
        ' company names is the row just above.
        irec0FirstRow = 14 + 広島内訳設計書Data.Get内訳明細開始RowOffset()

        ' Without company information, only the quantity and unit overlay is applied, and the
        ' function returns 0 without touching amounts.
        If 広島内訳設計書Data.dic会社情報 Is Nothing Then
            '会社情報なしの場合
            For i行Index As Integer = irec0FirstRow To GcSp.RowCount - 1
                Dim row明細 As Row_Sekisan_meisai = 広島内訳設計書Data.Get明細Data(i行Index)
                If Not row明細 Is Nothing Then
                    Dim s明細Key As String
                    ' Expense rows are keyed by design number and name. An expense row named
                    ' 現場環境改善費 whose level-1 name contains "_レベル" also includes that level-1 name.
                    ' Other rows add the count ID, e.g. design 3, ID 5, name X gives
                    ' "設計番号_3_階層ID_5_名称_X".
                    If row明細.明細種別 = "経費明細" Then
                        If row明細.名称 = "現場環境改善費" AndAlso row明細.レベル1名称.Contains("_レベル") Then
                            s明細Key = "設計番号_" & row明細.設計番号 & "_名称_" & row明細.名称 & "_レベル1名称_" & row明細.レベル1名称
                        Else
                            s明細Key = "設計番号_" & row明細.設計番号 & "_名称_" & row明細.名称
                        End If
                    Else
                        s明細Key = "設計番号_" & row明細.設計番号 & "_階層ID_" & row明細.カウントID & "_名称_" & row明細.名称
                    End If

                    Dim J数量 As Integer
                    Dim j単位 As Integer
                    Select Case 広島内訳設計書Data.FukuyamaVersion
                        ' Versions below 20200706 and exactly 20201001 put the unit in column 8
                        ' and the quantity in column 9; every other version swaps them, e.g.
                        ' 20200706 gives unit 9 and quantity 8.
                        Case Is < 20200706, 20201001
                            j単位 = 8  '単位列
                            J数量 = 9  '数量列
                        Case Else '20200706
                            j単位 = 9  '単位列
                            J数量 = 8  '数量列
                    End Select
                    Dim s As String
                    広島内訳設計書Data.Add数量Originalデータ(s明細Key, GcSp.Cells(i行Index, J数量).Text)
                    s = String.Empty
                    If 広島内訳設計書Data.Get数量編集データ(s明細Key, s) Then
                        ' An edited quantity replaces the cell and is tinted pink only when it is
                        ' numeric; a non-numeric edit is ignored and the tint is removed.
                        If IsNumeric(s) Then
                            GcSp.Cells(i行Index, J数量).Background = Brushes.LightPink
                            GcSp.Cells(i行Index, J数量).Value = s
                        Else
                            GcSp.Cells(i行Index, J数量).Background = Nothing
                        End If
                    Else
                        GcSp.Cells(i行Index, J数量).Background = Nothing
                    End If

                    s = String.Empty
                    広島内訳設計書Data.Add単位Originalデータ(s明細Key, GcSp.Cells(i行Index, j単位).Text)
                    If 広島内訳設計書Data.Get単位編集データ(s明細Key, s) Then
                        ' The unit test is the reverse of the quantity test: a numeric edited unit
                        ' is ignored, while text is written into the cell and tinted pink.
                        If IsNumeric(s) Then
                            GcSp.Cells(i行Index, j単位).Background = Nothing
                        Else
                            GcSp.Cells(i行Index, j単位).Background = Brushes.LightPink
                            GcSp.Cells(i行Index, j単位).Value = s
                        End If
                    Else
                        GcSp.Cells(i行Index, j単位).Background = Nothing
                    End If

                End If
            Next
            Disp_Preview_Hiroshima_内訳書データSet_Fukuyama = 0
            Exit Function
        End If
        dic会社名 = 広島内訳設計書Data.dic会社情報

        Dim key_head5Ary() As String = {"会社名", "建設業許可番号", "配置技術者相当職の年収", "所要工期"}
        ' Because the loop starts at 1, every name lands in column 14 plus the subcontractor
        ' number, e.g. subcontractor 2 goes to column 16.
        For i下請No As Integer = 1 To 下請列数
            If i下請No = 0 Then
                iColOfset = 11
            Else
                iColOfset = 14
            End If

            ' Only the first key, 会社名, is looked up, as "会社名_n"; a missing or empty name leaves
            ' the cell unchanged.
            For i As Integer = 0 To 0
                Dim s会社名key As String = key_head5Ary(i) & "_" & i下請No.ToString
                If dic会社名.ContainsKey(s会社名key) Then
                    sTxt = dic会社名(s会社名key)
                Else
                    sTxt = ""
                End If
                If sTxt <> "" Then  'データがあれば表示
                    GcSp.Cells(irec0FirstRow - 1, iColOfset + i下請No).Text = sTxt
                End If
            Next
        Next

        Dim sql金額data As String
        ' If amount data is absent, the company names stay written and 0 is returned.
        If 広島内訳設計書Data.dic明細金額データ Is Nothing Then
            Return 0
        End If

        Dim iJ数量列Index As Integer
        Dim iJ単位列Index As Integer

        Select Case 広島内訳設計書Data.FukuyamaVersion
            Case Is < 20200706, 20201001
                iJ単位列Index = 8    '単位列
                iJ数量列Index = 9   '数量列
            Case Else '20200706
                iJ単位列Index = 9    '単位列
                iJ数量列Index = 8   '数量列
        End Select

        広島内訳設計書Data.明細データ工事費数変更対応()

        Dim dic明細金額データ = 広島内訳設計書Data.dic明細金額データ

        Dim key As String
        Dim i行位置調整Offset As Integer = 0
        Dim row As Row_Sekisan_meisai

        For i行Index As Integer = irec0FirstRow To GcSp.RowCount - 1
            row = 広島内訳設計書Data.Get明細Data(i行Index)
            If Not row Is Nothing Then
                Dim s数量orig As String
                If row.明細種別 = "経費明細" Then
                    key = "設計番号_" & row.設計番号 & "_名称_" & row.名称
                    If row.名称 = "現場環境改善費" AndAlso row.レベル1名称.Contains("_レベル") Then
                        key = "設計番号_" & row.設計番号 & "_名称_" & row.名称 & "_レベル1名称_" & row.レベル1名称
                    Else
                        key = "設計番号_" & row.設計番号 & "_名称_" & row.名称
                    End If
                    '合算設計書に対応
                    If 広島内訳設計書Data.Is合算設計書 AndAlso
                                    広島内訳設計書Data.複数工事費数 < 11 AndAlso
                                    row.名称 = "* *工事費* *" AndAlso
                                    row.設計番号 <> "11" AndAlso
                                    Not dic明細金額データ.ContainsKey(key) AndAlso
                                    dic明細金額データ.ContainsKey("設計番号_" & row.設計番号 & "_名称_* *工事費計* *") Then
                        key = "設計番号_" & row.設計番号 & "_名称_* *工事費計* *"
                    End If
                Else
                    key = "設計番号_" & row.設計番号 & "_階層ID_" & row.カウントID & "_名称_" & row.名称
                End If

                'オリジナルの単位、数量は取得
                広島内訳設計書Data.Add数量Originalデータ(key, GcSp.Cells(i行Index, iJ数量列Index).Text)

                If 広島内訳設計書Data.Get数量編集データ(key, s数量orig) Then
                    If IsNumeric(s数量orig) Then
                        GcSp.Cells(i行Index, iJ数量列Index).Background = Brushes.LightPink
                        GcSp.Cells(i行Index, iJ数量列Index).Value = s数量orig
                    Else
                        GcSp.Cells(i行Index, iJ数量列Index).Background = Nothing
                    End If
                Else
                    GcSp.Cells(i行Index, iJ数量列Index).Background = Nothing
                End If

                '単位
                Dim s単位Orig As String

                '単位オリジナルデータ追加
                広島内訳設計書Data.Add単位Originalデータ(key, GcSp.Cells(i行Index, iJ単位列Index).Text)

                If 広島内訳設計書Data.Get単位編集データ(key, s単位Orig) Then
                    If IsNumeric(s単位Orig) Then
                        GcSp.Cells(i行Index, iJ単位列Index).Background = Nothing
                    Else
                        GcSp.Cells(i行Index, iJ単位列Index).Background = Brushes.LightPink
                        GcSp.Cells(i行Index, iJ単位列Index).Value = s単位Orig
                    End If
                Else
                    GcSp.Cells(i行Index, iJ単位列Index).Background = Nothing
                End If
                '積算行の場合---------------------------------------------------------------
                GcSp.Cells(i行Index, row.列Index + 1).Foreground = Nothing
                If dic明細金額データ.ContainsKey(key) Then
                    '内訳設計書は存在するのだが、計上として入力されていない場合
                    sql金額data = dic明細金額データ(key)
                    If Not String.IsNullOrWhiteSpace(sql金額data) Then
                        ' Element 0 is the contractor price, elements 1 to 10 are subcontractor
                        ' amounts for columns 15 to 24, and element 11 is the optional-work flag.
                        ' For example, with two subcontractors and a 12-element array, columns 15
                        ' and 16 get the parsed values and columns 17 to 24 are cleared.
                        Dim Ary() As String = Split(sql金額data, "[_列_]")
                        For ikey As Integer = 1 To 10
                            iColOfset = 14
                            ' A short array stops the loop, leaving the later columns untouched;
                            ' values that cannot be parsed also leave their cell as it was.
                            If Ary.Length < ikey + 1 Then
                                Exit For    'データ長が要素が足らないとき外に出る
                            End If
                            If ikey > 下請列数 Then  '現在設定されている
                                GcSp.Cells(i行Index, ikey + iColOfset).Value = Nothing  'データをキャンセル
                            Else
                                Dim dtemp As Decimal
                                If Not (Ary(ikey) Is Nothing) AndAlso Decimal.TryParse(Ary(ikey), dtemp) = True Then
                                    GcSp.Cells(i行Index, ikey + iColOfset).Value = dtemp
                                End If
                            End If
                        Next

                        '任意工事フラグの場合
                        If Ary.Length >= 12 _
                            AndAlso Not Ary(11) Is Nothing _
                            AndAlso Ary(11) = "×" Then
                            ' A "×" in element 11 unchecks the column 0 cell of the row.
                            GcSp.Cells(i行Index, 0).Value = False
                        End If

                        'チェックする項目 元請工事価格     11列目　
                        Dim i最大列index As Integer = Ary.Length
                        If Ary.Length > 0 AndAlso Not Ary(0) Is Nothing Then
                            Dim d計上価格 As Decimal
                            If Decimal.TryParse(Ary(0), d計上価格) Then
                                Dim dec工事価格row明細 As Decimal

                                ' Column 11 holds the contractor price; text that cannot be parsed
                                ' counts as 0, so any nonzero price then marks a difference.
                                If Not Decimal.TryParse(GcSp.Cells(i行Index, 11).Text, dec工事価格row明細) Then
                                    dec工事価格row明細 = 0
                                End If
                                ' When the prices match, red is removed only if the cell is
                                ' currently solid red. A difference records the new price under
                                ' the row index and paints the cell red.
                                If dec工事価格row明細 = d計上価格 Then
                                    'マーク文字解除
                                    If TypeOf GcSp.Cells(i行Index, 11).Foreground Is SolidColorBrush AndAlso DirectCast(GcSp.Cells(i行Index, 11).Foreground, SolidColorBrush).Color = Colors.Red Then
                                        GcSp.Cells(i行Index, 11).Foreground = Nothing
                                    End If
                                Else
                                    'マーク文字
                                    dic工事価格.Add(i行Index, d計上価格)
                                    GcSp.Cells(i行Index, 11).Foreground = New SolidColorBrush(Colors.Red)
                                End If
                            End If
                        End If
                    End If


                ElseIf row.明細種別 = "経費明細" Then '経費行
                    '何もしない
                Else
                    ' A non-expense row with no amount entry sets the offset to -1 rather than
                    ' counting down, and its name column turns red.
                    i行位置調整Offset = -1
                    GcSp.Cells(i行Index, row.列Index + 1).Foreground = New SolidColorBrush(Colors.Red)
                End If
            End If
        Next

        If dic工事価格.Count > 0 Then
            ' Price differences subtract 2, so the result is -1 for missing amounts only, -2 for
            ' differences only, and -3 for both.
            i行位置調整Offset -= 2
        End If
        広島内訳設計書Data.内訳書金額変更有明細行番号 = dic工事価格

        If i行位置調整Offset < 0 Then
            '明細数量エラーがあった場合
            Disp_Preview_Hiroshima_内訳書データSet_Fukuyama = i行位置調整Offset
        Else
            Disp_Preview_Hiroshima_内訳書データSet_Fukuyama = 1        '正常終了
        End If
    End Function

End Class
