' Fills one detail row of a GcSpreadGrid preview for a Hiroshima itemized design document and
' records that row for later rows to use. For each of name, spec, unit, quantity and amount it
' builds a TemplateKomokuProperty, passes it to G2_SS_GetAtai for the value, and writes the result
' to the row's cells. Column positions depend on the hierarchy level read from strdicrec_value and
' on the form type and flags in 広島内訳設計書Data. It then stores a Row_Sekisan_meisai in the shared
' ByRef dictionaries, keyed by intIDNo, grid row, parent ID and expense key, so that later rows
' can find their parent and lock it. Returns False if an exception reaches the outer handler.
Imports H2Classes.Model
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common

Partial Public Class H2_Insatu_ViewModelHyoji
    Implements IDisposable, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' strdicrec_value is a parameter string read with PrmGet; int親ID is passed ByVal and is always
    ''' replaced by the parent ID parsed from that string, so the value passed in is never used.
    ''' </summary>
    Private Function G2_GetAtaiData_Hiroshima_Sub(ByVal GcSp As GcSpreadGrid, ByVal recTemplateProperty As TemplateProperty, ByVal lstTemplateKomokuProperty As List(Of TemplateKomokuProperty), ByVal recU000_U040_Kijyun As Row_U000_U040, ByVal recU000_U040_Taisyo As Row_U000_U040, ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040), ByVal lstU000_U040_Taisyo As List(Of Row_U000_U040), ByRef lstHyomatuProperty As List(Of HyomatuProperty), ByVal intSSRow As Integer, ByRef intIDNo As Integer, ByVal int親ID As Integer, ByRef dicSekkeisyoRowData As Dictionary(Of Integer, Row_Sekisan_meisai), ByRef dicSekkeisyoID As Dictionary(Of String, Integer), ByRef dicSekkeisyoKaisiID As Dictionary(Of Integer, List(Of Integer)), ByRef dicSekkeisyoKeihi As Dictionary(Of String, Integer), ByRef dicSekkeisyoSSID As Dictionary(Of Integer, Integer), ByVal strdicrec_value As String, ByRef 広島内訳設計書Data As H2_HiroshimaUtiwake) As Boolean
        Dim intLevel As Integer
        Dim srValue As Boolean
        Dim skstr As New SkClasses.Common.SkStringMath.SkStringData
        Dim dictmp As New Dictionary
        Dim reckomoku As TemplateKomokuProperty
        Dim i_上標準の列探し As Integer
        Dim b条件なし As Boolean = False
        Dim dt As New DataTable
        Dim int合算項目 As Integer = 30
        Try
            ' A missing or non-numeric level leaves intLevel at 0, so such a row is placed in the
            ' first name column.
            Integer.TryParse(skstr.PrmGet(strdicrec_value, "階層の深さ"), intLevel)
            ' b条件なし is set only for 業務委託土木 rows at level 0 whose 明細種別 starts with 直工ルート; later it
            ' hides their amount and cost cells with a transparent brush.
            If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.業務委託土木 Then
                If intLevel = 0 Then
                    If skstr.PrmGet(strdicrec_value, "明細種別").StartsWith("直工ルート") Then
                        b条件なし = True
                    End If
                End If
            End If
            '--エクセルシート番号	セクション	フィールド名	項目名	座標	テーブル名  タイトル	幅削除	枠種類	枠方向	明細行_改行選択	明細列 出力条件	項目計算式	置換キーワード	置換Excel値	型	枠
            Dim strValue As String = ""
            Dim strTableName As String = ""
            ''広島市経費区分の出力があれば、明細種別='経費積上'の時、行レベルを１低い場所出力とする。
            i_上標準の列探し = 0
            reckomoku = New TemplateKomokuProperty
            With reckomoku
                .エクセルシート番号 = 1
                .セクション = "明細"
                .フィールド名 = "明細名称"
                .項目名 = "名称"
                .座標 = "7:6"
                ' The one-level shift applies only when the level stays at most 6. For example,
                ' intLevel 3 gives condition レベル４, while intLevel 6 would reach 7, so the shift is
                ' reset to 0.
                If 広島内訳設計書Data.Is広島市経費区分出力 AndAlso skstr.PrmGet(strdicrec_value, "明細種別") = "経費積上" Then
                    i_上標準の列探し = 1
                    If intLevel + i_上標準の列探し > 6 Then
                        i_上標準の列探し = 0
                    End If
                Else
                    i_上標準の列探し = 0
                End If
                ' Levels above 5, after the shift, get an empty output condition.
                Select Case intLevel + i_上標準の列探し
                    Case 0
                        .出力条件 = "レベル０"
                    Case 1
                        .出力条件 = "レベル１"
                    Case 2
                        .出力条件 = "レベル２"
                    Case 3
                        .出力条件 = "レベル３"
                    Case 4
                        .出力条件 = "レベル４"
                    Case 5
                        .出力条件 = "レベル５"
                    Case Else
                        .出力条件 = ""
                End Select
                .経費項目名 = ""
                .置換情報 = ""
                .項目計算式 = "標準_明細名称_枠"
                .枠 = 1
                .型 = ""
            End With
            If G2_SS_GetAtai(recTemplateProperty, reckomoku, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt, strValue, strdicrec_value, 0) Then
                If strValue IsNot Nothing Then
                    ' Rows whose hierarchy count is from 10 to 19 and whose 予備2 holds no 名称_編集 are
                    ' shown as 本工事費 in place of the looked-up name.
                    If recU000_U040_Kijyun.U000_L002_設計書階層カウントNo >= 10 AndAlso recU000_U040_Kijyun.U000_L002_設計書階層カウントNo < 20 Then
                        If skstr.PrmGet(recU000_U040_Kijyun.U040_M900_M_予備2, "名称_編集") = "" Then  '予備2でソートしてるから、該当名称以降のもの（全部）のレベル
                            strValue = "本工事費"
                        End If
                    End If
                End If
            End If
            ''広島市経費区分の出力で明細種別='経費積上'の時、行レベルを１低い場所出力とするを設定元に戻す。
            If 広島内訳設計書Data.帳票種類 = 広島県内訳書種類.業務委託土木 Then
                If skstr.PrmGet(strdicrec_value, "明細種別") = "経費積上" Then
                    If intLevel > 1 Then
                        i_上標準の列探し = -1
                    End If
                End If
            End If
            Dim cellType As New TextCellType()
            ' The name starts at column level+shift+1 and spans up to column 8 when the 業務委託
            ' expense split is on, otherwise up to column 6. For example, level 2 with no shift
            ' starts at column 3, spans 4 and covers columns 3 to 6.
            GcSp.Cells(intSSRow, intLevel + i_上標準の列探し + 1).CellType = cellType
            GcSp.Cells(intSSRow, intLevel + i_上標準の列探し + 1).Text = strValue
            If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
                GcSp.Cells(intSSRow, intLevel + i_上標準の列探し + 1).ColumnSpan = 8 - (intLevel + i_上標準の列探し)
            Else
                GcSp.Cells(intSSRow, intLevel + i_上標準の列探し + 1).ColumnSpan = 6 - (intLevel + i_上標準の列探し)
            End If

            Dim i_明細数量列 As Integer
            Dim i_明細単位列 As Integer
            ' The three Fukuyama simplified disaster forms swap the unit and quantity columns
            ' depending on FukuyamaVersion. All other forms use 9 for unit and 10 for quantity.
            Select Case 広島内訳設計書Data.帳票種類
                Case 広島県内訳書種類.土木災害簡略版, 広島県内訳書種類.土木災害簡略版越戸ダムあり, 広島県内訳書種類.土木災害簡略版越戸ダムなし
                    If 広島内訳設計書Data.FukuyamaVersion < 20200706 Then
                        i_明細単位列 = 8
                        i_明細数量列 = 9
                    Else
                        i_明細単位列 = 9
                        i_明細数量列 = 8
                    End If
                Case Else
                    i_明細単位列 = 9
                    i_明細数量列 = 10
            End Select

            ' The spec column is fixed at 7. With the 業務委託 expense split on, the name span reaches
            ' column 8 and covers it, which is why the spec is not written in that case.
            Dim i_明細規格列 As Integer = 7

            '--エクセルシート番号	セクション	フィールド名	項目名	座標	テーブル名  タイトル	幅削除	枠種類	枠方向	明細行_改行選択	明細列 出力条件	項目計算式	置換キーワード	置換Excel値	型	枠
            Dim strValue_明細規格 As String = ""
            reckomoku = New TemplateKomokuProperty
            With reckomoku
                .エクセルシート番号 = 1
                .セクション = "明細"
                .フィールド名 = "明細規格"
                .項目名 = "規格"
                .座標 = "8:6"
                .出力条件 = "標準_明細規格_枠"
                .項目計算式 = "標準_明細規格_枠"
                .枠 = 1
                .経費項目名 = ""
                .置換情報 = ""
                .型 = ""
            End With
            ' The return value is not checked, so whatever string G2_SS_GetAtai leaves in
            ' strValue_明細規格 is used.
            If G2_SS_GetAtai(recTemplateProperty, reckomoku, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt, strValue_明細規格, strdicrec_value, 0) Then

            End If
            If 広島内訳設計書Data.Is広島県業務委託経費区分出力 Then
            Else
                GcSp.Cells(intSSRow, i_明細規格列).CellType = cellType
                GcSp.Cells(intSSRow, i_明細規格列).Text = strValue_明細規格
                GcSp.Cells(intSSRow, i_明細規格列).HorizontalAlignment = CellHorizontalAlignment.Left
            End If

            '--エクセルシート番号	セクション	フィールド名	項目名	座標	テーブル名  タイトル	幅削除	枠種類	枠方向	明細行_改行選択	明細列 出力条件	項目計算式	置換キーワード	置換Excel値	型	枠
            Dim strValue_明細単位 As String = ""
            reckomoku = New TemplateKomokuProperty
            With reckomoku
                .エクセルシート番号 = 1
                .セクション = "明細"
                .フィールド名 = "明細単位"
                .項目名 = "単位"
                .座標 = "10:6"
                .出力条件 = ""
                .項目計算式 = "標準_明細単位_枠"
                .枠 = 1
                .経費項目名 = ""
                .置換情報 = ""
                .型 = ""
            End With
            If G2_SS_GetAtai(recTemplateProperty, reckomoku, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt, strValue_明細単位, strdicrec_value, 0) Then

            End If

            ' The unit cell keeps its existing cell type; only its text and centering are set
            ' here.
            GcSp.Cells(intSSRow, i_明細単位列).Text = strValue_明細単位
            GcSp.Cells(intSSRow, i_明細単位列).HorizontalAlignment = CellHorizontalAlignment.Center
            '
            Dim strValue_明細数量 As String = ""
            reckomoku = New TemplateKomokuProperty
            With reckomoku
                .エクセルシート番号 = 1
                .セクション = "明細"
                .フィールド名 = "明細数量"
                .項目名 = "数量"
                .座標 = "11:6"
                .出力条件 = "標準_明細数量_枠1_枠2"
                .項目計算式 = "標準_明細数量_枠1_枠2"
                .枠 = 1
                .経費項目名 = ""
                .置換情報 = ""
                .型 = ""
            End With
            If G2_SS_GetAtai(recTemplateProperty, reckomoku, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt, strValue_明細数量, strdicrec_value, 0) Then

            End If
            ' The quantity is written as text exactly as returned, with no numeric parsing.
            GcSp.Cells(intSSRow, i_明細数量列).Text = strValue_明細数量

            '--エクセルシート番号	セクション	フィールド名	項目名	座標	テーブル名  タイトル	幅削除	枠種類	枠方向	明細行_改行選択	明細列 出力条件	項目計算式	置換キーワード	置換Excel値	型	枠
            Dim strValue_明細金額 As String = ""
            reckomoku = New TemplateKomokuProperty
            With reckomoku
                .エクセルシート番号 = 1
                .セクション = "明細"
                .フィールド名 = "明細金額"
                .項目名 = "金額"
                .座標 = "12:6"
                .出力条件 = "標準_明細金額_枠1_枠2"
                .項目計算式 = "標準_明細金額_枠1_枠2"
                .枠 = 1
                .経費項目名 = ""
                .置換情報 = ""
                .型 = ""
            End With
            If G2_SS_GetAtai(recTemplateProperty, reckomoku, lstHyomatuProperty, recU000_U040_Kijyun, recU000_U040_Taisyo, lstU000_U040_Kijyun, lstU000_U040_Taisyo, dt, strValue_明細金額, strdicrec_value, 0) Then

            End If
            Dim decValue As Decimal
            ' An amount that does not parse, for example an empty string, is stored as 0 so the
            ' cell always holds a Decimal.
            If Decimal.TryParse(strValue_明細金額, decValue) = False Then
                decValue = 0
            End If

            Dim br明細金額 As System.Windows.Media.Brush
            ' The transparent brush hides the value while the cell still holds it. Nothing is used
            ' for every other row.
            If b条件なし Then
                br明細金額 = System.Windows.Media.Brushes.Transparent
            Else
                br明細金額 = Nothing
            End If
            ' The amount always goes to column 11, whichever unit and quantity layout was chosen
            ' above.
            With GcSp.Cells(intSSRow, 11)
                .Value = decValue
                .Foreground = br明細金額
            End With
            '---建設物価---'
            For i_col As Integer = 14 To 24
                ' Columns 14 to 24 are reset to 0 and share the amount's brush, so condition-free
                ' rows hide them as well.
                With GcSp.Cells(intSSRow, i_col)
                    .Value = 0
                    .Foreground = br明細金額
                End With
            Next
            '-------------------広島県
            Dim rec As Row_Sekisan_meisai
            rec = New Row_Sekisan_meisai
            rec.ID = intIDNo

            ' -999 marks a row without a parent and skips all parent bookkeeping below.
            If Integer.TryParse(skstr.PrmGet(strdicrec_value, "親レコードID"), int親ID) = False Then
                int親ID = -999
            End If
            Dim int_カウントID As Integer
            If Integer.TryParse(skstr.PrmGet(strdicrec_value, "カウントID"), int_カウントID) = False Then
                int_カウントID = 0
            End If

            rec.親ID = int親ID
            rec.カウントID = int_カウントID

            rec.列Index = intLevel
            rec.名称 = strValue
            rec.RowIndex = intSSRow
            rec.明細種別 = skstr.PrmGet(strdicrec_value, "明細種別")
            rec.レベル1名称 = skstr.PrmGet(strdicrec_value, "レベル１名称")
            rec.設計番号 = skstr.PrmGet(strdicrec_value, "設計番号")
            ' A design number equal to 合算項目+1, that is "31", takes its level-1 name from 合算項目名称.
            If rec.設計番号 = (int合算項目 + 1).ToString Then
                rec.レベル1名称 = skstr.PrmGet(strdicrec_value, "合算項目名称")
            End If
            ' An empty design number defaults to 1, so the expense key below always has a number
            ' part.
            If rec.設計番号 = "" Then
                rec.設計番号 = 1
            End If
            If rec.明細種別 = "経費明細" Then
                ' For example, design number 2 and level-1 name X give the key "2設計番号_X". Only the
                ' first ID seen for a key is kept.
                Dim key As String = rec.設計番号 & "設計番号_" & rec.レベル1名称
                If dicSekkeisyoKeihi.ContainsKey(key) = False Then
                    dicSekkeisyoKeihi.Add(key, intIDNo)
                End If
            End If

            Try
                Dim 親ID As Integer = int親ID
                If 親ID <> -999 Then
                    ' Each parent collects the IDs of its children in order of processing. If the
                    ' list stored for a parent is Nothing, the child is not added.
                    If dicSekkeisyoKaisiID.ContainsKey(親ID) Then
                        If dicSekkeisyoKaisiID.Item(親ID) IsNot Nothing Then
                            dicSekkeisyoKaisiID.Item(親ID).Add(rec.ID)
                        End If
                    Else
                        Dim lstKaisiID As New List(Of Integer)
                        lstKaisiID.Add(rec.ID)
                        dicSekkeisyoKaisiID.Add(親ID, lstKaisiID)
                    End If
                    ' A non-expense child makes its parent's row read-only. This works only if the
                    ' parent was processed earlier and so is already in dicSekkeisyoRowData.
                    If rec.明細種別 <> "経費明細" Then
                        If dicSekkeisyoRowData.ContainsKey(親ID) Then
                            Dim rec親 As Row_Sekisan_meisai = dicSekkeisyoRowData(親ID)
                            If rec親 IsNot Nothing Then
                                Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec親)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors in the parent bookkeeping are shown in a message box, and processing of
                ' the row continues.
                System.Windows.MessageBox.Show(ex.ToString)
            End Try

            ' Add throws on a repeated intIDNo or grid row; the outer handler then returns False,
            ' and the cells already written stay filled.
            dicSekkeisyoRowData.Add(intIDNo, rec)
            dicSekkeisyoSSID.Add(intSSRow, intIDNo)

            ' Row formatting differs for the three Fukuyama simplified disaster forms, which also
            ' receive FukuyamaVersion; all other forms receive the 技術提案 column flag instead.
            Select Case 広島内訳設計書Data.帳票種類
                Case 広島県内訳書種類.土木災害簡略版, 広島県内訳書種類.土木災害簡略版越戸ダムあり, 広島県内訳書種類.土木災害簡略版越戸ダムなし
                    Disp_Preview_Hiroshima_Meisai_SSSet_Fukuyama(GcSp, intSSRow, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.FukuyamaVersion)
                Case Else
                    Disp_Preview_Hiroshima_Meisai_SSSet(GcSp, intSSRow, 広島内訳設計書Data.Is広島県業務委託経費区分出力, 広島内訳設計書Data.技術提案列Visible)
            End Select
            ' Expense detail rows that fail their form's input check are made read-only. Only
            ' 業務委託土木 and plain 土木災害簡略版 have their own checks; the 越戸ダム variants use the generic
            ' check.
            If rec.明細種別 = "経費明細" Then
                Select Case 広島内訳設計書Data.帳票種類
                    Case 広島県内訳書種類.業務委託土木
                        If Disp_Preview_Hiroshima_経費明細入力対象Check_業務委託土木(rec) = False Then
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec)
                        End If
                    Case 広島県内訳書種類.土木災害簡略版
                        If Disp_Preview_Hiroshima_経費明細入力対象Check_土木災害簡略版(rec) = False Then
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec)
                        End If
                    Case Else
                        If Disp_Preview_Hiroshima_経費明細入力対象Check(rec) = False Then
                            Disp_Preview_Hiroshima_Meisai_ReadOnlyRowSet(GcSp, rec)
                        End If
                End Select
            End If

            srValue = True
        Catch ex As Exception
            ' Any exception that escapes, including one from G2_SS_GetAtai or the grid, turns into
            ' False, with no rollback of cells or dictionary entries.
            srValue = False
        End Try
        Return srValue
    End Function


End Class
