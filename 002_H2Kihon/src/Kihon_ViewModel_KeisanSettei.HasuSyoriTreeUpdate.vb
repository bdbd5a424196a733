' Rebuilds the node list behind the calculation-settings rounding tree, choosing the builder from
' the current _Mode string. Three modes hand off to their own builder methods. Every other mode
' fills _TreeViewModel計算設定端数処理 here as a flat list in which each node's third argument matches the
' second argument of the node it sits under. The finished list goes to
' CreatTreeViewModel計算設定端数処理Kaiso together with its root node, and only then is the root stored in
' _TreeViewModel計算設定端数処理Root. The direct-work and common-temporary-cost branches also keep some of
' their nodes in fields so later code can reach them without searching the list.
Option Strict Off
Imports H2.Model
Imports H2.Model.Kihon
Imports H2.ViewModel.Kihon
Imports System.ComponentModel

Partial Public Class Kihon_ViewModel_KeisanSettei : Implements INotifyPropertyChanged, IDisposable
    ''' <summary>
    ''' Holds node "13", the keyword-specified branch under the direct-work node "1". It is replaced
    ''' with a new instance on every rebuild in the default mode, so references taken before a
    ''' rebuild point at a node that is no longer in the list.
    ''' </summary>
    Private _tvm_計算設定_端数処理_直工内訳N As TreeViewModel_計算設定_端数処理
    ''' <summary>
    ''' Holds node "23", the keyword-specified branch under the common-temporary-cost node "2". Like
    ''' the direct-work counterpart, it is reassigned on every default-mode rebuild.
    ''' </summary>
    Private _tvm_計算設定_端数処理_共通仮設費内訳N As TreeViewModel_計算設定_端数処理

    ''' <summary>
    ''' Dispatches on _Mode. Unlisted modes, including an empty _Mode, fall through to the full
    ''' default tree built inline below.
    ''' </summary>
    Sub CreatTreeViewModel計算設定端数処理_明細種別更新()
        If _Mode = "明細" Then
            CreatTreeViewModel計算設定端数処理_明細()
        ElseIf _Mode = "明細プロパティ項目別" Then
            Dim sItemName As String
            ' When the parameter dictionary has no "設定項目" entry, the per-item builder receives
            ' "明細金額" as its item name.
            If _dicPrm明細.ContainsKey("設定項目") Then
                sItemName = _dicPrm明細("設定項目")
            Else
                sItemName = "明細金額"
            End If
            CreatTreeViewModel計算設定端数処理_明細項目別(sItemName)
        ElseIf _Mode = "明細種類別端数処理" OrElse _Mode = "明細種類別端数処理編集" Then
            CreatTreeViewModel計算設定端数処理_明細種類別()
        Else
            Dim tvm As New TreeViewModel_計算設定_端数処理
            ' Clear keeps the same List instance, so any code already holding a reference to
            ' _TreeViewModel計算設定端数処理 sees the rebuilt contents instead of a detached old list.
            If _TreeViewModel計算設定端数処理 Is Nothing Then
                _TreeViewModel計算設定端数処理 = New List(Of TreeViewModel_計算設定_端数処理)
            Else
                _TreeViewModel計算設定端数処理.Clear()
            End If
            ' Root node with id "0" and parent "-1". It is kept in tvmRoot because the hierarchy
            ' call at the end needs it separately from the list.
            Dim tvmRoot As New TreeViewModel_計算設定_端数処理("", "0", "-1", 1, -1, False, "端数処理設定", Nothing, "")
            With _TreeViewModel計算設定端数処理
                .Add(tvmRoot)
                ' Top-level branch "1" for the direct-work breakdown table. Its children are "12",
                ' "10", "11" and "13", which pass orders 1 to 4.
                .Add(New TreeViewModel_計算設定_端数処理("", "1", "0", 1, 0, False, "内訳表　直接工事費", Nothing, "A", False, "", "", "", "", "", "A"))
                ' A level of 0 hides node "10" and gives it a fixed label. Otherwise the label
                ' shows the level minus one. For example, with 直工階層レベル = 3, node "10" reads
                ' "レベル2まで" and node "11" reads "レベル3以降", so the two nodes split the levels at the
                ' same boundary.
                If 直工階層レベル = 0 Then
                    _tvm_計算設定_端数処理_直工内訳Nまで = New TreeViewModel_計算設定_端数処理("", "10", "1", 2, 1, False, String.Format("対象内訳無し （設定　直１）", 直工階層レベル), Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "直接工事費 内訳表"}
                    _tvm_計算設定_端数処理_直工内訳Nまで._Visible = False
                Else
                    _tvm_計算設定_端数処理_直工内訳Nまで = New TreeViewModel_計算設定_端数処理("", "10", "1", 2, 1, False, String.Format("レベル{0}まで （設定　直１）", 直工階層レベル - 1), Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "直接工事費 内訳表"}
                    _tvm_計算設定_端数処理_直工内訳Nまで._Visible = True
                End If
                .Add(_tvm_計算設定_端数処理_直工内訳Nまで)
                ' Node "11" mirrors node "10" with the same level test. It is hidden at level 0
                ' and otherwise labelled with the level itself rather than the level minus one.
                If 直工階層レベル = 0 Then
                    _tvm_計算設定_端数処理_直工内訳N以降 = New TreeViewModel_計算設定_端数処理("", "11", "1", 3, 1, False, String.Format("全ての内訳　 （設定　直２）", 直工階層レベル), Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "直接工事費 内訳表"}
                    _tvm_計算設定_端数処理_直工内訳N以降._Visible = False
                Else
                    _tvm_計算設定_端数処理_直工内訳N以降 = New TreeViewModel_計算設定_端数処理("", "11", "1", 3, 1, False, String.Format("レベル{0}以降 （設定　直２）", 直工階層レベル), Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "直接工事費 内訳表"}
                    _tvm_計算設定_端数処理_直工内訳N以降._Visible = True
                End If
                .Add(_tvm_計算設定_端数処理_直工内訳N以降)
                ' The keyword-specified node is always visible, whatever the level.
                _tvm_計算設定_端数処理_直工内訳N = New TreeViewModel_計算設定_端数処理("", "13", "1", 4, 1, False, String.Format("キーワード指定", 直工階層レベル), Nothing, "A", False, "直工_内訳表_キーワード指定", "", "", "", "", "A", "") With {.キーワード = "直接工事費 内訳表"}
                _tvm_計算設定_端数処理_直工内訳N._Visible = True
                .Add(_tvm_計算設定_端数処理_直工内訳N)
                ' Insert(0) places the level-setting node "12" at list index 0, ahead of the root.
                ' After the second Insert further down, the list starts with "22", then "12", then
                ' the root, so code must not assume the root is at index 0.
                .Insert(0, New TreeViewModel_計算設定_端数処理("", "12", "1", 1, 1, False, "◆内訳レベル設定", Nothing, "A", False, "直工_内訳表", "", "", "内訳レベル設定", "直工_内訳表_階層数", "A"))
                ' Leaves "101" to "104" sit under node "10" and pass the same color string as
                ' their parent. The leaves "111" to "114" below do the same for node "11".
                .Add(New TreeViewModel_計算設定_端数処理("", "101", "10", 1, 2, False, "表題_合計金額", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "表題_合計金額", "内訳_含右大_N階層_表題_合計", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 合計金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "102", "10", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "表題_単位当たり", "直工_内訳表_含右大_N階層_表題_単位当たり", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "103", "10", 3, 2, False, "明細_単価", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "明細_単価", "内訳_含右大_N階層_明細_単価", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "104", "10", 4, 2, False, "明細_金額", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "明細_金額", "直工_内訳表_含右大_N階層_明細_金額", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 明細金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "111", "11", 1, 2, False, "表題_合計金額", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "表題_合計金額", "内訳_左大_N階層_表題_合計", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 合計金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "112", "11", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "表題_単位当たり", "直工_内訳表_左大_N階層_表題_単位当たり", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "113", "11", 3, 2, False, "明細_単価", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "明細_単価", "内訳_左大_N階層_明細_単価", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "114", "11", 4, 2, False, "明細_金額", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "明細_金額", "直工_内訳表_左大_N階層_明細_金額", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 明細金額"})
                ' Node "13" gets a single leaf for the heading total.
                .Add(New TreeViewModel_計算設定_端数処理("", "131", "13", 1, 2, False, "表題_合計金額", Nothing, "A", False, "直工_内訳表_キーワード指定", "", "", "表題_合計金額", "内訳_キーワード指定_表題_合計", "A", "") With {.キーワード = "直接工事費 直工 内訳表 合計金額"})

                ' Top-level branch "2", the common temporary cost. It mirrors branch "1", with ids
                ' in the 20s and 200s and the same level-0 rule driven by 共通仮設費階層レベル.
                .Add(New TreeViewModel_計算設定_端数処理("", "2", "0", 2, 0, False, "内訳表　共通仮設費", Nothing, "A"))
                ' With 共通仮設費階層レベル = 2, node "20" reads "レベル1まで" and node "21" reads "レベル2以降".
                If 共通仮設費階層レベル = 0 Then
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで = New TreeViewModel_計算設定_端数処理("", "20", "2", 2, 1, False, String.Format("対象内訳無し （設定　間１）", 共通仮設費階層レベル), Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表"}
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = False
                Else
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで = New TreeViewModel_計算設定_端数処理("", "20", "2", 2, 1, False, String.Format("レベル{0}まで （設定　間１）", 共通仮設費階層レベル - 1), Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表"}
                    _tvm_計算設定_端数処理_共通仮設費内訳Nまで._Visible = True
                End If
                .Add(_tvm_計算設定_端数処理_共通仮設費内訳Nまで)
                If 共通仮設費階層レベル = 0 Then
                    _tvm_計算設定_端数処理_共通仮設費内訳N以降 = New TreeViewModel_計算設定_端数処理("", "21", "2", 3, 1, False, String.Format("全ての内訳　 （設定　間２）", 共通仮設費階層レベル), Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表"}
                Else
                    _tvm_計算設定_端数処理_共通仮設費内訳N以降 = New TreeViewModel_計算設定_端数処理("", "21", "2", 3, 1, False, String.Format("レベル{0}以降 （設定　間２）", 共通仮設費階層レベル), Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表"}
                End If
                .Add(_tvm_計算設定_端数処理_共通仮設費内訳N以降)
                _tvm_計算設定_端数処理_共通仮設費内訳N = New TreeViewModel_計算設定_端数処理("", "23", "2", 4, 1, False, String.Format("キーワード指定", 直工階層レベル), Nothing, "A", False, "共通仮設費_内訳表_キーワード指定", "", "", "", "", "A", "") With {.キーワード = "間接費 共通仮設費 内訳表"}
                _tvm_計算設定_端数処理_共通仮設費内訳N._Visible = True
                .Add(_tvm_計算設定_端数処理_共通仮設費内訳N)
                ' This second Insert(0) pushes node "12" to index 1 and the root to index 2.
                .Insert(0, New TreeViewModel_計算設定_端数処理("", "22", "2", 1, 1, False, "◆内訳レベル設定", Nothing, "A", False, "共通仮設費_内訳表", "", "", "内訳レベル設定", "共通仮設費_内訳表_階層数"))
                .Add(New TreeViewModel_計算設定_端数処理("", "201", "20", 1, 2, False, "表題_合計金額", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "表題_合計金額", "内訳_共通仮設費_含右大_N階層_表題_合計", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 合計金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "202", "20", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "表題_単位当たり", "共通仮設費_内訳表_含右大_N階層_表題_単位当たり", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "203", "20", 3, 2, False, "明細_単価", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "明細_単価", "内訳_共通仮設費_含右大_N階層_明細_単価", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "204", "20", 4, 2, False, "明細_金額", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "明細_金額", "共通仮設費_内訳表_含右大_N階層_明細_金額", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 明細金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "211", "21", 1, 2, False, "表題_合計金額", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "表題_合計金額", "内訳_共通仮設費_左大_N階層_表題_合計", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 合計金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "212", "21", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "表題_単位当たり", "共通仮設費_内訳表_左大_N階層_表題_単位当たり", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "213", "21", 3, 2, False, "明細_単価", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "明細_単価", "内訳_共通仮設費_左大_N階層_明細_単価", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "214", "21", 4, 2, False, "明細_金額", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "明細_金額", "共通仮設費_内訳表_左大_N階層_明細_金額", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 明細金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "231", "23", 1, 2, False, "表題_合計金額", Nothing, "A", False, "共通仮設費_内訳表_キーワード指定", "", "", "表題_合計金額", "内訳_共通仮設費_キーワード指定_表題_合計", "A", "") With {.キーワード = "間接費 共通仮設費 内訳表 合計金額"})

                ' Top-level branch "3", the standard unit price table, with children "301" to
                ' "305".
                .Add(New TreeViewModel_計算設定_端数処理("", "3", "0", 3, 0, False, "標準単価表", Nothing, "B"))
                .Add(New TreeViewModel_計算設定_端数処理("", "301", "3", 2, 1, False, "表題_単位当り", Nothing, "B", False, "", "", "", "表題_単位当り", "標準単価表_表題_単位当たり", "B") With {.キーワード = "標準単価表 標単 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理"})
                ' Node "302" passes an empty string where its siblings pass a setting key. Each of
                ' its children "3001" to "3009" supplies its own key, such as 単価表_機械運転_明細_数量.
                .Add(New TreeViewModel_計算設定_端数処理("", "302", "3", 3, 1, False, "明細_数量", Nothing, "B", False, "", "", "", "明細_数量", "") With {.キーワード = "標準単価表 標単 代価表 明細数量"})
                .Add(New TreeViewModel_計算設定_端数処理("", "303", "3", 4, 1, False, "明細_単価", Nothing, "B", False, "", "", "", "明細_単価", "標準単価表_明細_単価", "B") With {.キーワード = "標準単価表 標単 代価表 明細単価端数処理"})
                .Add(New TreeViewModel_計算設定_端数処理("", "304", "3", 5, 1, False, "明細_金額", Nothing, "B", False, "", "", "", "明細_金額", "標準単価表_明細_金額", "B") With {.キーワード = "標準単価表 標単 代価表 明細金額端数処理"})

                ' The children under "302" differ in the twelfth and thirteenth arguments, which
                ' pair a table kind code ("B", "J", "D0" to "D5", "H") with its label.
                .Add(New TreeViewModel_計算設定_端数処理("", "3001", "302", 1, 2, False, "単価表", Nothing, "B", False, "", "B", "単価表", "明細_数量", "単価表_単価表_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 単価表"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3002", "302", 2, 2, False, "機械運転", Nothing, "J", False, "", "J", "機械運転", "明細_数量", "単価表_機械運転_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 機械運転"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3003", "302", 3, 2, False, "基礎単価　材料費", Nothing, "D", False, "", "D0", "基礎単価　材料費", "明細_数量", "単価表_基礎単価_材料費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 材料費"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3004", "302", 4, 2, False, "基礎単価　労務費", Nothing, "D", False, "", "D1", "基礎単価　労務費", "明細_数量", "単価表_基礎単価_労務費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 労務費"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3005", "302", 5, 2, False, "基礎単価　経費", Nothing, "D", False, "", "D2", "基礎単価　経費", "明細_数量", "単価表_基礎単価_経費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 経費"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3006", "302", 6, 2, False, "基礎単価　損料単価", Nothing, "D", False, "", "D3", "基礎単価　損料単価", "明細_数量", "単価表_基礎単価_損料単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 損料単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3007", "302", 7, 2, False, "基礎単価　市場単価", Nothing, "D", False, "", "D4", "基礎単価　市場単価", "明細_数量", "単価表_基礎単価_市場単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 市場単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3008", "302", 8, 2, False, "基礎単価　実行単価", Nothing, "D", False, "", "D5", "基礎単価　実行単価", "明細_数量", "単価表_基礎単価_実行単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 実行単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "3009", "302", 9, 2, False, "損料単価", Nothing, "H", False, "", "H", "損料単価", "明細_数量", "単価表_損料単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 損料単価"})

                ' Node "305" is added after the "302" children but passes order 6 under "3". Its
                ' list position therefore differs from its order value.
                .Add(New TreeViewModel_計算設定_端数処理("", "305", "3", 6, 1, False, "複合単価表 表題単位当り", Nothing, "B", False, "", "", "", "表題_単位当り", "複合単価表_表題_単位当たり", "B") With {.キーワード = "標準単価表 標単 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理　複合単価表"})


                ' Branch "5" is added before branch "4" but passes order 5 against order 4 for
                ' "4". Branch "6" below also passes order 5, so two top-level nodes share that
                ' value.
                .Add(New TreeViewModel_計算設定_端数処理("", "5", "0", 5, 0, False, "特別単価表", Nothing, "B", False, "", "", "特別単価表", "", "", "C"))
                .Add(New TreeViewModel_計算設定_端数処理("", "501", "5", 2, 1, False, "表題_単位当り", Nothing, "B", False, "", "", "特別単価表", "表題_単位当り", "特別単価表_表題_単位当たり", "C") With {.キーワード = "特別単価表 特単 代価表 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "503", "5", 3, 1, False, "明細_単価", Nothing, "B", False, "", "", "特別単価表", "明細_単価", "特別単価表_明細_単価", "C") With {.キーワード = "特別単価表 特単 代価表 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "504", "5", 4, 1, False, "明細_金額", Nothing, "B", False, "", "", "特別単価表", "明細_金額", "特別単価表_明細_金額", "C") With {.キーワード = "特別単価表 特単 代価表 明細金額"})

                ' Top-level branch "4", the construction-package unit price table, with children
                ' "401", "403" and "404".
                .Add(New TreeViewModel_計算設定_端数処理("", "4", "0", 4, 0, False, "施工ﾊﾟｯｹｰｼﾞ単価表", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "", "", "B3"))
                .Add(New TreeViewModel_計算設定_端数処理("", "401", "4", 2, 1, False, "表題_単位当り", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "表題_単位当り", "施工Ｐ_表題_単位当たり", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理"})
                .Add(New TreeViewModel_計算設定_端数処理("", "403", "4", 3, 1, False, "明細_単価", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "明細_単価", "施工Ｐ_明細_単価", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 明細単価端数処理"})
                .Add(New TreeViewModel_計算設定_端数処理("", "404", "4", 4, 1, False, "明細_金額", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "明細_金額", "施工Ｐ_明細_金額", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 明細金額端数処理"})


                ' Top-level branch "6", machine operation. Its quantity node "602" has the
                ' per-cost children "6001" to "6005".
                .Add(New TreeViewModel_計算設定_端数処理("", "6", "0", 5, 0, False, "機械運転", Nothing, "J", False, "", "", "機械運転", ""))
                .Add(New TreeViewModel_計算設定_端数処理("", "601", "6", 2, 1, False, "表題_単位当り", Nothing, "J", False, "", "", "機械運転", "表題_単位当り", "機械運転_表題_単位当たり", "J") With {.キーワード = "機械運転 単位当たり金額 単位当り金額 単位当金額"})
                .Add(New TreeViewModel_計算設定_端数処理("", "602", "6", 3, 1, False, "明細_数量", Nothing, "J", False, "", "", "機械運転", "明細_数量", "", "J") With {.キーワード = "機械運転 明細数量"})
                .Add(New TreeViewModel_計算設定_端数処理("", "603", "6", 4, 1, False, "明細_単価", Nothing, "J", False, "", "", "機械運転", "明細_単価", "機械運転_明細_単価", "J") With {.キーワード = "機械運転 明細単価"})
                .Add(New TreeViewModel_計算設定_端数処理("", "604", "6", 5, 1, False, "明細_金額", Nothing, "J", False, "", "", "機械運転", "明細_金額", "機械運転_明細_金額", "J") With {.キーワード = "機械運転 明細金額"})

                ' Only "6005" passes a kind code ("D1") in the twelfth argument. The other "602"
                ' children pass an empty string there.
                .Add(New TreeViewModel_計算設定_端数処理("", "6001", "602", 1, 2, False, "損　料", Nothing, "D", False, "", "", "損料", "明細_数量", "機械運転_損料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 損料"})
                .Add(New TreeViewModel_計算設定_端数処理("", "6002", "602", 2, 2, False, "燃　料", Nothing, "D", False, "", "", "燃料", "明細_数量", "機械運転_燃料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 燃料"})
                .Add(New TreeViewModel_計算設定_端数処理("", "6003", "602", 3, 2, False, "損耗費", Nothing, "D", False, "", "", "損耗費", "明細_数量", "機械運転_損耗費_明細_数量", "J") With {.キーワード = "機械運転 明細数量 損耗費"})
                .Add(New TreeViewModel_計算設定_端数処理("", "6004", "602", 4, 2, False, "賃　料", Nothing, "D", False, "", "", "賃料", "明細_数量", "機械運転_賃料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 賃料"})
                .Add(New TreeViewModel_計算設定_端数処理("", "6005", "602", 5, 2, False, "労務費", Nothing, "D", False, "", "D1", "労務費", "明細_数量", "機械運転_労務費_明細_数量", "J") With {.キーワード = "機械運転 明細数量 労務費"})

                ' Top-level branch "7" carries a single child, "701", whose keyword string lists
                ' the many price kinds it covers.
                .Add(New TreeViewModel_計算設定_端数処理("", "7", "0", 6, 0, False, "基礎単価・損料単価", Nothing, "", False, "", "", "", "基礎単価端数処理", ""))
                .Add(New TreeViewModel_計算設定_端数処理("", "701", "7", 2, 1, False, "単価端数処理", Nothing, "D", False, "", "", "単価端数処理", "基礎単価端数処理", "基礎単価端数処理", "J") With {.キーワード = "単価端数処理 基礎単価 損料単価 市場単価 材料費 労務費 経費 損料単価 実行単価 明細単価端数処理 補正単価端数処理　単価計算式 賃料補正単価  土木工事標準単価 単価表明細、補正有り端数処理"})

                ' Top-level branch "9" holds the remaining settings. "93" sits under "900", while
                ' "92", "96", "95" and "94" sit under "901".
                .Add(New TreeViewModel_計算設定_端数処理("", "9", "0", 7, 0, False, "その他", Nothing, "", False, "", "", "", "その他", ""))
                .Add(New TreeViewModel_計算設定_端数処理("", "900", "9", 1, 1, False, "その他端数処理", Nothing, "", False, "", "", "", "その他端数処理", ""))
                .Add(New TreeViewModel_計算設定_端数処理("", "901", "9", 2, 1, False, "諸雑費処理設定等", Nothing, "", False, "", "", "", "その他", ""))
                .Add(New TreeViewModel_計算設定_端数処理("", "92", "901", 3, 2, False, "諸雑費端数処理", Nothing, "", False, "", "", "", "その他", "諸雑費端数処理"))
                .Add(New TreeViewModel_計算設定_端数処理("", "96", "901", 4, 2, False, "諸雑費端数処理対象", Nothing, "", False, "", "", "", "その他", "端数処理計算対象") With {.キーワード = "単価表 諸雑費端数処理 合計金額端数処理　単位当り端数処理"})
                ' The nodes from here down are appended as "93", "94", "95", but they pass orders
                ' 6, 7 and 5. As elsewhere in this list, list position does not follow the order
                ' value.
                .Add(New TreeViewModel_計算設定_端数処理("", "93", "900", 6, 2, False, "被集計率計算端数処理", Nothing, "", False, "", "", "", "その他端数処理", "被集計率計算端数処理"))
                .Add(New TreeViewModel_計算設定_端数処理("", "94", "901", 7, 2, False, "マイナス金額端数処理", Nothing, "", False, "", "", "", "その他", "マイナス金額端数処理"))
                .Add(New TreeViewModel_計算設定_端数処理("", "95", "901", 5, 2, False, "諸雑費端数処理計上", Nothing, "", False, "", "", "", "その他", "諸雑費端数処理計上"))

                ' When Global_Variable is Nothing, branch "8" and nodes "10000" to "10003" are not
                ' added at all, and the tree ends at branch "9".
                If Global_Variable IsNot Nothing Then ' WEB版は対象外

                    ' Branch "8" starts with an empty 内訳種類. Each child and grandchild below sets
                    ' 内訳種類 to its own detail kind from sItems1.
                    .Add(New TreeViewModel_計算設定_端数処理("", "8", "0", 6, 0, False, "明細種類別", Nothing, "", False, "", "", "", "明細種類別", "") With {.内訳種類 = ""})

                    ' The seven detail kinds. The loop index i runs over exactly these seven
                    ' entries and becomes the second digit of the child ids "80" to "86".
                    Dim sItems1() As String = {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
                    ' The inner loop reads only indices 1 and 2 of this array.
                    Dim sItems2() As String = {"明細_単価", "明細_金額", "表題_単位当たり", "表題_金額"}
                    Dim sName As String
                    For i = 0 To 6
                        ' When the lookup returns True, the node label comes from sName. Otherwise
                        ' the raw kind name is used. Either way, 内訳種類 keeps the raw name.
                        If Get明細種類置換え名称(sItems1(i), sName) Then
                            ' For example, i = 3 gives the id "83" under "8" with order 4, and
                            ' 内訳種類 = "中科目".
                            .Add(New TreeViewModel_計算設定_端数処理("", "8" & i, "8", i + 1, 1, False, sName, Nothing, "明細種類別", False, "", "", "", "明細種類別", "") With {.内訳種類 = sItems1(i)})
                        Else
                            .Add(New TreeViewModel_計算設定_端数処理("", "8" & i, "8", i + 1, 1, False, sItems1(i), Nothing, "明細種類別", False, "", "", "", "明細種類別", "") With {.内訳種類 = sItems1(i)})
                        End If
                        For j = 1 To 2
                            ' Id and parent are built by concatenation. With i = 3 and j = 1, the
                            ' id is "831" under "83", the order is 2 and the key is "中科目_明細_金額".
                            ' With j = 2, the id is "832" and the key is "中科目_表題_単位当たり".
                            .Add(New TreeViewModel_計算設定_端数処理("", "8" & i & j, "8" & i, j + 1, 2, False, sItems2(j), Nothing, "明細種類別", False, "", "", "", sItems2(j), String.Format("{0}_{1}", sItems1(i), sItems2(j))) With {.内訳種類 = sItems1(i)})
                        Next
                        ' Only 細目 and 別紙明細 (i = 4 and 5) get a detail-unit-price node. For
                        ' example, i = 4 gives "845" with order 4 and the key "細目_明細_単価".
                        If 4 <= i AndAlso i <= 5 Then
                            .Add(New TreeViewModel_計算設定_端数処理("", "8" & i & 5, "8" & i, 4, 2, False, "明細_単価", Nothing, "明細種類別", False, "", "", "", "明細_単価", String.Format("{0}_{1}", sItems1(i), "明細_単価")) With {.内訳種類 = sItems1(i)})
                        End If
                        ' 細目, 別紙明細 and 代価表 (i = 4 to 6) get a base-price node with order 6. For
                        ' example, i = 6 gives "866" with the key "代価表_基礎単価・損料単価".
                        If 4 <= i AndAlso i <= 6 Then
                            .Add(New TreeViewModel_計算設定_端数処理("", "8" & i & 6, "8" & i, 6, 2, False, "基礎単価・損料単価", Nothing, "明細種類別", False, "", "", "", "基礎単価・損料単価", String.Format("{0}_{1}", sItems1(i), "基礎単価・損料単価")) With {.内訳種類 = sItems1(i)})
                        End If
                    Next

                    ' Nodes "10000" to "10003" hang directly under the root with parent "0", and
                    ' all four pass order 7, the same as branch "9".
                    .Add(New TreeViewModel_計算設定_端数処理("", "10000", "0", 7, 0, False, "数量率端数処理", Nothing, "数量率端数処理", False, "", "", "", "数量率端数処理", "数量率"))
                    .Add(New TreeViewModel_計算設定_端数処理("", "10001", "0", 7, 0, False, "単価率端数処理", Nothing, "数量率端数処理", False, "", "", "", "単価率端数処理", "単価率"))
                    .Add(New TreeViewModel_計算設定_端数処理("", "10002", "0", 7, 0, False, "資材単価単位換算端数処理", Nothing, "数量率端数処理", False, "", "", "", "資材単価端数処理", "資材単価単位換算"))
                    .Add(New TreeViewModel_計算設定_端数処理("", "10003", "0", 7, 0, False, "週休２日の補正端数処理", Nothing, "週休２日の補正端数処理", False, "", "", "", "週休２日の補正端数処理", "週休２日の補正端数処理"))

                End If
            End With

            ' Runs only after every node, including the optional ones above, is in the list,
            ' because it receives the whole flat list in one call.
            CreatTreeViewModel計算設定端数処理Kaiso(tvmRoot, _TreeViewModel計算設定端数処理)
            ' The root field is assigned after the hierarchy call, so it is set only once the
            ' complete list has been passed along with this root.
            _TreeViewModel計算設定端数処理Root = tvmRoot
        End If

    End Sub

End Class
