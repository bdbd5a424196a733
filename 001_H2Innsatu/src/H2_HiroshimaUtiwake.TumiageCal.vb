' Rolls up the amounts in one column of a GcSpreadGrid breakdown sheet and recomputes the
' cost-summary rows that depend on them. Hiroshima_Meisai_TumiageCal writes the sum of a detail
' row's children into that row and climbs the parent chain by recursion. At the top row it writes
' the total into the direct-cost row of its design number, then calls the expense calculation and
' the combined calculation. The expense methods read named summary rows through Get経費金額, add them
' in a fixed order, and write subtotals, tax and totals back through Set経費金額. Every step shares
' the sheet, the row dictionaries on the H2_HiroshimaUtiwake instance, and the 消費税率 rate.
Imports GrapeCity.Windows.SpreadGrid
Imports H2Classes.Model
Imports System.Text

Partial Public Class H2_HiroshimaUtiwake
#Region "定数"
#End Region
#Region "広島県内訳書用計算処理"
    '******************
    '広島県向け経費計算
    '広島県の経費積上内訳書
    '電気通信工事
    '20200115
    '機械、電気、弾薬、通信、施設、土木

    Public Sub Hiroshima_Meisai_KeihiCal_土木電気通信(ByRef GcSp As GcSpreadGrid, ColIndex As Integer, 階層ID As Integer, 設計番号 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake, dec経費積上げ As Decimal, bln積上げ As Boolean)
        ' Holds the common temporary cost total: the rate-based amount plus any build-up amount.
        ' Every later subtotal adds it.
        Dim run計 As Decimal = 0
        ' decCal collects the three factory-fabrication cost parts on the steel-bridge path and
        ' stays 0 on every other path.
        Dim decCal As Decimal = 0
        Dim decCalC As Decimal = 0
        Dim decCalE As Decimal = 0
        Dim decKannsetu As Decimal = 0
        Dim decGenba As Decimal = 0

        Dim dec一般仮設費 As Decimal = 0
        Dim dec工場管理費 As Decimal = 0
        Dim dec機械間接費 As Decimal = 0
        Dim dec技術者間接費計 As Decimal = 0

        Dim bln設計番号 As Boolean = False
        Dim dec直接工事費工場除く As Decimal = 0
        Dim dec機器単体費 As Decimal = 0

        Dim dec機器管理費製作 As Decimal = 0
        Dim dec機器管理費複合 As Decimal = 0
        Dim dec機器管理費製作のみ As Decimal = 0
        Dim dec機器管理費支給品 As Decimal = 0
        Dim dec機器管理費合計 As Decimal = 0
        Dim dec機器間接費 As Decimal = 0
        Dim dec一般管理費率分 As Decimal = 0
        Dim bln一般管理費 As Boolean
        Dim dec一般管理費 As Decimal = 0

        ' Ends up as the general management total: the rate share plus the contract guarantee
        ' cost.
        Dim run間接調査費計 As Decimal = 0

        ' Any exception ends the calculation, and rows already written by Set経費金額 keep their new
        ' values.
        Try
            '一般仮設費
            '経費積上げに計上する
            If Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率額", HirosimaUtiwakeSekkeisyo, dec一般仮設費) = False Then
                Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率分", HirosimaUtiwakeSekkeisyo, dec一般仮設費)
            End If
            ' When bln積上げ is set, the caller's build-up amount is added and also stored in the
            ' build-up total row. Otherwise the stored build-up row is read back and added, so an
            ' earlier build-up survives a plain recalculation. Example: rate amount 1,000 plus
            ' build-up 200 gives 1,200.
            If bln積上げ = True Then
                run計 = dec経費積上げ + dec一般仮設費
                Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費積上合計", dec経費積上げ, HirosimaUtiwakeSekkeisyo)
            Else
                run計 = dec一般仮設費
                If Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費積上合計", HirosimaUtiwakeSekkeisyo, dec経費積上げ) = True Then
                    run計 = dec経費積上げ + dec一般仮設費
                End If
            End If
            ' The same common temporary total is written under three row names.
            Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費計", run計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費合計", run計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費", run計, HirosimaUtiwakeSekkeisyo)


            '直接工事費
            If Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, decGenba) = False Then
                Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費計", HirosimaUtiwakeSekkeisyo, decGenba)
            End If
            ' A numeric design number reads the instance's indexed member at the zero-based
            ' position, so "3" reads index 2. A non-numeric design number always takes the
            ' non-factory path.
            If Integer.TryParse(設計番号, 0) = True Then
                bln設計番号 = HirosimaUtiwakeSekkeisyo(Integer.Parse(設計番号) - 1)
            Else
                bln設計番号 = False
            End If


            If bln設計番号 = True Then
                ' Factory cost is the direct steel-bridge cost plus indirect labour plus factory
                ' management, and a missing part counts as 0. Example: 5,000 + 800 + 400 writes
                ' 1,200 as indirect and 6,200 as factory cost, and decCal becomes 6,200.
                If Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, decCalC) = True Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "間接労務費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, decCalE) = False Then
                        decCalE = 0
                    End If
                    If Get経費金額(GcSp, ColIndex, 設計番号, "工場管理費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, dec工場管理費) = False Then
                        dec工場管理費 = 0
                    End If
                    Set経費金額(GcSp, ColIndex, 設計番号, "間接工事費（鋼橋製作工）", decCalE + dec工場管理費, HirosimaUtiwakeSekkeisyo)
                    '工場製作費
                    Set経費金額(GcSp, ColIndex, 設計番号, "工場製作原価（鋼橋製作工）", decCalC + decCalE + dec工場管理費, HirosimaUtiwakeSekkeisyo)
                    '工場製作原価3つを集める
                    decCal = decCalC + decCalE + dec工場管理費
                End If
                ' On-site direct cost without factory work; a missing row gives 0, which then also
                ' zeroes decGenba at the sums below.
                If Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費（工場製作を除く）", HirosimaUtiwakeSekkeisyo, dec直接工事費工場除く) = False Then
                    dec直接工事費工場除く = 0
                End If
            End If


            ' 現場管理費
            Get経費金額(GcSp, ColIndex, 設計番号, "現場管理費", HirosimaUtiwakeSekkeisyo, decKannsetu)


            '技術経費
            '一般経費
            Get経費金額(GcSp, ColIndex, 設計番号, "技術者間接費", HirosimaUtiwakeSekkeisyo, dec機械間接費)
            ' The variable dec機械間接費 carries the technician indirect cost read just above, and it
            ' is copied into the technician total row.
            dec技術者間接費計 = dec機械間接費
            Set経費金額(GcSp, ColIndex, 設計番号, "技術者間接費計", dec技術者間接費計, HirosimaUtiwakeSekkeisyo)

            '機器管理費
            Get経費金額(GcSp, ColIndex, 設計番号, "機器管理費（製作及び据付調整を行う場合）", HirosimaUtiwakeSekkeisyo, dec機器管理費製作)
            Get経費金額(GcSp, ColIndex, 設計番号, "機器管理費（複合した場合）", HirosimaUtiwakeSekkeisyo, dec機器管理費複合)
            Get経費金額(GcSp, ColIndex, 設計番号, "機器管理費（製作のみを行う場合）", HirosimaUtiwakeSekkeisyo, dec機器管理費製作のみ)
            Get経費金額(GcSp, ColIndex, 設計番号, "機器管理費（支給する場合）", HirosimaUtiwakeSekkeisyo, dec機器管理費支給品)
            ' The four equipment management categories are summed. Adding the technician indirect
            ' total gives the equipment indirect cost, which only the non-factory sums use.
            dec機器管理費合計 = dec機器管理費製作 + dec機器管理費支給品 + dec機器管理費製作のみ + dec機器管理費複合
            dec機器間接費 = dec機器管理費合計 + dec技術者間接費計
            Set経費金額(GcSp, ColIndex, 設計番号, "機器管理費計", dec機器管理費合計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "機器間接費", dec機器間接費, HirosimaUtiwakeSekkeisyo)

            ' The general management rate share is looked up under three row names in turn,
            ' stopping at the first that reports True.
            bln一般管理費 = Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率分額", HirosimaUtiwakeSekkeisyo, dec一般管理費率分)
            If bln一般管理費 = False Then
                bln一般管理費 = Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率分", HirosimaUtiwakeSekkeisyo, dec一般管理費率分)
            End If
            If bln一般管理費 = False Then
                bln一般管理費 = Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率額", HirosimaUtiwakeSekkeisyo, dec一般管理費率分)
            End If


            ' Despite its name, dec一般管理費 holds the contract guarantee cost from here on and is
            ' written back to the guarantee rows at the end.
            Get経費金額(GcSp, ColIndex, 設計番号, "契約保証費", HirosimaUtiwakeSekkeisyo, dec一般管理費)

            If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費計", HirosimaUtiwakeSekkeisyo, run間接調査費計) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, run間接調査費計) = False Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, run間接調査費計) = False Then
                        If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, run間接調査費計) = False Then
                            Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, run間接調査費計)
                        End If
                    End If
                End If
            End If

            ' General management total = rate share + guarantee. Example: 700 + 30 = 730.
            run間接調査費計 = dec一般管理費率分 + dec一般管理費
            Set経費金額(GcSp, ColIndex, 設計番号, "一般管理費計", run間接調査費計, HirosimaUtiwakeSekkeisyo)

            '機器単体費
            Get経費金額(GcSp, ColIndex, 設計番号, "機器単体費", HirosimaUtiwakeSekkeisyo, dec機器単体費)
            ' Consumption tax is the rate times the price plus the equipment unit cost, on both
            ' paths.
            Dim decShouhiZei As Decimal
            ' Steel-bridge path, traced: excluding-factory 10,000, temporary 1,200, site
            ' management 2,000, factory 6,200, general 730, equipment unit 0. This gives net
            ' 11,200, erection cost 13,200, construction cost 19,400 and price 20,130. Tax is the
            ' rate × 20,130, and the three grand-total rows receive the price plus tax.
            If bln設計番号 = True Then
                decGenba = dec直接工事費工場除く
                '純工事費
                Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", decGenba + run計, HirosimaUtiwakeSekkeisyo)
                '架設工事原価
                Set経費金額(GcSp, ColIndex, 設計番号, "架設工事原価", decGenba + run計 + decKannsetu, HirosimaUtiwakeSekkeisyo)
                '工事原価
                Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", decGenba + run計 + decKannsetu + decCal, HirosimaUtiwakeSekkeisyo)
                '工事価格
                Set経費金額(GcSp, ColIndex, 設計番号, "工事価格", decGenba + run計 + decKannsetu + run間接調査費計 + decCal, HirosimaUtiwakeSekkeisyo)
                ' The price is written under both "工事価格" and "工事価格計".
                Set経費金額(GcSp, ColIndex, 設計番号, "工事価格計", decGenba + run計 + decKannsetu + run間接調査費計 + decCal, HirosimaUtiwakeSekkeisyo)

                decShouhiZei = 消費税率 * (decGenba + run計 + decKannsetu + run間接調査費計 + decCal + dec機器単体費)
                Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", decShouhiZei, HirosimaUtiwakeSekkeisyo)
                '工事合計
                Set経費金額(GcSp, ColIndex, 設計番号, "工事合計", decGenba + run計 + decKannsetu + run間接調査費計 + decCal + dec機器単体費 + decShouhiZei, HirosimaUtiwakeSekkeisyo)
                ' The grand total is written under three row names.
                Set経費金額(GcSp, ColIndex, 設計番号, "工事費計", decGenba + run計 + decKannsetu + run間接調査費計 + decCal + dec機器単体費 + decShouhiZei, HirosimaUtiwakeSekkeisyo)
                Set経費金額(GcSp, ColIndex, 設計番号, "請負工事費計", decGenba + run計 + decKannsetu + run間接調査費計 + decCal + dec機器単体費 + decShouhiZei, HirosimaUtiwakeSekkeisyo)
            Else
                '純工事費
                Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", decGenba + run計, HirosimaUtiwakeSekkeisyo)
                '工事原価
                Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", decGenba + run計 + decKannsetu + dec機器間接費, HirosimaUtiwakeSekkeisyo)
                '工事費
                Set経費金額(GcSp, ColIndex, 設計番号, "工事費", decGenba + run計 + decKannsetu + dec機器間接費 + run間接調査費計, HirosimaUtiwakeSekkeisyo)

                '機器単体費
                Set経費金額(GcSp, ColIndex, 設計番号, "機器単体費", dec機器単体費, HirosimaUtiwakeSekkeisyo)
                '工事価格計
                Set経費金額(GcSp, ColIndex, 設計番号, "工事価格計", decGenba + run計 + decKannsetu + dec機器間接費 + run間接調査費計 + dec機器単体費, HirosimaUtiwakeSekkeisyo)
                ' The tax base equals the "工事価格計" value written just above.
                decShouhiZei = 消費税率 * (decGenba + run計 + decKannsetu + dec機器間接費 + run間接調査費計 + dec機器単体費)
                Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", decShouhiZei, HirosimaUtiwakeSekkeisyo)
                '請負工事費計
                Set経費金額(GcSp, ColIndex, 設計番号, "請負工事費計", decGenba + run計 + decKannsetu + dec機器間接費 + run間接調査費計 + decShouhiZei + dec機器単体費, HirosimaUtiwakeSekkeisyo)
            End If
            '契約保証
            Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費", dec一般管理費, HirosimaUtiwakeSekkeisyo)
            ' The guarantee amount is written last under both names, after all totals that include
            ' it through run間接調査費計.
            Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費計", dec一般管理費, HirosimaUtiwakeSekkeisyo)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Expense calculation for commissioned-work sheets: direct costs plus overhead, other build-up
    ''' and general management give the work price, then tax and the fee.
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiCal_業務委託建築営繕(ByRef GcSp As GcSpreadGrid, ColIndex As Integer, 階層ID As Integer, 設計番号 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake, dec経費積上げ As Decimal)
        '２列に共通
        '若干、正しい金額より高い金額になる可能性があると思います。
        Dim dec直接人件費 As Decimal = 0
        ' run計 collects the direct-expense amount: either the travel cost or whatever the three
        ' expense rows hold.
        Dim run計 As Decimal = 0
        Dim dec直接人件費計 As Decimal = 0
        '外部費
        Dim dec諸経費 As Decimal = 0
        '一般管理費等
        Dim dec一般管理費 As Decimal = 0
        Dim run直接人件費 As Decimal = 0
        Dim run計外部 As Decimal = 0
        Dim dec消費税 As Decimal
        Dim dec直接経費 As Decimal = 0
        ' Set when a travel-cost row exists; it then drives the three expense rows instead of
        ' being read from them.
        Dim bln旅費 As Boolean = False
        Try
            '直接人件費
            If Get経費金額(GcSp, ColIndex, 設計番号, "旅費交通費", HirosimaUtiwakeSekkeisyo, dec直接経費) = True Then
                bln旅費 = True
            End If
            If bln旅費 = True Then
                run計 = dec直接経費
                Set経費金額(GcSp, ColIndex, 設計番号, "間接作業費", run計, HirosimaUtiwakeSekkeisyo)
                Set経費金額(GcSp, ColIndex, 設計番号, "直接経費", run計, HirosimaUtiwakeSekkeisyo)
                Set経費金額(GcSp, ColIndex, 設計番号, "間接調査費", run計, HirosimaUtiwakeSekkeisyo)
            Else
                Get経費金額(GcSp, ColIndex, 設計番号, "間接作業費", HirosimaUtiwakeSekkeisyo, run計)
                Get経費金額(GcSp, ColIndex, 設計番号, "直接経費", HirosimaUtiwakeSekkeisyo, run計)
                Get経費金額(GcSp, ColIndex, 設計番号, "間接調査費", HirosimaUtiwakeSekkeisyo, run計)
            End If
            ' Direct labour is found under the first of five row names whose lookup reports True,
            ' ending with "直接工事費".
            If Get経費金額(GcSp, ColIndex, 設計番号, "直接作業費", HirosimaUtiwakeSekkeisyo, dec直接人件費) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "直接人件費", HirosimaUtiwakeSekkeisyo, dec直接人件費) = False Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "人件費", HirosimaUtiwakeSekkeisyo, dec直接人件費) = False Then
                        If Get経費金額(GcSp, ColIndex, 設計番号, "直接調査費", HirosimaUtiwakeSekkeisyo, dec直接人件費) = False Then
                            Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, dec直接人件費)
                        End If
                    End If
                End If
            End If
            ' Direct total = labour + direct expense, written under three row names. Example:
            ' 3,000 + 200 = 3,200.
            dec直接人件費計 = dec直接人件費 + run計
            Set経費金額(GcSp, ColIndex, 設計番号, "直接測量費", dec直接人件費計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "直接原価", dec直接人件費計, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "純調査費", dec直接人件費計, HirosimaUtiwakeSekkeisyo)
            ' Overhead comes from "諸経費", or from "その他原価" when that row is absent.
            If Get経費金額(GcSp, ColIndex, 設計番号, "諸経費", HirosimaUtiwakeSekkeisyo, dec諸経費) = False Then
                Get経費金額(GcSp, ColIndex, 設計番号, "その他原価", HirosimaUtiwakeSekkeisyo, dec諸経費)
            End If


            run直接人件費 = dec直接人件費計 + dec諸経費
            ' Declared without an initializer, but a VB Decimal local starts at 0, so it adds
            ' nothing when no build-up row is read.
            Dim run一般管理工事費 As Decimal

            ' The general management amount comes from the first of four row names found.
            If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費", HirosimaUtiwakeSekkeisyo, dec一般管理費) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, dec一般管理費) = False Then
                    If Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, dec一般管理費) = False Then
                        Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, dec一般管理費)
                    End If
                End If
            End If
            ' The other build-up amount comes from the design, survey or geological variant, in
            ' that order.
            If Get経費金額(GcSp, ColIndex, 設計番号, "その他設計費積上げ", HirosimaUtiwakeSekkeisyo, run一般管理工事費) = False Then
                If Get経費金額(GcSp, ColIndex, 設計番号, "その他測量費積上げ", HirosimaUtiwakeSekkeisyo, run一般管理工事費) = False Then
                    Get経費金額(GcSp, ColIndex, 設計番号, "その他地質調査費積上げ", HirosimaUtiwakeSekkeisyo, run一般管理工事費)
                End If
            End If

            ' Work price = direct total + overhead + other build-up + general management. Example:
            ' 3,200 + 1,000 + 100 + 500 = 4,800, tax = the rate × 4,800, and the fee is 4,800 plus
            ' that tax.
            run計外部 = run直接人件費 + run一般管理工事費 + dec一般管理費
            Set経費金額(GcSp, ColIndex, 設計番号, "測量業務価格", run計外部, HirosimaUtiwakeSekkeisyo)
            dec消費税 = 消費税率 * run計外部
            Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", dec消費税, HirosimaUtiwakeSekkeisyo)
            Set経費金額(GcSp, ColIndex, 設計番号, "測量業務費", run計外部 + dec消費税, HirosimaUtiwakeSekkeisyo)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds the work price of each design number from 1 to MAX_KOJIHI_COUNT into combined rows with
    ''' tax. It must run after the per-design expense calculations that write those prices.
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiGassanCal_業務委託建築営繕(ByRef GcSp As GcSpreadGrid, ColIndex As Integer, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        ' Running sum of the per-design work prices across the loop.
        Dim run工事価格計 As Decimal = 0
        Dim res測量業務価格 As Decimal
        ' Holds the consumption tax on the combined price.
        Dim runSeikyuu As Decimal  'なぜEnumを使わないのか？
        Dim i As Integer

        '------------------シートを変えない---------------

        '経費の工事価格計
        For i = 1 To MAX_KOJIHI_COUNT
            ' Reset each pass so one design number's value is never added for the next.
            Dim decGenbaKei As Decimal = 0

            ' Each design number adds only the first price row found among four names. A design
            ' number with none of them adds nothing.
            If Get経費金額(GcSp, ColIndex, i, "業務価格", HirosimaUtiwakeSekkeisyo, decGenbaKei) Then
                run工事価格計 = run工事価格計 + decGenbaKei
            Else
                If Get経費金額(GcSp, ColIndex, i, "測量業務価格", HirosimaUtiwakeSekkeisyo, decGenbaKei) Then
                    run工事価格計 = run工事価格計 + decGenbaKei
                Else
                    If Get経費金額(GcSp, ColIndex, i, "一般調査業務価格", HirosimaUtiwakeSekkeisyo, decGenbaKei) Then
                        run工事価格計 = run工事価格計 + decGenbaKei
                    Else
                        If Get経費金額(GcSp, ColIndex, i, "解析等調査業務価格", HirosimaUtiwakeSekkeisyo, decGenbaKei) Then
                            run工事価格計 = run工事価格計 + decGenbaKei
                        End If
                    End If
                End If
            End If
        Next

        ' The combined rows are written under design number 31 rather than under any loop value.
        i = 31

        Set経費金額(GcSp, ColIndex, i, "合算工事価格", run工事価格計, HirosimaUtiwakeSekkeisyo)
        ' Combined tax is the rate times the summed price, and the combined total adds them.
        ' Example: prices 4,800 and 1,200 give 6,000 plus the tax.
        runSeikyuu = run工事価格計 * 消費税率
        Set経費金額(GcSp, ColIndex, i, "合算消費税", runSeikyuu, HirosimaUtiwakeSekkeisyo)
        res測量業務価格 = run工事価格計 + runSeikyuu
        Set経費金額(GcSp, ColIndex, i, "合算工事合計", res測量業務価格, HirosimaUtiwakeSekkeisyo)

    End Sub
    ''' <summary>
    ''' Writes the sum of a row's children into the row, then recurses upward. From the topmost row
    ''' it pushes the total into the expense rows of its design number and reruns the expense and
    ''' combined calculations. It does nothing when the instance, the detail data or the ID is
    ''' missing.
    ''' </summary>
    Public Sub Hiroshima_Meisai_TumiageCal(ByRef GcSp As GcSpreadGrid, ColIndex As Integer,
                                           階層ID As Integer,
                                           HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        ' A missing breakdown instance means there is no row data to roll up, so the method does
        ' nothing.
        If (HirosimaUtiwakeSekkeisyo Is Nothing = False) Then

            Dim dic設計書明細Data As Dictionary(Of Integer, Row_Sekisan_meisai)
            Dim dic設計書子明細IDs As Dictionary(Of Integer, List(Of Integer))
            dic設計書明細Data = HirosimaUtiwakeSekkeisyo.設計書明細Data
            dic設計書子明細IDs = HirosimaUtiwakeSekkeisyo.設計書子明細IDs

            ' Without the detail dictionary, neither IDs nor row positions can be resolved.
            If dic設計書明細Data Is Nothing = True Then
                Exit Sub
            End If

            If dic設計書明細Data.ContainsKey(階層ID) Then

                Dim row As Row_Sekisan_meisai
                Dim i As Integer
                row = dic設計書明細Data(階層ID)

                ' Sheet row of this detail, which receives the sum of its children.
                i = row.RowIndex

                ' Sum of the child cells in this column, and also the value passed to the expense
                ' rows below.
                Dim decTuika As Decimal = 0
                Dim id As Integer
                Dim row_data As Row_Sekisan_meisai

                '積上げ
                Dim rowIndex As Integer
                ' Each listed child with a row index above 0 adds its cell value. A child ID
                ' missing from the detail data ends the method before anything is written. With an
                ' empty child list, the row is overwritten with 0.
                If Not dic設計書子明細IDs Is Nothing Then
                    If dic設計書子明細IDs.ContainsKey(階層ID) Then
                        Dim list子明細IDs As List(Of Integer)
                        list子明細IDs = dic設計書子明細IDs(階層ID)
                        If Not list子明細IDs Is Nothing Then
                            For Each id In list子明細IDs
                                If dic設計書明細Data.ContainsKey(id) Then
                                    row_data = dic設計書明細Data(id)
                                    If row_data Is Nothing = False Then
                                        rowIndex = row_data.RowIndex
                                        If rowIndex > 0 Then
                                            decTuika = decTuika + GcSp.Cells(rowIndex, ColIndex).Value
                                        End If
                                    End If
                                Else
                                    Exit Sub
                                End If
                            Next
                            ' Written only when the ID has a child list; a leaf row keeps its own
                            ' entered value.
                            GcSp.Cells(i, ColIndex).Value = decTuika
                        End If
                    End If
                End If
                Dim 設計番号 As String
                Dim res_sekkei As Row_Sekisan_meisai

                '工場製作費割合の対応
                If HirosimaUtiwakeSekkeisyo.Is工場製作費明細(階層ID) = True Then
                    設計番号 = row.設計番号 + "設計番号_直接工事費（鋼橋製作工）"
                    ' Expense rows are keyed by design number + "設計番号_" + row name, and each key
                    ' maps to a detail ID. For a factory-fabrication detail, the child sum also
                    ' goes into that design's steel-bridge direct cost row.
                    If HirosimaUtiwakeSekkeisyo.設計書経費Data Is Nothing = False Then
                        If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(設計番号) Then
                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(設計番号))
                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika
                            '積上げがなくなり割合だけになったとき
                        End If
                    End If
                End If

                ' While a parent exists in the data, the parent is recomputed and this call
                ' returns. Only the topmost row reaches the expense step, so an edit three levels
                ' down updates level 2, then level 1, then the expenses.
                If row.親ID >= 0 Then
                    If dic設計書明細Data.ContainsKey(row.親ID) Then
                        Hiroshima_Meisai_TumiageCal(GcSp, ColIndex, row.親ID, HirosimaUtiwakeSekkeisyo)
                        Exit Sub
                    End If
                End If
                ' Select Case True takes the first true branch: a kind starting with "直工" pushes a
                ' direct-cost total, and an expense build-up row only reruns the calculations.
                If HirosimaUtiwakeSekkeisyo.設計書経費Data Is Nothing = False Then
                    Dim strSekkei As String
                    Select Case True
                        Case row.明細種別.StartsWith("直工") = True

                            ' The sheet type in 帳票種類 decides which expense row receives the total.
                            Select Case 帳票種類
                                Case 広島県内訳書種類.機械工事, 広島県内訳書種類.弾薬
                                    ' Machinery and ammunition sheets put the total into the first
                                    ' of four labour rows that exists, run the calculations once,
                                    ' and return. A key whose detail ID is unknown ends the
                                    ' method.
                                    For Each item In New String() {
                                        "直接人件費",
                                        "直接作業費",
                                        "直接調査費",
                                        "人件費"
                                        }
                                        strSekkei = row.設計番号 + "設計番号_" + item
                                        If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then

                                            If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = False Then
                                                Exit Sub
                                            End If
                                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))
                                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika
                                            Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                            Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)

                                            Exit Sub
                                        End If
                                    Next
                                Case 広島県内訳書種類.電気通信
                                    ' Telecom sheets split the total into equipment and
                                    ' construction. Equipment unit-cost direct rows of the same
                                    ' design number are summed, that sum goes to the equipment
                                    ' unit-cost row, and the remainder goes to the direct cost
                                    ' row.
                                    Dim 機器単体費の直工 As Decimal = 0
                                    Dim res設計書Data As Row_Sekisan_meisai
                                    ' Every registered equipment direct-cost row is scanned, and
                                    ' only those of this row's design number are counted.
                                    For Each 登録番号Id In Dic機器単体費直工明細.Values
                                        res設計書Data = dic設計書明細Data(登録番号Id)
                                        If row.設計番号 = res設計書Data.設計番号 Then
                                            機器単体費の直工 = 機器単体費の直工 + GcSp.Cells(res設計書Data.RowIndex, ColIndex).Value
                                        End If

                                    Next

                                    strSekkei = row.設計番号 + "設計番号_機器単体費"
                                    If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                        If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = True Then

                                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))

                                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = 機器単体費の直工

                                        End If
                                    End If
                                    strSekkei = row.設計番号 + "設計番号_直接工事費"
                                    If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                        If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = False Then
                                            Exit Sub
                                        End If

                                        res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))

                                        ' Example: child total 10,000 with equipment rows
                                        ' totalling 3,000 writes 7,000 as direct cost.
                                        GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika - 機器単体費の直工


                                        Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                        Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)

                                    Else
                                        ' Falls back to the "直接工事費計" row, with the same split and
                                        ' recalculation.
                                        strSekkei = row.設計番号 + "設計番号_直接工事費計"
                                        If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                            If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = False Then
                                                Exit Sub
                                            End If

                                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))

                                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika - 機器単体費の直工


                                            Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                            Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)
                                        End If
                                    End If
                                ' Other sheet types put the whole total into the direct cost row
                                ' or its total row, and then run the calculations.
                                Case Else '広島県土木、広島県建築、広島県電気通信以外
                                    strSekkei = row.設計番号 + "設計番号_直接工事費"
                                    '直工工事費額2
                                    If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                        If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = True Then
                                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))
                                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika
                                            '鋼橋なら再計算


                                            Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                            Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)

                                        End If
                                    Else
                                        strSekkei = row.設計番号 + "設計番号_直接工事費計"
                                        If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                            If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = True Then
                                                res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))
                                                GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika
                                                '鋼橋なら再計算

                                                Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                                Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)
                                            End If
                                        End If
                                    End If

                                    ' When an excluding-factory row exists, it gets the total
                                    ' minus the steel-bridge direct cost read from the sheet, and
                                    ' the calculations run again. Example: 10,000 − 4,000 = 6,000.
                                    strSekkei = row.設計番号 + "設計番号_直接工事費（工場製作を除く）"
                                    '直工工事費額1
                                    If HirosimaUtiwakeSekkeisyo.設計書経費Data.ContainsKey(strSekkei) = True Then
                                        If dic設計書明細Data.ContainsKey(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei)) = True Then
                                            res_sekkei = dic設計書明細Data(HirosimaUtiwakeSekkeisyo.設計書経費Data(strSekkei))
                                            Dim dec工場製作分 As Decimal
                                            If HirosimaUtiwakeSekkeisyo.Get経費金額(GcSp, ColIndex, row.設計番号, "直接工事費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, dec工場製作分) = False Then
                                                dec工場製作分 = 0
                                            End If
                                            GcSp.Cells(res_sekkei.RowIndex, ColIndex).Value = decTuika - dec工場製作分
                                            '鋼橋なら再計算

                                            Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, res_sekkei.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                                            Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)
                                        End If

                                        ' Returns only when the excluding-factory key exists,
                                        ' whether or not its detail ID was found.
                                        Exit Sub
                                    End If
                            End Select

                        ' An expense build-up row changes no direct cost; it only reruns the
                        ' expense and combined calculations from its parent.
                        Case row.明細種別 = "経費積上"

                            Hiroshima_Meisai_KeihiCal(GcSp, ColIndex, row.親ID, row.設計番号, HirosimaUtiwakeSekkeisyo)
                            Hiroshima_Meisai_KeihiGassanCal(GcSp, ColIndex, HirosimaUtiwakeSekkeisyo)

                    End Select
                End If
            End If
        End If
    End Sub


