' Computes the expense rows of a Hiroshima breakdown sheet for one spreadsheet column, reading
' amounts already on the GcSpreadGrid through Get経費金額 and writing derived subtotals back through
' Set経費金額. Hiroshima_Meisai_KeihiCal first walks the child detail rows of the given 階層ID, summing
' accumulated expense rows into a common temporary cost and keeping a few named amounts in a
' dictionary. It then takes a Hiroshima-city path, hands off to a per-sheet-type routine, or runs
' the standard path. Each path builds totals in a fixed chain: direct plus common temporary cost,
' then site management, then general management, then tax from Me.消費税率, then the grand total.
' Hiroshima_Meisai_KeihiCal_土木災害簡略版 runs the same chain without child rows and uses 合算-prefixed
' labels when Me.Is合算設計書 is set.
Partial Public Class H2_HiroshimaUtiwake

    ''' <summary>
    ''' 広島県用経費欄出力
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiCal(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer,
                                       ByVal 階層ID As Integer, ByVal 設計番号 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        ' Returns without writing anything when no sheet object is given or, just below, when that
        ' object has no expense table (設計書経費Data).
        If HirosimaUtiwakeSekkeisyo Is Nothing Then Exit Sub

        Dim 設計書明細SS行Data = HirosimaUtiwakeSekkeisyo.設計書明細SS行Data
        Dim 設計書明細Data = HirosimaUtiwakeSekkeisyo.設計書明細Data
        Dim 設計書子明細IDs = HirosimaUtiwakeSekkeisyo.設計書子明細IDs
        If HirosimaUtiwakeSekkeisyo.設計書経費Data Is Nothing Then Exit Sub



        ' Running totals start at 0, so a row that is never found adds nothing to the sums below.
        Dim 積上計 As Decimal = 0
        Dim 共通仮設費 As Decimal = 0
        Dim 直接工事費 As Decimal = 0
        Dim 工事原価 As Decimal = 0
        Dim 間接工事費 As Decimal = 0
        Dim 直接工事費除く As Decimal = 0
        Dim 間接工事費鋼橋 As Decimal = 0
        Dim 工場管理費鋼橋 As Decimal = 0
        Dim 工場製作原価鋼橋 As Decimal = 0
        Dim 鋼橋品目 As Boolean = False
        Dim 工事価格 As Decimal = 0
        Dim 工事合計 As Decimal = 0
        Dim 消費税等額 As Decimal = 0

        ' Serves first as scratch space while parsing each named accumulated row in the child
        ' loop, then is reset to 0 and reloaded with the value for its own label.
        Dim 中止現場維持費積上 As Decimal = 0

        ' Maps each special accumulated-row name to the cell value of its first child row; the
        ' later steps fall back to it when the grid has no cell under that name.
        Dim 経費名称Data = New Dictionary(Of String, Decimal)
        経費名称Data.Clear()
        ' Set once any child row has been added to 積上計; it decides whether the accumulated
        ' common-cost cell is written or read back later.
        Dim ISSekkeisyo1 As Boolean = False
        ' With no child list for 階層ID, nothing below runs and no cell in this column is written.
        If 設計書子明細IDs.ContainsKey(階層ID) AndAlso 設計書子明細IDs(階層ID) IsNot Nothing Then
            Dim 子明細IDs = 設計書子明細IDs(階層ID)

            For Each abi In 子明細IDs
                If 設計書明細Data.ContainsKey(abi) Then
                    Dim sekkei_meisai As Row_Sekisan_meisai = 設計書明細Data(abi)
                    ' Only rows of kind 経費積上 take part, and 一般管理費積上 is skipped entirely: it is
                    ' neither summed nor stored.
                    If sekkei_meisai IsNot Nothing AndAlso sekkei_meisai.明細種別 = "経費積上" AndAlso sekkei_meisai.レベル1名称 <> "一般管理費積上" Then
                        Select Case sekkei_meisai.レベル1名称
                            ' These six names are kept apart from the common temporary cost. A
                            ' later child row whose name is already stored is ignored, and a cell
                            ' that does not parse as Decimal is stored as 0.
                            Case "現場管理費積上", "中止現場維持費積上", "ｽｸﾗｯﾌﾟ積上", "処分費積上", "諸経費対象外積上", "業務委託料"
                                If 経費名称Data.ContainsKey(sekkei_meisai.レベル1名称) = False Then
                                    If Not Decimal.TryParse(GcSp.Cells(sekkei_meisai.RowIndex, ColIndex).Value, 中止現場維持費積上) Then
                                        中止現場維持費積上 = 0.0
                                    End If

                                    経費名称Data.Add(sekkei_meisai.レベル1名称.Clone, 中止現場維持費積上)
                                End If
                            ' Every other accumulated row adds its cell value to 積上計; for example,
                            ' rows of 50,000 and 70,000 give 120,000.
                            Case Else
                                積上計 += GcSp.Cells(sekkei_meisai.RowIndex, ColIndex).Value
                                ISSekkeisyo1 = True
                        End Select
                    End If
                End If
            Next

            ' Hiroshima city layout. Its labels differ from the standard path, for example
            ' 共通仮設費(積分) and 内契約保証補正額, and it adds neither 現場管理費積上 nor the items kept outside
            ' overhead.
            If HirosimaUtiwakeSekkeisyo.Is広島市経費区分出力 Then
                ' Each nested chain tries label variants in order and stops at the first one
                ' Get経費金額 reports as found, so an earlier label wins when several exist.
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費(率分)", HirosimaUtiwakeSekkeisyo, 共通仮設費) Then
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率額", HirosimaUtiwakeSekkeisyo, 共通仮設費) Then
                        Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率分", HirosimaUtiwakeSekkeisyo, 共通仮設費)
                    End If
                End If

                Dim 共通仮設費計 As Decimal
                ' If children were summed, the sum is written to the accumulated cell; otherwise a
                ' value already in that cell is read back. Example: 積上計 120,000 plus a rate
                ' portion of 80,000 gives 200,000, written to both 共通仮設費計 and 共通仮設費合計.
                If ISSekkeisyo1 Then
                    共通仮設費計 = 積上計 + 共通仮設費
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費(積分)", 積上計, HirosimaUtiwakeSekkeisyo)
                Else
                    共通仮設費計 = 共通仮設費
                    If Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費(積分)", HirosimaUtiwakeSekkeisyo, 積上計) Then
                        共通仮設費計 = 積上計 + 共通仮設費
                    End If
                End If
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費計", 共通仮設費計, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費合計", 共通仮設費計, HirosimaUtiwakeSekkeisyo)


                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, 直接工事費) Then
                    Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費計", HirosimaUtiwakeSekkeisyo, 直接工事費)
                End If
                Dim 現場管理費 As Decimal
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "現場管理費", HirosimaUtiwakeSekkeisyo, 現場管理費)

                中止現場維持費積上 = 0.0
                ' A grid cell under this name takes priority; the value gathered from the child
                ' rows is used only when the cell lookup fails.
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "中止現場維持費積上", HirosimaUtiwakeSekkeisyo, 中止現場維持費積上) Then
                    If 経費名称Data.ContainsKey("中止現場維持費積上") Then
                        中止現場維持費積上 = 経費名称Data("中止現場維持費積上")
                    Else
                        中止現場維持費積上 = 0.0
                    End If
                End If

                Dim 一般管理費 As Decimal
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率分", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                    Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率額", HirosimaUtiwakeSekkeisyo, 一般管理費)
                End If

                ' Read from 内契約保証補正額 and only copied to the two contract-guarantee rows at the
                ' end; it is not added into any total.
                Dim 契約保証費 As Decimal
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "内契約保証補正額", HirosimaUtiwakeSekkeisyo, 契約保証費)

                ' Five label variants are tried, in order, for the general management total that
                ' enters the price.
                Dim 一般管理計 As Decimal
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費計", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                                Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, 一般管理計)
                            End If
                        End If
                    End If
                End If

                ' Each total extends the previous one. Example: direct 1,000,000 and common
                ' 200,000 give 純工事費 1,200,000; site management 300,000 and suspension 0 give 工事原価
                ' 1,500,000; general management 150,000 gives 工事価格 1,650,000.
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", 直接工事費 + 共通仮設費計, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", 直接工事費 + 共通仮設費計 + 現場管理費 + 中止現場維持費積上, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事価格", 直接工事費 + 共通仮設費計 + 現場管理費 + 中止現場維持費積上 + 一般管理計, HirosimaUtiwakeSekkeisyo)

                ' The local 消費税率 holds a tax amount, Me.消費税率 times the price. With a rate of 0.1,
                ' the 1,650,000 price gives 165,000, written under both tax labels, and 工事合計 and
                ' 工事費計 become 1,815,000.
                Dim 消費税率 = Me.消費税率 * (直接工事費 + 共通仮設費計 + 現場管理費 + 一般管理計 + 中止現場維持費積上)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "消費税等相当額", 消費税率, HirosimaUtiwakeSekkeisyo)

                Me.Set経費金額(GcSp, ColIndex, 設計番号, "消費税及び地方消費税相当額", 消費税率, HirosimaUtiwakeSekkeisyo)

                Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事合計", 直接工事費 + 共通仮設費計 + 現場管理費 + 一般管理計 + 中止現場維持費積上 + 消費税率, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事費計", 直接工事費 + 共通仮設費計 + 現場管理費 + 一般管理計 + 中止現場維持費積上 + 消費税率, HirosimaUtiwakeSekkeisyo)

                Me.Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費", 契約保証費, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費計", 契約保証費, HirosimaUtiwakeSekkeisyo)

            ElseIf HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.業務委託土木 Then
                ' Three sheet types hand the column to their own routines, passing 積上計 and, for
                ' 電気通信, ISSekkeisyo1. Nothing else in this method runs for them, and the
                ' dictionary built above is not passed on.
                Me.Hiroshima_Meisai_KeihiCal_業務委託土木(GcSp, ColIndex, 階層ID, 設計番号, HirosimaUtiwakeSekkeisyo, 積上計)
            ElseIf HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.業務委託建築営繕 Then
                Me.Hiroshima_Meisai_KeihiCal_業務委託建築営繕(GcSp, ColIndex, 階層ID, 設計番号, HirosimaUtiwakeSekkeisyo, 積上計)
            ElseIf HirosimaUtiwakeSekkeisyo.帳票種類 = 広島県内訳書種類.電気通信 Then
                Me.Hiroshima_Meisai_KeihiCal_土木電気通信(GcSp, ColIndex, 階層ID, 設計番号, HirosimaUtiwakeSekkeisyo, 積上計, ISSekkeisyo1)
            Else

                ' 通常
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率額", HirosimaUtiwakeSekkeisyo, 共通仮設費) Then
                    Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費率分", HirosimaUtiwakeSekkeisyo, 共通仮設費)
                End If

                ' Standard path. It follows the same chain as the city path, but the accumulated
                ' cell is labelled 共通仮設費積上合計, and only 共通仮設費率額 then 共通仮設費率分 are tried for the rate
                ' portion.
                Dim 共通仮設費計 As Decimal
                If ISSekkeisyo1 Then
                    共通仮設費計 = 積上計 + 共通仮設費
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費積上合計", 積上計, HirosimaUtiwakeSekkeisyo)
                Else
                    共通仮設費計 = 共通仮設費
                    If Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費積上合計", HirosimaUtiwakeSekkeisyo, 積上計) Then
                        共通仮設費計 = 積上計 + 共通仮設費
                    End If
                End If
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費計", 共通仮設費計, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "共通仮設費合計", 共通仮設費計, HirosimaUtiwakeSekkeisyo)

                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, 直接工事費) Then
                    Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費計", HirosimaUtiwakeSekkeisyo, 直接工事費)
                End If

                Dim int階層ID As Integer
                ' When 設計番号 parses as an integer, the steel-bridge flag comes from this object's
                ' default indexer at that number minus one; a non-numeric 設計番号 means no bridge
                ' handling.
                If Integer.TryParse(設計番号, int階層ID) Then
                    鋼橋品目 = HirosimaUtiwakeSekkeisyo(int階層ID - 1)
                Else
                    鋼橋品目 = False
                End If

                If 鋼橋品目 Then
                    ' The factory-fabrication block runs only when the bridge direct fabrication
                    ' cost is found, and missing indirect labour or factory management count as 0.
                    ' Example: 10,000,000 + 1,500,000 + 800,000 gives 間接工事費 2,300,000 and 工場製作原価
                    ' 12,300,000.
                    If Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, 工事原価) Then
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "間接労務費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, 間接工事費) Then
                            間接工事費 = 0
                        End If
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "工場管理費（鋼橋製作工）", HirosimaUtiwakeSekkeisyo, 工場管理費鋼橋) Then
                            工場管理費鋼橋 = 0
                        End If
                        Me.Set経費金額(GcSp, ColIndex, 設計番号, "間接工事費（鋼橋製作工）", 間接工事費 + 工場管理費鋼橋, HirosimaUtiwakeSekkeisyo)
                        Me.Set経費金額(GcSp, ColIndex, 設計番号, "工場製作原価（鋼橋製作工）", 工事原価 + 間接工事費 + 工場管理費鋼橋, HirosimaUtiwakeSekkeisyo)

                        工場製作原価鋼橋 = 工事原価 + 間接工事費 + 工場管理費鋼橋
                    End If
                    ' The direct cost excluding factory fabrication later replaces 直接工事費 in every
                    ' bridge total, because fabrication enters separately as 工場製作原価鋼橋.
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費（工場製作を除く）", HirosimaUtiwakeSekkeisyo, 直接工事費除く) Then
                        直接工事費除く = 0
                    End If
                End If

                Dim 現場管理費 As Decimal
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "現場管理費", HirosimaUtiwakeSekkeisyo, 現場管理費)

                Dim 現場管理費2 As Decimal = 0
                ' Selects on this instance's own 帳票種類, not the passed object's. Only 福山市水道 adds an
                ' accumulated site management amount (grid cell first, then the child-row value,
                ' else 0) and writes the combined 現場管理費計.
                Select Case 帳票種類
                    Case 広島県内訳書種類.福山市水道
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "現場管理費積上", HirosimaUtiwakeSekkeisyo, 現場管理費2) Then
                            If 経費名称Data.ContainsKey("現場管理費積上") Then
                                現場管理費2 = 経費名称Data("現場管理費積上")
                            End If
                        End If
                        Me.Set経費金額(GcSp, ColIndex, 設計番号, "現場管理費計", 現場管理費 + 現場管理費2, HirosimaUtiwakeSekkeisyo)
                End Select

                中止現場維持費積上 = 0.0
                ' As in the city path, the grid cell wins over the value taken from the child
                ' rows.
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "中止現場維持費積上", HirosimaUtiwakeSekkeisyo, 中止現場維持費積上) Then
                    If 経費名称Data.ContainsKey("中止現場維持費積上") Then
                        中止現場維持費積上 = 経費名称Data("中止現場維持費積上")
                    Else
                        中止現場維持費積上 = 0.0
                    End If
                End If

                Dim 一般管理費 As Decimal
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率分", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                    Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費率額", HirosimaUtiwakeSekkeisyo, 一般管理費)
                End If

                ' Unlike the city path, this is read from 契約保証費 itself and written back unchanged
                ' at the end, outside every total.
                Dim 契約保証費 As Decimal
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "契約保証費", HirosimaUtiwakeSekkeisyo, 契約保証費)

                Dim 一般管理計 As Decimal
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費計", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, 一般管理計) Then
                                Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, 一般管理計)
                            End If
                        End If
                    End If
                End If

                ' Sums four items kept outside overhead; each takes its grid cell, else its
                ' child-row value, else 0. Example: 業務委託料 30,000 and 処分費積上 20,000, with the rest
                ' absent, give 50,000, which enters 工事価格 but not 工事原価.
                Dim 諸経費対象外 As Decimal = 0
                Dim 諸経費対象Name() = New String() {"業務委託料", "処分費積上", "ｽｸﾗｯﾌﾟ積上", "諸経費対象外積上"}
                For i As Integer = 0 To 諸経費対象Name.Length - 1
                    Dim item = 諸経費対象Name(i)
                    Dim abe = 0.0
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, item, HirosimaUtiwakeSekkeisyo, abe) Then
                        If 経費名称Data.ContainsKey(item) Then
                            abe = 経費名称Data(item)
                        Else
                            abe = 0.0
                        End If
                    End If
                    諸経費対象外 += abe
                Next

                ' The dictionary is not read after this point.
                If 経費名称Data IsNot Nothing Then
                    経費名称Data.Clear()
                    経費名称Data = Nothing
                End If

                If 鋼橋品目 Then

                    直接工事費 = 直接工事費除く
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", 直接工事費 + 共通仮設費計, HirosimaUtiwakeSekkeisyo)
                    ' 架設工事原価 covers on-site work only, with no factory cost, suspension amount or
                    ' items kept outside overhead. 工事原価 then adds 工場製作原価鋼橋 and the suspension
                    ' amount, and 工事価格 adds general management and 諸経費対象外.
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "架設工事原価", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 工場製作原価鋼橋 + 中止現場維持費積上, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事価格", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 一般管理計 + 工場製作原価鋼橋 + 中止現場維持費積上 + 諸経費対象外, HirosimaUtiwakeSekkeisyo)

                    ' Tax is Me.消費税率 times the bridge 工事価格, and the grand totals add it to that
                    ' same sum.
                    Dim 消費税率 = Me.消費税率 * (直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 一般管理計 + 工場製作原価鋼橋 + 中止現場維持費積上 + 諸経費対象外)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", 消費税率, HirosimaUtiwakeSekkeisyo)

                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事合計", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 一般管理計 + 工場製作原価鋼橋 + 中止現場維持費積上 + 諸経費対象外 + 消費税率, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事費計", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 一般管理計 + 工場製作原価鋼橋 + 中止現場維持費積上 + 諸経費対象外 + 消費税率, HirosimaUtiwakeSekkeisyo)

                Else
                    ' Non-bridge totals use 直接工事費 as read, and 現場管理費2 is 0 except for 福山市水道.
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", 直接工事費 + 共通仮設費計, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 中止現場維持費積上, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事価格", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 中止現場維持費積上 + 一般管理計 + 諸経費対象外, HirosimaUtiwakeSekkeisyo)

                    Dim 消費税率 = Me.消費税率 * (直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 中止現場維持費積上 + 一般管理計 + 諸経費対象外)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", 消費税率, HirosimaUtiwakeSekkeisyo)

                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事合計", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 中止現場維持費積上 + 一般管理計 + 諸経費対象外 + 消費税率, HirosimaUtiwakeSekkeisyo)
                    Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事費計", 直接工事費 + 共通仮設費計 + 現場管理費 + 現場管理費2 + 中止現場維持費積上 + 一般管理計 + 諸経費対象外 + 消費税率, HirosimaUtiwakeSekkeisyo)
                End If

                ' Both contract-guarantee rows receive the same value on every standard-path run,
                ' bridge or not.
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費", 契約保証費, HirosimaUtiwakeSekkeisyo)
                Me.Set経費金額(GcSp, ColIndex, 設計番号, "契約保証費計", 契約保証費, HirosimaUtiwakeSekkeisyo)


            End If


        End If
    End Sub

    ''' <summary>
    ''' Simplified disaster variant. It reads ready-made subtotals instead of summing child rows,
    ''' has no suspension, non-overhead or bridge handling, and writes the same chain of totals.
    ''' </summary>
    Public Sub Hiroshima_Meisai_KeihiCal_土木災害簡略版(ByRef GcSp As GrapeCity.Windows.SpreadGrid.GcSpreadGrid, ColIndex As Integer,
                                       ByVal 階層ID As Integer, ByVal 設計番号 As String, HirosimaUtiwakeSekkeisyo As H2_HiroshimaUtiwake)
        If HirosimaUtiwakeSekkeisyo Is Nothing Then Exit Sub

        Dim 設計書明細SS行Data = HirosimaUtiwakeSekkeisyo.設計書明細SS行Data
        Dim 設計書明細Data = HirosimaUtiwakeSekkeisyo.設計書明細Data
        Dim 設計書子明細IDs = HirosimaUtiwakeSekkeisyo.設計書子明細IDs
        If HirosimaUtiwakeSekkeisyo.設計書経費Data Is Nothing Then Exit Sub

        ' With Me.Is合算設計書 set, every label carries the 合算 prefix. Only common temporary cost and
        ' direct cost fall back to the unprefixed labels; site management and general management
        ' do not.
        If Me.Is合算設計書 Then
            ' Here 積上計 holds the common temporary cost total, not a sum of child rows.
            Dim 積上計 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算共通仮設費計", HirosimaUtiwakeSekkeisyo, 積上計) Then
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費計", HirosimaUtiwakeSekkeisyo, 積上計)
            End If

            Dim 直接工事費 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算直接工事費計", HirosimaUtiwakeSekkeisyo, 直接工事費) Then
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費計", HirosimaUtiwakeSekkeisyo, 直接工事費)
            End If

            Dim 現場管理費 As Decimal
            Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算現場管理費", HirosimaUtiwakeSekkeisyo, 現場管理費)

            Dim 一般管理費 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算一般管理費計", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算一般管理費等", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                            Me.Get経費金額(GcSp, ColIndex, 設計番号, "合算一般管理計", HirosimaUtiwakeSekkeisyo, 一般管理費)
                        End If
                    End If
                End If
            End If

            ' Example: direct 800,000, common 100,000, site 150,000 and general 90,000 give 合算純工事費
            ' 900,000, 合算工事原価 1,050,000 and 合算工事価格 1,140,000; tax is Me.消費税率 times 1,140,000.
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算純工事費", 直接工事費 + 積上計, HirosimaUtiwakeSekkeisyo)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算工事原価", 直接工事費 + 積上計 + 現場管理費, HirosimaUtiwakeSekkeisyo)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算工事価格", 直接工事費 + 積上計 + 現場管理費 + 一般管理費, HirosimaUtiwakeSekkeisyo)

            Dim 消費税率 As Decimal = Me.消費税率 * (直接工事費 + 積上計 + 現場管理費 + 一般管理費)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算消費税", 消費税率, HirosimaUtiwakeSekkeisyo)

            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算工事合計", 直接工事費 + 積上計 + 現場管理費 + 一般管理費 + 消費税率, HirosimaUtiwakeSekkeisyo)

            Me.Set経費金額(GcSp, ColIndex, 設計番号, "合算工事費計", 直接工事費 + 積上計 + 現場管理費 + 一般管理費 + 消費税率, HirosimaUtiwakeSekkeisyo)

        Else
            ' Labels are tried total-first (共通仮設費計 before 共通仮設費, 直接工事費計 before 直接工事費), the reverse
            ' of the direct-cost order in Hiroshima_Meisai_KeihiCal.
            Dim 積上計 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費計", HirosimaUtiwakeSekkeisyo, 積上計) Then
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "共通仮設費", HirosimaUtiwakeSekkeisyo, 積上計)
            End If

            Dim 直接工事費 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費計", HirosimaUtiwakeSekkeisyo, 直接工事費) Then
                Me.Get経費金額(GcSp, ColIndex, 設計番号, "直接工事費", HirosimaUtiwakeSekkeisyo, 直接工事費)
            End If

            Dim 現場管理費 As Decimal
            Me.Get経費金額(GcSp, ColIndex, 設計番号, "現場管理費", HirosimaUtiwakeSekkeisyo, 現場管理費)

            Dim 一般管理費 As Decimal
            If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費計", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費(契約保証費含む)", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                    If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等（契約保証費含む）", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                        If Not Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理費等", HirosimaUtiwakeSekkeisyo, 一般管理費) Then
                            Me.Get経費金額(GcSp, ColIndex, 設計番号, "一般管理計", HirosimaUtiwakeSekkeisyo, 一般管理費)
                        End If
                    End If
                End If
            End If

            Me.Set経費金額(GcSp, ColIndex, 設計番号, "純工事費", 直接工事費 + 積上計, HirosimaUtiwakeSekkeisyo)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事原価", 直接工事費 + 積上計 + 現場管理費, HirosimaUtiwakeSekkeisyo)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事価格", 直接工事費 + 積上計 + 現場管理費 + 一般管理費, HirosimaUtiwakeSekkeisyo)

            ' The tax goes under 消費税相当額, as in the standard path, and the same price-plus-tax
            ' amount goes to both 工事合計 and 工事費計.
            Dim 消費税率 As Decimal = Me.消費税率 * (直接工事費 + 積上計 + 現場管理費 + 一般管理費)
            Me.Set経費金額(GcSp, ColIndex, 設計番号, "消費税相当額", 消費税率, HirosimaUtiwakeSekkeisyo)

            Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事合計", 直接工事費 + 積上計 + 現場管理費 + 一般管理費 + 消費税率, HirosimaUtiwakeSekkeisyo)

            Me.Set経費金額(GcSp, ColIndex, 設計番号, "工事費計", 直接工事費 + 積上計 + 現場管理費 + 一般管理費 + 消費税率, HirosimaUtiwakeSekkeisyo)
        End If
    End Sub

End Class
