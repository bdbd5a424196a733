' Totals expense amounts for each construction cost (工事費) of a Hiroshima 内訳書 held in a spread
' grid, and sets the grid's frozen header area. Every amount is read or written through Get経費金額
' and Set経費金額. They join a design number and an expense label into a key such as "3設計番号_工事価格",
' look that key up in 設計書経費Data to get a row ID, follow the ID into 設計書明細Data, and use the cell at
' that row's RowIndex in the given column. Hiroshima_Meisai_KeihiGassanCal sums design numbers 1
' to MAX_KOJIHI_COUNT and writes the grand totals into the rows of design number 31, handing 業務委託
' forms to their own routines. Hiroshima_Meisai_KeihiCal_業務委託土木 fills one design number's chain of
' cost, price, tax and fee labels, which the 業務委託土木 totalling routine reads back by those same
' labels.
Option Explicit On

Imports H2.Innsatu.H2_SekkeisyoPrintBase
Imports GrapeCity.Windows.SpreadGrid

Partial Public Class H2_HiroshimaUtiwake

#Region "Properties"

#End Region

#Region "見積書経費算出"

    ''' <summary>
    ''' 工事費ごとの経費を合算する
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiGassanCal(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        ' Forms of the two 業務委託 kinds use different labels and are totalled entirely by their own
        ' routines, so nothing below runs for them.
        If HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.業務委託土木 Then
            Hiroshima_Meisai_KeihiGassanCal_業務委託土木(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)
            Exit Sub
        End If

        If HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.業務委託建築営繕 Then
            Hiroshima_Meisai_KeihiGassanCal_業務委託建築営繕(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)
            Exit Sub
        End If

        ' The 合計 variables hold grand totals over all design numbers. The 区切 variables hold
        ' subtotals since the last design number flagged for output, and they are used only in
        ' mode 2.
        Dim dec合計工事価格 As Decimal = 0
        Dim dec合計消費税 As Decimal = 0
        Dim dec合計工事費計 As Decimal = 0
        Dim dec合計契約保証費 As Decimal = 0
        Dim dec区切契約保証費 As Decimal = 0
        Dim dec区切工事費計 As Decimal = 0
        Dim dec区切工事価格 As Decimal = 0
        Dim dec区切消費税 As Decimal = 0
        Dim i As Integer
        Dim dec工事価格 As Decimal = 0
        Dim dec消費税 As Decimal = 0
        Dim dec工事費計 As Decimal = 0
        Dim dec契約保証費 As Decimal = 0

        For i = 1 To MAX_KOJIHI_COUNT
            ' Get経費金額 leaves its output untouched when a label row is missing, so this reset makes
            ' an absent row count as 0 instead of carrying over the previous design number's
            ' amount.
            dec工事価格 = 0
            dec消費税 = 0
            dec工事費計 = 0
            dec契約保証費 = 0
            ' All three branches read price, tax, fee total and contract guarantee. They differ
            ' only in the labels used: 広島市 expense-section output uses 内契約保証補正額, and 電気通信 uses
            ' 請負工事費計 for the fee total.
            If HirosimaUtiwakeSekkeisyo.Is広島市経費区分出力 Then
                If Get経費金額(GcSp, ColIndex, i, "工事価格", HirosimaUtiwakeSekkeisyo, dec工事価格) Then
                    dec合計工事価格 += dec工事価格
                End If
                If Get経費金額(GcSp, ColIndex, i, "消費税相当額", HirosimaUtiwakeSekkeisyo, dec消費税) Then
                    dec合計消費税 += dec消費税
                End If
                If Get経費金額(GcSp, ColIndex, i, "工事費計", HirosimaUtiwakeSekkeisyo, dec工事費計) Then
                    ' A fee total row that exists but holds 0 is replaced by price plus tax. For
                    ' example, 工事価格 1,000,000 and 消費税 100,000 with a 0 cell add 1,100,000. If the
                    ' fee total row is absent, nothing is added.
                    If dec工事費計 = 0 AndAlso dec工事価格 + dec消費税 <> 0 Then
                        dec工事費計 = dec工事価格 + dec消費税
                    End If
                    dec合計工事費計 += dec工事費計
                End If
                If Get経費金額(GcSp, ColIndex, i, "内契約保証補正額", HirosimaUtiwakeSekkeisyo, dec契約保証費) Then
                    dec合計契約保証費 += dec契約保証費
                End If
            ElseIf HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.電気通信 Then
                If Get経費金額(GcSp, ColIndex, i, "工事価格", HirosimaUtiwakeSekkeisyo, dec工事価格) Then
                    dec合計工事価格 += dec工事価格
                End If
                If Get経費金額(GcSp, ColIndex, i, "消費税相当額", HirosimaUtiwakeSekkeisyo, dec消費税) Then
                    dec合計消費税 += dec消費税
                End If
                If Get経費金額(GcSp, ColIndex, i, "請負工事費計", HirosimaUtiwakeSekkeisyo, dec工事費計) Then
                    If dec工事費計 = 0 AndAlso dec工事価格 + dec消費税 <> 0 Then
                        dec工事費計 = dec工事価格 + dec消費税
                    End If
                    dec合計工事費計 += dec工事費計
                End If
                If Get経費金額(GcSp, ColIndex, i, "契約保証費", HirosimaUtiwakeSekkeisyo, dec契約保証費) Then
                    dec合計契約保証費 += dec契約保証費
                End If
            Else
                If Get経費金額(GcSp, ColIndex, i, "工事価格", HirosimaUtiwakeSekkeisyo, dec工事価格) Then
                    dec合計工事価格 += dec工事価格
                End If
                If Get経費金額(GcSp, ColIndex, i, "消費税相当額", HirosimaUtiwakeSekkeisyo, dec消費税) Then
                    dec合計消費税 += dec消費税
                End If
                If Get経費金額(GcSp, ColIndex, i, "工事費計", HirosimaUtiwakeSekkeisyo, dec工事費計) Then
                    If dec工事費計 = 0 AndAlso dec工事価格 + dec消費税 <> 0 Then
                        dec工事費計 = dec工事価格 + dec消費税
                    End If
                    dec合計工事費計 += dec工事費計
                End If
                If Get経費金額(GcSp, ColIndex, i, "契約保証費", HirosimaUtiwakeSekkeisyo, dec契約保証費) Then
                    dec合計契約保証費 += dec契約保証費
                End If
            End If

            ' In mode 2 the four amounts build up across design numbers until one flagged for
            ' output is reached. With flags on 2 and 5, design number 2 receives the sum of 1 and
            ' 2, and design number 5 receives the sum of 3 through 5.
            If _工事費計出力項目Mode = 2 Then
                dec区切工事費計 += dec工事費計
                dec区切契約保証費 += dec契約保証費
                dec区切工事価格 += dec工事価格
                dec区切消費税 += dec消費税

                ' The flag is read from _dic工事費別出力設定 under a key such as "工事費合計出力_2". Only the
                ' exact value "出力する" triggers a write, and a missing key counts as not flagged.
                If _dic工事費別出力設定.ContainsKey("工事費合計出力_" & i) AndAlso _dic工事費別出力設定("工事費合計出力_" & i) = "出力する" Then
                    Set経費金額(GcSp, ColIndex, i, "合算工事費計", dec区切工事費計, HirosimaUtiwakeSekkeisyo)
                    Set経費金額(GcSp, ColIndex, i, "合算契約保証費計", dec区切契約保証費, HirosimaUtiwakeSekkeisyo)
                    ' This checks the instance's own 帳票種類, not the argument's. Only 農林 also gets
                    ' price and tax subtotals.
                    If 帳票種類 = 広島県内訳書種類.農林 Then
                        Set経費金額(GcSp, ColIndex, i, "合算工事価格", dec区切工事価格, HirosimaUtiwakeSekkeisyo)
                        Set経費金額(GcSp, ColIndex, i, "合算消費税", dec区切消費税, HirosimaUtiwakeSekkeisyo)
                    End If
                    ' Clearing the subtotals here makes the next flagged design number receive
                    ' only the amounts that came after this one.
                    dec区切工事費計 = 0
                    dec区切契約保証費 = 0
                    dec区切工事価格 = 0
                    dec区切消費税 = 0
                End If
            End If
        Next

        ' Grand totals are stored under the fixed design number 31, which is above the loop's
        ' range.
        i = 31
        If HirosimaUtiwakeSekkeisyo.Is広島市経費区分出力 Then
            Set経費金額(GcSp, ColIndex, i, "合算工事価格", dec合計工事価格, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算消費税", dec合計消費税, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算工事合計", dec合計工事費計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算契約保証費", dec合計契約保証費, HirosimaUtiwakeSekkeisyo)
        Else
            Set経費金額(GcSp, ColIndex, i, "合算工事価格", dec合計工事価格, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算消費税", dec合計消費税, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算工事合計", dec合計工事費計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, i, "合算契約保証費", dec合計契約保証費, HirosimaUtiwakeSekkeisyo)
        End If
    End Sub

    ''' <summary>
    ''' 経費の金額を取得する
    ''' </summary>
    Public Function Get経費金額(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer, 設計番号 As String, str経費名称 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake, ByRef decValue As Decimal) As Boolean
        Dim dic経費Data As Dictionary(Of String, Integer) = HirosimaUtiwakeSekkeisyo.設計書経費Data
        Dim dic設計書明細 As Dictionary(Of Integer, Row_Sekisan_meisai) = HirosimaUtiwakeSekkeisyo.設計書明細Data
        ' The key is the design number, then "設計番号_", then the label, so design number 3 and label
        ' 工事価格 give "3設計番号_工事価格".
        Dim strKey As String = 設計番号 & "設計番号_" & str経費名称

        ' Each False return leaves decValue exactly as the caller passed it. The fallback chains
        ' elsewhere in this file rely on that.
        If dic経費Data Is Nothing Then
            Return False
        End If

        If dic経費Data.ContainsKey(strKey) = False Then
            Return False
        End If

        If dic設計書明細.ContainsKey(dic経費Data(strKey)) = False Then
            Return False
        End If

        Dim R As Row_Sekisan_meisai = dic設計書明細(dic経費Data(strKey))
        ' CDec turns an empty cell into 0, but a non-numeric cell value makes it throw.
        decValue = CDec(GcSp.Cells(R.RowIndex, ColIndex).Value)
        Return True
    End Function

    ''' <summary>
    ''' 経費の金額を設定する
    ''' </summary>
    Public Sub Set経費金額(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer, 設計番号 As String, str経費名称 As String, decValue As Decimal, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        Dim dic経費Data As Dictionary(Of String, Integer) = HirosimaUtiwakeSekkeisyo.設計書経費Data
        Dim dic設計書明細 As Dictionary(Of Integer, Row_Sekisan_meisai) = HirosimaUtiwakeSekkeisyo.設計書明細Data
        Dim strKey As String = 設計番号 & "設計番号_" & str経費名称

        ' When the label, its row ID or the detail row is missing, the write is skipped silently.
        ' Writing the same value under several synonym labels therefore fills only the rows the
        ' form actually has.
        If dic経費Data IsNot Nothing AndAlso dic経費Data.ContainsKey(strKey) AndAlso dic設計書明細.ContainsKey(dic経費Data(strKey)) Then
            Dim R As Row_Sekisan_meisai = dic設計書明細(dic経費Data(strKey))
            GcSp.Cells(R.RowIndex, ColIndex).Value = decValue
        End If
    End Sub

#Region "業務委託土木"

    ''' <summary>
    ''' 経費を計算する(Cal)
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiCal_業務委託土木(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer, 階層ID As Integer, 設計番号 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake, dec経費積上げ As Decimal)
        ' Roles: dec1 is direct cost, dec5 indirect or expense build-up, dec2 their sum, dec3
        ' overhead, dec4 dec2 plus dec3, dec7 general survey items, dec0 general administration,
        ' dec6 business price, and dec8 tax.
        Dim dec0 As Decimal = 0
        Dim dec1 As Decimal = 0
        Dim dec2 As Decimal = 0
        Dim dec3 As Decimal = 0
        Dim dec4 As Decimal = 0
        Dim dec5 As Decimal = 0
        Dim dec6 As Decimal = 0
        Dim dec7 As Decimal = 0
        Dim dec8 As Decimal = 0

        Dim is経費積上げ As Boolean = False
        Dim dic経費行Data As Dictionary(Of Integer, Integer) = Me.設計書明細SS行Data
        Dim dic設計書明細 As Dictionary(Of Integer, Row_Sekisan_meisai) = Me.設計書明細Data
        Try
            ' The first list names common expenses that feed dec5. The second names general survey
            ' items that feed dec7 and are added after overhead instead.
            Dim list共通費の名称() As String = {"電子成果品作成費", "旅費交通費", "電子計算機使用料及び器具損料", "安全費", "機械経費", "運搬費", "準備費", "仮設費", "施工管理費", "電子計算機使用料及器具損料", "材料費等", "施工管理費(率分)", "営繕費", "借地料", "安全費(積上)", "安全費(率分)"}
            Dim list一般調査費の名称() As String = {"その他設計費", "その他測量費", "その他地質調査費", "その他解析等調査費", "その他用地調査費"}
            Dim df5 As Decimal
            Dim lis = Me.設計書子明細IDs(階層ID)
            ' Only direct child rows of 階層ID that are marked 経費積上 are summed. Rows listed in
            ' 設計書子明細IDs but absent from 設計書明細Data are skipped.
            For Each intID In lis
                If dic設計書明細.ContainsKey(intID) Then
                    Dim R = dic設計書明細(intID)
                    If R Is Nothing = False Then
                        If R.明細種別 = "経費積上" Then
                            If list一般調査費の名称.Contains(R.レベル1名称) Then
                                ' Build-up rows named as general survey items go to dec7 and do
                                ' not set the build-up flag.
                                dec7 += GcSp.Cells(R.RowIndex, ColIndex).Value
                            Else
                                dec5 += GcSp.Cells(R.RowIndex, ColIndex).Value
                                is経費積上げ = True
                            End If
                        End If
                    End If
                End If
            Next


            ' For each common expense, a "(率計算)" row takes priority over the plain row. If neither
            ' exists, df5 stays 0 and adds nothing, and finding either one marks the expenses as
            ' built up.
            For Each 文字列 As String In list共通費の名称
                df5 = 0
                If Get経費金額(GcSp, ColIndex, 設計番号, 文字列 & "(率計算)", HirosimaUtiwakeSekkeisyo, df5) Then
                    is経費積上げ = True
                ElseIf Get経費金額(GcSp, ColIndex, 設計番号, 文字列, HirosimaUtiwakeSekkeisyo, df5) Then
                    is経費積上げ = True
                Else
                    dec経費積上げ = 0
                End If

                dec5 += df5
            Next

            ' When expenses were built up, their sum is written to all three synonym rows.
            ' Otherwise dec5 is still 0 and is loaded from whichever of those rows exists. Because
            ' a failed read leaves dec5 unchanged, the last existing row in this order wins.
            If is経費積上げ = True Then
                Set経費金額(GcSp, ColIndex, 設計番号, "間接作業費", dec5, HirosimaUtiwakeSekkeisyo)
                Set経費金額(GcSp, ColIndex, 設計番号, "直接経費", dec5, HirosimaUtiwakeSekkeisyo)
                Set経費金額(GcSp, ColIndex, 設計番号, "間接調査費", dec5, HirosimaUtiwakeSekkeisyo)

            Else
                Get経費金額(GcSp, ColIndex, 設計番号, "間接作業費", HirosimaUtiwakeSekkeisyo, dec5)
                Get経費金額(GcSp, ColIndex, 設計番号, "直接経費", HirosimaUtiwakeSekkeisyo, dec5)
                Get経費金額(GcSp, ColIndex, 設計番号, "間接調査費", HirosimaUtiwakeSekkeisyo, dec5)
            End If

            ' Direct cost comes from the first label in this order that has a row. If none has a
            ' row, dec1 stays 0.
            If Get経費金額(GcSp, ColIndex, 設計番号, "直接作業費", HirosimaUtiwakeSekkeisyo, dec1) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "直接人件費", HirosimaUtiwakeSekkeisyo, dec1) = False Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "人件費", HirosimaUtiwakeSekkeisyo, dec1) = False Then
                        If Get経費金額(GcSp, ColIndex, 設計番号, "直接調査費", HirosimaUtiwakeSekkeisyo, dec1) = False Then
                            Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, dec1)
                        End If
                    End If
                End If
            End If

            ' dec2 is written under three synonyms, so whichever of these label rows the form has
            ' receives it.
            dec2 = dec1 + dec5

            Set経費金額(GcSp, ColIndex, 設計番号, "直接測量費", dec2, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "直接原価", dec2, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "純調査費", dec2, HirosimaUtiwakeSekkeisyo)

            ' Overhead comes from 諸経費, or from その他原価 when 諸経費 has no row.
            If Get経費金額(GcSp, ColIndex, 設計番号, "諸経費", HirosimaUtiwakeSekkeisyo, dec3) = False Then
                Get経費金額(GcSp, ColIndex, 設計番号, "その他原価", HirosimaUtiwakeSekkeisyo, dec3)
            End If

            dec4 = dec2 + dec3

            ' General administration is taken from the first existing label among five variants.
            ' Both half-width and full-width bracket spellings are tried.
            If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費", HirosimaUtiwakeSekkeisyo, dec0) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, dec0) = False Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, dec0) = False Then
                        If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, dec0) = False Then
                            Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, dec0)
                        End If
                    End If
                End If
            End If

            ' General survey amounts add to the build-up rows already collected into dec7.
            For Each 文字列 As String In list一般調査費の名称
                df5 = 0
                If Get経費金額(GcSp, ColIndex, 設計番号, 文字列, HirosimaUtiwakeSekkeisyo, df5) = False Then
                    df5 = 0
                End If
                dec7 += df5

            Next

            ' Example: dec4 800,000, dec7 50,000 and dec0 150,000 give a business price of
            ' 1,000,000, written to four synonym labels.
            dec6 = dec4 + dec7 + dec0
            Set経費金額(GcSp, ColIndex, 設計番号, "業務価格", dec6, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "測量業務価格", dec6, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "一般調査業務価格", dec6, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "解析等調査業務価格", dec6, HirosimaUtiwakeSekkeisyo)


            ' The tax is not rounded here. With 消費税率 0.1 and dec6 1,000,000, dec8 is 100,000.
            dec8 = 消費税率 * dec6
            Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "消費税及び地方消費税相当額", dec8, HirosimaUtiwakeSekkeisyo)

            ' Price plus tax, for example 1,100,000, goes to six synonym fee-total labels, and
            ' only the rows that exist receive it.
            Set経費金額(GcSp, ColIndex, 設計番号, "測量業務費", dec6 + dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "業務委託料", dec6 + dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "地質調査業務費", dec6 + dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "解析等調査委託費", dec6 + dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "業務費", dec6 + dec8, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "業務費計", dec6 + dec8, HirosimaUtiwakeSekkeisyo)

        Catch ex As Exception
            ' A bare Throw rethrows with the original stack trace, so callers see the failure
            ' unchanged.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Totals design numbers 1 to MAX_KOJIHI_COUNT for 業務委託土木 forms, using the label synonyms that
    ''' the per-design-number routine writes.
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiGassanCal_業務委託土木(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        Dim dec合計業務価格 As Decimal = 0
        Dim dec合計消費税 As Decimal = 0
        Dim dec合計業務費計 As Decimal = 0
        Try

            For i = 1 To H2_HiroshimaUtiwake.MAX_KOJIHI_COUNT
                Dim dec業務価格 As Decimal = 0
                Dim dec消費税 As Decimal = 0
                Dim dec業務費計 As Decimal = 0

                ' Each design number contributes at most one price: the first of four synonym
                ' labels that has a row.
                If Get経費金額(GcSp, ColIndex, i, "業務価格", HirosimaUtiwakeSekkeisyo, dec業務価格) Then
                    dec合計業務価格 += dec業務価格
                ElseIf Get経費金額(GcSp, ColIndex, i, "測量業務価格", HirosimaUtiwakeSekkeisyo, dec業務価格) Then
                    dec合計業務価格 += dec業務価格
                ElseIf Get経費金額(GcSp, ColIndex, i, "一般調査業務価格", HirosimaUtiwakeSekkeisyo, dec業務価格) Then
                    dec合計業務価格 += dec業務価格
                ElseIf Get経費金額(GcSp, ColIndex, i, "解析等調査業務価格", HirosimaUtiwakeSekkeisyo, dec業務価格) Then
                    dec合計業務価格 += dec業務価格
                End If

                If Get経費金額(GcSp, ColIndex, i, "消費税相当額", HirosimaUtiwakeSekkeisyo, dec消費税) Then
                    dec合計消費税 += dec消費税
                ElseIf Get経費金額(GcSp, ColIndex, i, "消費税及び地方消費税相当額", HirosimaUtiwakeSekkeisyo, dec消費税) Then
                    dec合計消費税 += dec消費税
                End If

                ' The fee total is taken from the first of six synonym labels. A 0 there is
                ' replaced by price plus tax when that sum is nonzero, as in the construction
                ' total.
                If Get経費金額(GcSp, ColIndex, i, "業務費", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                ElseIf Get経費金額(GcSp, ColIndex, i, "業務委託料", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                ElseIf Get経費金額(GcSp, ColIndex, i, "測量業務費", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                ElseIf Get経費金額(GcSp, ColIndex, i, "地質調査業務費", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                ElseIf Get経費金額(GcSp, ColIndex, i, "解析等調査委託費", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                ElseIf Get経費金額(GcSp, ColIndex, i, "業務費計", HirosimaUtiwakeSekkeisyo, dec業務費計) Then
                    If dec業務費計 = 0 AndAlso dec業務価格 + dec消費税 <> 0 Then
                        dec業務費計 = dec業務価格 + dec消費税
                    End If
                    dec合計業務費計 += dec業務費計
                End If

            Next

            ' Only price, tax and fee total are written to design number 31. This form has no
            ' contract guarantee total.
            Set経費金額(GcSp, ColIndex, 31, "合算工事価格", dec合計業務価格, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 31, "合算消費税", dec合計消費税, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 31, "合算工事合計", dec合計業務費計, HirosimaUtiwakeSekkeisyo)

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region


#End Region

#Region "印刷ページ作成(作図)"

    ''' <summary>
    ''' Freezes 15 columns and 14 header rows plus the detail start offset when locking, and
    ''' unfreezes everything when unlocking. Nothing counts as a lock request.
    ''' </summary>
    Private Sub Set内訳書_HeaderLock_Fukuyama(ByRef GcSp As GcSpreadGrid, blnLocked As Boolean?)
        If blnLocked Is Nothing OrElse (blnLocked.HasValue AndAlso blnLocked.Value) Then
            ' The row count is set only when the grid goes from unfrozen to frozen. An already
            ' frozen grid keeps its row count even if the offset has since changed.
            If GcSp.FrozenColumnCount = 0 Then
                GcSp.FrozenColumnCount = 15
                GcSp.FrozenRowCount = 14 + Get内訳明細開始RowOffset()
            End If
        Else
            If GcSp.FrozenColumnCount <> 0 Then
                GcSp.FrozenColumnCount = 0
                GcSp.FrozenRowCount = 0
            End If
        End If
    End Sub

    Public Sub Set内訳書_HeaderLock(ByRef GcSp As GcSpreadGrid, blnLocked As Boolean?)
        ' 福山, 福山_営繕 and 運転単価契約 forms have two more header rows, so they use the 14-row variant.
        Select Case Me.帳票種類
            Case 広島県内訳書種類.福山, 広島県内訳書種類.福山_営繕, 広島県内訳書種類.運転単価契約
                Set内訳書_HeaderLock_Fukuyama(GcSp, blnLocked)
                Exit Sub
            Case Else

        End Select


        ' Nothing counts as a lock request, so only an explicit False unfreezes.
        If blnLocked Is Nothing OrElse (blnLocked.HasValue AndAlso blnLocked.Value) Then
            If GcSp.FrozenColumnCount = 0 Then
                GcSp.FrozenColumnCount = 15
                GcSp.FrozenRowCount = 12 + Get内訳明細開始RowOffset()
            Else
                ' When the grid is already frozen, the row count is brought back to 12 plus the
                ' current offset if it differs, so a changed offset takes effect.
                If GcSp.FrozenRowCount <> 12 + Get内訳明細開始RowOffset() Then
                    GcSp.FrozenRowCount = 12 + Get内訳明細開始RowOffset()
                Else
                    Exit Sub
                End If
            End If
        Else
            ' Unlocking clears both frozen columns and frozen rows, and only if columns are
            ' currently frozen.
            If GcSp.FrozenColumnCount <> 0 Then
                GcSp.FrozenColumnCount = 0
                GcSp.FrozenRowCount = 0
            Else
                Exit Sub
            End If
        End If

    End Sub

#End Region


End Class