#End Region

#Region "20210421 部分クラスに移動したもの"
#Region "労務賃金 20210409"
    Public Property T114労務費 As List(Of Row_T114)

    ''' <summary>
    ''' The help text is built on first read, or whenever the backing field is Nothing or empty, and
    ''' then cached in the field.
    ''' </summary>
    Public ReadOnly Property 広島県新様式内訳書説明 As String
        Get
            If _広島県新様式内訳書説明 Is Nothing OrElse _広島県新様式内訳書説明 = "" Then
                Dim sb As New StringBuilder
                sb.AppendLine("印刷はエクセル出力したエクセルファイルから行ってください。")
                sb.AppendLine("")

                sb.AppendLine("工事費内訳書（画面左側）")
                sb.AppendLine("　表の白いセルに入力できます。")
                sb.AppendLine("　上部の会社名、建設業許可番号、配置技術者相当職の年収、所要工期に入力してください。")
                sb.AppendLine("　記入する下請負人の列数を変更する場合、設定の項目「下請負人の列数」を変更し、「表示」ボタンをクリックしてください。「下請負人-10」まで増やせます。")
                ' The doubled quotes are the VB escape for one literal quote mark in the text.
                sb.AppendLine("　「下請負人の列数」を""0""に設定すると、金額列までの内訳書になります。")
                sb.AppendLine("　下請負人の各列の該当する行に金額を入力してください。")
                sb.AppendLine("　元請負人の金額は各行の金額から下請負人の合計金額を引いた金額になります。")
                sb.AppendLine("")
                sb.AppendLine("労務賃金調書（画面右側）")
                sb.AppendLine("　各会社毎に、白色のセルは内訳書の金額が入力された職種です。")
                sb.AppendLine("　黄色のセルは内訳書にない職種です。")
                sb.AppendLine("　設計書の設計単価及び最低制限価格等で率掛けされた調整単価を参考値として表示しています。")
                sb.AppendLine("　帳票には出力されません。")
                _広島県新様式内訳書説明 = sb.ToString
                Return _広島県新様式内訳書説明
            Else
                Return _広島県新様式内訳書説明
            End If
        End Get
    End Property
    Public Property dic労務賃金 As Dictionary(Of String, Object)
#End Region
#End Region

End Class
