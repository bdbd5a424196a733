' Builds the rounding-settings tree for the calculation-settings screen and exposes text
' properties about the currently chosen rounding detail. CreatTreeViewModel計算設定端数処理 hands the "明細"
' and "明細種類別" modes to other builders; otherwise it fills one flat list of nodes, each naming its
' own _ID and its parent's _ParentID. CreatTreeViewModel計算設定端数処理Kaiso then links that list into
' Children collections under the root, which is stored last. 直工階層レベル and 共通仮設費階層レベル must be set
' before the build, because they decide the labels of the level-split nodes. The read-only
' properties derive their text from _計算設定単独設定項目名 and from the row given to Current端数処理詳細設定明細.
Option Explicit On
Option Strict Off	'厳密モード
Imports SkClasses

Imports System.ComponentModel
Imports System.Windows
Imports H2.Kihon.Model

Partial Public Class Kihon_ViewModel_KeisanSettei
    Implements INotifyPropertyChanged, System.IDisposable

#Region "宣言"

    ''' <summary>変財で指定された端数処理詳細設定の明細区分 (データグリッドに表示）</summary>
    Protected _Current端数処理詳細設定明細区分 As String

    ''' <summary>変財で指定された端数処理詳細設定の明細集計区分 (データグリッドに表示）</summary>
    Protected _Current端数処理詳細設定明細集計区分 As String

    ''' <summary>変財で指定された端数処理詳細設定の明細</summary>
    Protected _Current端数処理詳細設定明細 As Row_CyokoMeisai

    ''' <summary>
    ''' Source text for Current端数処理詳細設定項目名 and Current端数処理詳細設定表題明細; if it is Nothing or whitespace,
    ''' both return "".
    ''' </summary>
    Protected _計算設定単独設定項目名 As String


#End Region


    ''' <summary>計算設定_端数処理定義リストから端数処理設定ツリを作成</summary>
    Public Sub CreatTreeViewModel計算設定端数処理()

        ' This branch and the next return before the list is touched, so in these modes
        ' _TreeViewModel計算設定端数処理 and _TreeViewModel計算設定端数処理Root keep whatever they held before.
        If _Mode = "明細" Then
            CreatTreeViewModel計算設定端数処理_明細()
            Exit Sub
        End If

        If _Mode = "明細種類別端数処理" OrElse _Mode = "明細種類別端数処理編集" Then
            CreatTreeViewModel計算設定端数処理_明細種類別()
            Exit Sub
        End If

        Dim tvme_計算設定_端数処理 = New TreeViewModel_計算設定_端数処理


        ' Clear keeps the same list instance when it already exists, so each call rebuilds the
        ' contents instead of appending a second set of nodes.
        If _TreeViewModel計算設定端数処理 Is Nothing Then
            _TreeViewModel計算設定端数処理 = New List(Of TreeViewModel_計算設定_端数処理)
        Else
            _TreeViewModel計算設定端数処理.Clear()
        End If


        ' The root has _ID "0" and _ParentID "-1". No node has _ID "-1", so the linker never
        ' attaches the root as a child, and every top-level group below names "0" as its parent.
        Dim tvme_計算設定_Root = New TreeViewModel_計算設定_端数処理("", "0", "-1", 1, -1, False, "端数処理設定", Nothing, "", False, "", "", "", "", "")

        With _TreeViewModel計算設定端数処理 　'計算設定_端数処理定義（新規）

            .Add(tvme_計算設定_Root)

            ' In every call in this method, the fifth constructor argument matches the node's
            ' depth: -1 for the root, 0 for a top group, 1 for its children and 2 for
            ' grandchildren.
            .Add(New TreeViewModel_計算設定_端数処理("", "1", "0", 1, 0, False, "内訳表　直接工事費", Nothing, "A", False, "", "", "", "", "", "A"))


            ' The level value splits the breakdown into two settings. With 直工階層レベル = 3, this node
            ' reads "レベル2まで" and node "11" reads "レベル3以降". With 0, both nodes get the fixed "no
            ' breakdown" or "all breakdowns" labels, and here they are also marked not visible.
            If 直工階層レベル = 0 Then
                _tvm_計算設定_端数処理_直工内訳Nまで = New TreeViewModel_計算設定_端数処理("", "10", "1", 2, 1, False, String.Format("対象内訳無し （設定　直１）"), Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "直接工事費 内訳表"}
                _tvm_計算設定_端数処理_直工内訳Nまで._Visible = False
            Else
                _tvm_計算設定_端数処理_直工内訳Nまで = New TreeViewModel_計算設定_端数処理("", "10", "1", 2, 1, False, String.Format("レベル{0}まで （設定　直１）", 直工階層レベル - 1), Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "直接工事費 内訳表"}
                _tvm_計算設定_端数処理_直工内訳Nまで._Visible = True
            End If


            .Add(_tvm_計算設定_端数処理_直工内訳Nまで)

            ' The split point is the same level value used above, so "11" starts exactly one level
            ' after the last level covered by "10".
            If 直工階層レベル = 0 Then
                _tvm_計算設定_端数処理_直工内訳N以降 = New TreeViewModel_計算設定_端数処理("", "11", "1", 3, 1, False, String.Format("全ての内訳　 （設定　直２）"), Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "直接工事費 内訳表"}
                _tvm_計算設定_端数処理_直工内訳N以降._Visible = False
            Else
                _tvm_計算設定_端数処理_直工内訳N以降 = New TreeViewModel_計算設定_端数処理("", "11", "1", 3, 1, False, String.Format("レベル{0}以降 （設定　直２）", 直工階層レベル), Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "直接工事費 内訳表"}
                _tvm_計算設定_端数処理_直工内訳N以降._Visible = True
            End If

            .Add(_tvm_計算設定_端数処理_直工内訳N以降)


            ' Insert(0) puts this node ahead of the root in the flat list, so index 0 is not the
            ' root. The tree is unaffected because linking goes by _ParentID and _ID only,
            ' and node "12" still lands under "1".
            .Insert(0, New TreeViewModel_計算設定_端数処理("", "12", "1", 1, 1, False, "◆内訳レベル設定", Nothing, "A", False, "直工_内訳表", "", "", "内訳レベル設定", "直工_内訳表_階層数", "A"))


            ' These four nodes hang under "10" and are ordered by _Line 1 to 4. They carry the
            ' same ARGB colour string as their parent, so the group stays visually tied to it.
            .Add(New TreeViewModel_計算設定_端数処理("", "101", "10", 1, 2, False, "表題_合計金額", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "表題_合計金額", "内訳_含右大_N階層_表題_合計", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 合計金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "102", "10", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "表題_単位当たり", "直工_内訳表_含右大_N階層_表題_単位当たり", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "103", "10", 3, 2, False, "明細_単価", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "明細_単価", "内訳_含右大_N階層_明細_単価", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "104", "10", 4, 2, False, "明細_金額", Nothing, "A", False, "直工_内訳表_含右大_N階層", "", "", "明細_金額", "直工_内訳表_含右大_N階層_明細_金額", "A", "#FFFFA500") With {.キーワード = "直接工事費 直工 内訳表 明細金額"})

            ' These mirror 101 to 104, but they hang under "11" and use that node's colour string.
            .Add(New TreeViewModel_計算設定_端数処理("", "111", "11", 1, 2, False, "表題_合計金額", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "表題_合計金額", "内訳_左大_N階層_表題_合計", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 合計金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "112", "11", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "表題_単位当たり", "直工_内訳表_左大_N階層_表題_単位当たり", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "113", "11", 3, 2, False, "明細_単価", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "明細_単価", "内訳_左大_N階層_明細_単価", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "114", "11", 4, 2, False, "明細_金額", Nothing, "A", False, "直工_内訳表_左大_N階層", "", "", "明細_金額", "直工_内訳表_左大_N階層_明細_金額", "A", "#FF90EE90") With {.キーワード = "直接工事費 直工 内訳表 明細金額"})


            ' Group "2" has _Line 2, so it sorts right after group "1" among the root's children.
            .Add(New TreeViewModel_計算設定_端数処理("", "2", "0", 2, 0, False, "内訳表　共通仮設費", Nothing, "A", False, "", "", "", "", ""))

            ' Same labelling rule as the 直工 pair, driven by 共通仮設費階層レベル. For example, 4 gives
            ' "レベル3まで" and "レベル4以降". Unlike the 直工 pair, no _Visible value is assigned in this
            ' branch.
            If 共通仮設費階層レベル = 0 Then
                _tvm_計算設定_端数処理_共通仮設費内訳Nまで = New TreeViewModel_計算設定_端数処理("", "20", "2", 2, 1, False, String.Format("対象内訳無し （設定　間１）"), Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表"}
            Else
                _tvm_計算設定_端数処理_共通仮設費内訳Nまで = New TreeViewModel_計算設定_端数処理("", "20", "2", 2, 1, False, String.Format("レベル{0}まで （設定　間１）", 共通仮設費階層レベル - 1), Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "", "", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表"}
            End If

            .Add(_tvm_計算設定_端数処理_共通仮設費内訳Nまで)

            If 共通仮設費階層レベル = 0 Then
                _tvm_計算設定_端数処理_共通仮設費内訳N以降 = New TreeViewModel_計算設定_端数処理("", "21", "2", 3, 1, False, String.Format("全ての内訳 （設定　間２）"), Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表"}
            Else
                _tvm_計算設定_端数処理_共通仮設費内訳N以降 = New TreeViewModel_計算設定_端数処理("", "21", "2", 3, 1, False, String.Format("レベル{0}以降 （設定　間２）", 共通仮設費階層レベル), Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "", "", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表"}
            End If

            .Add(_tvm_計算設定_端数処理_共通仮設費内訳N以降)

            ' Nodes "12" and "22" both have _Line 1. That puts the level-setting node first under
            ' its group, ahead of the Nまで node (_Line 2) and the N以降 node (_Line 3).
            .Insert(0, New TreeViewModel_計算設定_端数処理("", "22", "2", 1, 1, False, "◆内訳レベル設定", Nothing, "A", False, "共通仮設費_内訳表", "", "", "内訳レベル設定", "共通仮設費_内訳表_階層数"))

            ' These are the counterparts of 101 to 104 for the 共通仮設費 breakdown, under "20". Each
            ' node's own setting key sits in the fifteenth argument.
            .Add(New TreeViewModel_計算設定_端数処理("", "201", "20", 1, 2, False, "表題_合計金額", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "表題_合計金額", "内訳_共通仮設費_含右大_N階層_表題_合計", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 合計金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "202", "20", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "表題_単位当たり", "共通仮設費_内訳表_含右大_N階層_表題_単位当たり", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "203", "20", 3, 2, False, "明細_単価", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "明細_単価", "内訳_共通仮設費_含右大_N階層_明細_単価", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "204", "20", 4, 2, False, "明細_金額", Nothing, "A", False, "共通仮設費_内訳表_含右大_N階層", "", "", "明細_金額", "共通仮設費_内訳表_含右大_N階層_明細_金額", "A", "#FFFFA500") With {.キーワード = "間接費 共通仮設費 内訳表 明細金額"})

            .Add(New TreeViewModel_計算設定_端数処理("", "211", "21", 1, 2, False, "表題_合計金額", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "表題_合計金額", "内訳_共通仮設費_左大_N階層_表題_合計", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 合計金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "212", "21", 2, 2, False, "表題_単位当たり", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "表題_単位当たり", "共通仮設費_内訳表_左大_N階層_表題_単位当たり", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "213", "21", 3, 2, False, "明細_単価", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "明細_単価", "内訳_共通仮設費_左大_N階層_明細_単価", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "214", "21", 4, 2, False, "明細_金額", Nothing, "A", False, "共通仮設費_内訳表_左大_N階層", "", "", "明細_金額", "共通仮設費_内訳表_左大_N階層_明細_金額", "A", "#FF90EE90") With {.キーワード = "間接費 共通仮設費 内訳表 明細金額"})



            ' The children of "3" use _Line 2 to 6, and none uses 1. The order is 301, 302, 303,
            ' 304, then 305, because only _Line is compared.
            .Add(New TreeViewModel_計算設定_端数処理("", "3", "0", 3, 0, False, "標準単価表", Nothing, "B", False, "", "", "", "", ""))

            .Add(New TreeViewModel_計算設定_端数処理("", "301", "3", 2, 1, False, "表題_単位当り", Nothing, "B", False, "", "", "", "表題_単位当り", "標準単価表_表題_単位当たり", "B") With {.キーワード = "標準単価表 標単 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理"})
            ' Node "302" has an empty setting key. It groups 3001 to 3009, which hold the quantity
            ' keys per kind of unit-price source.
            .Add(New TreeViewModel_計算設定_端数処理("", "302", "3", 3, 1, False, "明細_数量", Nothing, "B", False, "", "", "", "明細_数量", "") With {.キーワード = "標準単価表 標単 代価表 明細数量"})

            .Add(New TreeViewModel_計算設定_端数処理("", "303", "3", 4, 1, False, "明細_単価", Nothing, "B", False, "", "", "", "明細_単価", "標準単価表_明細_単価", "B") With {.キーワード = "標準単価表 標単 代価表 明細単価端数処理"})
            .Add(New TreeViewModel_計算設定_端数処理("", "304", "3", 5, 1, False, "明細_金額", Nothing, "B", False, "", "", "", "明細_金額", "標準単価表_明細_金額", "B") With {.キーワード = "標準単価表 標単 代価表 明細金額端数処理"})

            ' For these children the twelfth argument carries a kind code ("B", "J", "D0" to "D5",
            ' "H"), and the thirteenth carries the display name of that kind.
            .Add(New TreeViewModel_計算設定_端数処理("", "3001", "302", 1, 2, False, "単価表", Nothing, "B", False, "", "B", "単価表", "明細_数量", "単価表_単価表_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 単価表"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3002", "302", 2, 2, False, "機械運転", Nothing, "J", False, "", "J", "機械運転", "明細_数量", "単価表_機械運転_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 機械運転"})

            .Add(New TreeViewModel_計算設定_端数処理("", "3003", "302", 3, 2, False, "基礎単価　材料費", Nothing, "D", False, "", "D0", "基礎単価　材料費", "明細_数量", "単価表_基礎単価_材料費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 材料費"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3004", "302", 4, 2, False, "基礎単価　労務費", Nothing, "D", False, "", "D1", "基礎単価　労務費", "明細_数量", "単価表_基礎単価_労務費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 労務費"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3005", "302", 5, 2, False, "基礎単価　経費", Nothing, "D", False, "", "D2", "基礎単価　経費", "明細_数量", "単価表_基礎単価_経費_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 経費"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3006", "302", 6, 2, False, "基礎単価　損料単価", Nothing, "D", False, "", "D3", "基礎単価　損料単価", "明細_数量", "単価表_基礎単価_損料単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 損料単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3007", "302", 7, 2, False, "基礎単価　市場単価", Nothing, "D", False, "", "D4", "基礎単価　市場単価", "明細_数量", "単価表_基礎単価_市場単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 市場単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "3008", "302", 8, 2, False, "基礎単価　実行単価", Nothing, "D", False, "", "D5", "基礎単価　実行単価", "明細_数量", "単価表_基礎単価_実行単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 実行単価"})

            .Add(New TreeViewModel_計算設定_端数処理("", "3009", "302", 9, 2, False, "損料単価", Nothing, "H", False, "", "H", "損料単価", "明細_数量", "単価表_損料単価_明細_数量", "B") With {.キーワード = "標準単価表 標単 代価表 明細数量端数処理 損料単価"})

            ' With _Line 6, the composite-table node sorts last under "3", even though it is added
            ' after 3001 to 3009. Those nodes belong to "302" and do not compete with it for
            ' order.
            .Add(New TreeViewModel_計算設定_端数処理("", "305", "3", 6, 1, False, "複合単価表_明細単価表_表題_単位当り", Nothing, "B", False, "", "", "", "表題_単位当り", "複合単価表_明細単価表_表題_単位当たり", "B") With {.キーワード = "標準単価表 標単 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理　複合単価表"})


            ' Group "5" and group "6" both have _Line 5. LINQ Order By is a stable sort, so the
            ' tie keeps list order, and "5" is shown before "6".
            .Add(New TreeViewModel_計算設定_端数処理("", "5", "0", 5, 0, False, "特別単価表", Nothing, "B", False, "", "", "特別単価表", "", "", "C"))
            .Add(New TreeViewModel_計算設定_端数処理("", "501", "5", 2, 1, False, "表題_単位当り", Nothing, "B", False, "", "", "特別単価表", "表題_単位当り", "特別単価表_表題_単位当たり", "C") With {.キーワード = "特別単価表 特単 代価表 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "503", "5", 3, 1, False, "明細_単価", Nothing, "B", False, "", "", "特別単価表", "明細_単価", "特別単価表_明細_単価", "C") With {.キーワード = "特別単価表 特単 代価表 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "504", "5", 4, 1, False, "明細_金額", Nothing, "B", False, "", "", "特別単価表", "明細_金額", "特別単価表_明細_金額", "C") With {.キーワード = "特別単価表 特単 代価表 明細金額"})


            ' Group "4" is added after "5", but its _Line 4 places it before "5" under the root.
            ' List position only matters when _Line values tie.
            .Add(New TreeViewModel_計算設定_端数処理("", "4", "0", 4, 0, False, "施工ﾊﾟｯｹｰｼﾞ単価表", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "", "", "B3"))
            .Add(New TreeViewModel_計算設定_端数処理("", "401", "4", 2, 1, False, "表題_単位当り", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "表題_単位当り", "施工Ｐ_表題_単位当たり", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 単位当たり金額端数処理 単位当り金額端数処理 単位当金額端数処理"})
            .Add(New TreeViewModel_計算設定_端数処理("", "403", "4", 3, 1, False, "明細_単価", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "明細_単価", "施工Ｐ_明細_単価", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 明細単価端数処理"})
            .Add(New TreeViewModel_計算設定_端数処理("", "404", "4", 4, 1, False, "明細_金額", Nothing, "B3", False, "", "", "施工ﾊﾟｯｹｰｼﾞ単価表", "明細_金額", "施工Ｐ_明細_金額", "B3") With {.キーワード = "施工ﾊﾟｯｹｰｼﾞ単価表 施工パッケージ単価表 代価表 明細金額端数処理"})


            ' Group "6" has no trailing argument, unlike its children, which end with "J".
            .Add(New TreeViewModel_計算設定_端数処理("", "6", "0", 5, 0, False, "機械運転", Nothing, "J", False, "", "", "機械運転", "", ""))
            .Add(New TreeViewModel_計算設定_端数処理("", "601", "6", 2, 1, False, "表題_単位当り", Nothing, "J", False, "", "", "機械運転", "表題_単位当り", "機械運転_表題_単位当たり", "J") With {.キーワード = "機械運転 単位当たり金額 単位当り金額 単位当金額"})
            .Add(New TreeViewModel_計算設定_端数処理("", "602", "6", 3, 1, False, "明細_数量", Nothing, "J", False, "", "", "機械運転", "明細_数量", "", "J") With {.キーワード = "機械運転 明細数量"})
            .Add(New TreeViewModel_計算設定_端数処理("", "603", "6", 4, 1, False, "明細_単価", Nothing, "J", False, "", "", "機械運転", "明細_単価", "機械運転_明細_単価", "J") With {.キーワード = "機械運転 明細単価"})
            .Add(New TreeViewModel_計算設定_端数処理("", "604", "6", 5, 1, False, "明細_金額", Nothing, "J", False, "", "", "機械運転", "明細_金額", "機械運転_明細_金額", "J") With {.キーワード = "機械運転 明細金額"})

            ' These five nodes sit under "602". Only the 労務費 node gives a twelfth-argument code
            ' ("D1"); the others leave it empty.
            .Add(New TreeViewModel_計算設定_端数処理("", "6001", "602", 1, 2, False, "損　料", Nothing, "D", False, "", "", "損料", "明細_数量", "機械運転_損料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 損料"})
            .Add(New TreeViewModel_計算設定_端数処理("", "6002", "602", 2, 2, False, "燃　料", Nothing, "D", False, "", "", "燃料", "明細_数量", "機械運転_燃料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 燃料"})
            .Add(New TreeViewModel_計算設定_端数処理("", "6003", "602", 3, 2, False, "損耗費", Nothing, "D", False, "", "", "損耗費", "明細_数量", "機械運転_損耗費_明細_数量", "J") With {.キーワード = "機械運転 明細数量 損耗費"})
            .Add(New TreeViewModel_計算設定_端数処理("", "6004", "602", 4, 2, False, "賃　料", Nothing, "D", False, "", "", "賃料", "明細_数量", "機械運転_賃料_明細_数量", "J") With {.キーワード = "機械運転 明細数量 賃料"})
            .Add(New TreeViewModel_計算設定_端数処理("", "6005", "602", 5, 2, False, "労務費", Nothing, "D", False, "", "D1", "労務費", "明細_数量", "機械運転_労務費_明細_数量", "J") With {.キーワード = "機械運転 明細数量 労務費"})

            ' Group "7" has _Line 6, the same as group "8" further down. Because "7" is added
            ' first, it is shown before "8".
            .Add(New TreeViewModel_計算設定_端数処理("", "7", "0", 6, 0, False, "基礎単価・損料単価", Nothing, "", False, "", "", "", "基礎単価端数処理", ""))

            .Add(New TreeViewModel_計算設定_端数処理("", "701", "7", 2, 1, False, "単価端数処理", Nothing, "D", False, "", "", "単価端数処理", "基礎単価端数処理", "基礎単価端数処理", "J") With {.キーワード = "単価端数処理 基礎単価 損料単価 市場単価 材料費 労務費 経費 損料単価 実行単価 明細単価端数処理 補正単価端数処理　単価計算式 賃料補正単価"})

            ' Under "9", "900" (_Line 1) comes before "901" (_Line 2). The nodes added next are
            ' split between these two parents by their _ParentID, not by where they appear in the
            ' list.
            .Add(New TreeViewModel_計算設定_端数処理("", "9", "0", 7, 0, False, "その他", Nothing, "", False, "", "", "", "その他", ""))
            .Add(New TreeViewModel_計算設定_端数処理("", "900", "9", 1, 1, False, "その他端数処理", Nothing, "", False, "", "", "", "その他端数処理", ""))

            .Add(New TreeViewModel_計算設定_端数処理("", "901", "9", 2, 1, False, "諸雑費処理設定等", Nothing, "", False, "", "", "", "その他", ""))
            .Add(New TreeViewModel_計算設定_端数処理("", "92", "901", 3, 2, False, "諸雑費端数処理", Nothing, "", False, "", "", "", "その他", "諸雑費端数処理"))
            .Add(New TreeViewModel_計算設定_端数処理("", "96", "901", 4, 2, False, "諸雑費端数処理対象", Nothing, "", False, "", "", "", "その他", "端数処理計算対象") With {.キーワード = "単価表 諸雑費端数処理 合計金額端数処理　単位当り端数処理"})
            ' "93" is the only child of "900". Its _Line 6 has no sibling to be compared with.
            .Add(New TreeViewModel_計算設定_端数処理("", "93", "900", 6, 2, False, "被集計率計算端数処理", Nothing, "", False, "", "", "", "その他端数処理", "被集計率計算端数処理"))
            .Add(New TreeViewModel_計算設定_端数処理("", "94", "901", 7, 2, False, "マイナス金額端数処理", Nothing, "", False, "", "", "", "その他", "マイナス金額端数処理"))
            ' "95" is added after "94", but it sorts before it. Under "901" the shown order is 92
            ' (3), 96 (4), 95 (5), 94 (7).
            .Add(New TreeViewModel_計算設定_端数処理("", "95", "901", 5, 2, False, "諸雑費端数処理計上", Nothing, "", False, "", "", "", "その他", "諸雑費端数処理計上"))

            ' Group "8" and the three rate nodes are added only when Global_Variable is set.
            ' Otherwise the tree ends with group "9".
            If Global_Variable IsNot Nothing Then
                .Add(New TreeViewModel_計算設定_端数処理("", "8", "0", 6, 0, False, "明細種類別", Nothing, "", False, "", "", "", "明細種類別", "") With {.内訳種類 = ""})
                ' sKeyDifine has seven entries, which matches the i loop bound of 0 to 6. Each
                ' entry becomes both a node label and the 内訳種類 value.
                Dim sKeyDifine = {"工事", "種目", "科目", "中科目", "細目", "別紙明細", "代価表"}
                Dim sHyoudai = {"明細_単価", "明細_金額", "表題_単位当たり", "表題_金額"}
                ' Node IDs are built by string concatenation. i = 2 gives "82" under "8" with
                ' _Line 3, and none of "80" to "86" clashes with an ID added earlier.
                For i = 0 To 6
                    .Add(New TreeViewModel_計算設定_端数処理("", "8" & i, "8", i + 1, 1, False, sKeyDifine(i), Nothing, "明細種類別", False, "", "", "", "明細種類別", "") With {.内訳種類 = sKeyDifine(i)})
                    For j = 1 To 2
                        ' The j loop takes sHyoudai entries 1 and 2. For i = 2 and j = 1, the node
                        ' is "821" under "82" with _Line 2, label "明細_金額", and key "科目_明細_金額".
                        .Add(New TreeViewModel_計算設定_端数処理("", "8" & i & j, "8" & i, j + 1, 2, False, sHyoudai(j), Nothing, "明細種類別", False, "", "", "", sHyoudai(j), $"{sKeyDifine(i)}_{sHyoudai(j)}") With {.内訳種類 = sKeyDifine(i)})
                    Next
                Next
                ' These three nodes sit directly under the root with _Line 7, tied with group "9".
                ' Stable ordering therefore puts them after "9", in the order they are added.
                .Add(New TreeViewModel_計算設定_端数処理("", "10000", "0", 7, 0, False, "数量率端数処理", Nothing, "数量率端数処理", False, "", "", "", "数量率端数処理", "数量率"))
                .Add(New TreeViewModel_計算設定_端数処理("", "10001", "0", 7, 0, False, "単価率端数処理", Nothing, "数量率端数処理", False, "", "", "", "単価率端数処理", "単価率"))
                .Add(New TreeViewModel_計算設定_端数処理("", "10002", "0", 7, 0, False, "資材単価単位換算端数処理", Nothing, "数量率端数処理", False, "", "", "", "資材単価端数処理", "資材単価単位換算"))

            End If

        End With

        ' Linking runs only after every node is in the list. Parents can then be added after their
        ' children, or inserted at index 0, without losing any links.
        CreatTreeViewModel計算設定端数処理Kaiso(tvme_計算設定_Root, _TreeViewModel計算設定端数処理)
        ' The root is published only after its subtree is fully linked.
        _TreeViewModel計算設定端数処理Root = tvme_計算設定_Root

    End Sub

    ''' <summary>
    ''' Links every node whose _ParentID equals StartID._ID under StartID, then recurses (the nodes
    ''' carry their parent as the ParentID text; no node holds a parent line number).
    ''' Siblings are ordered by _Line (the fourth constructor argument). Each _ID must be unique: a
    ''' duplicate would get the same children attached twice.
    ''' A parent chain that loops back on itself would recurse without end.
    ''' </summary>
    Private Sub CreatTreeViewModel計算設定端数処理Kaiso(StartID As TreeViewModel_計算設定_端数処理, lst As List(Of TreeViewModel_計算設定_端数処理))
        ' The query is deferred and runs when the For Each starts. Each call scans the whole list,
        ' so a full build checks every node once per parent that is visited.
        Dim fc = From p As TreeViewModel_計算設定_端数処理 In lst Where p._ParentID = StartID._ID Order By p._Line
        For Each tvme As TreeViewModel_計算設定_端数処理 In fc

            ' The child is attached before recursing, which makes the build depth-first. A node
            ' whose _ParentID matches no reachable _ID is left out of the tree but stays in the
            ' flat list.
            StartID.Children.Add(tvme)
            CreatTreeViewModel計算設定端数処理Kaiso(tvme, lst)
        Next

    End Sub

#Region "端数処理"


    ''' <summary>端数処理詳細設定 項目名を取得</summary>
    Public ReadOnly Property Current端数処理詳細設定項目名 As String
        Get
            ' Whitespace-only text is treated the same as Nothing, so callers always receive a
            ' string and never Nothing.
            If String.IsNullOrWhiteSpace(_計算設定単独設定項目名) Then
                Return ""
            Else
                If _計算設定単独設定項目名.Contains("_") Then
                    ' Only the text after the last underscore is returned. "内訳_左大_N階層_明細_単価" gives
                    ' "単価", and a value ending in "_" gives "".
                    Return _計算設定単独設定項目名.Substring(_計算設定単独設定項目名.LastIndexOf("_") + 1)
                Else
                    Return _計算設定単独設定項目名
                End If
            End If
        End Get
    End Property

    ''' <summary>端数処理詳細設定 表題明細 を取得</summary>
    Public ReadOnly Property Current端数処理詳細設定表題明細 As String
        Get
            If String.IsNullOrWhiteSpace(_計算設定単独設定項目名) Then
                Return ""
            Else
                ' Any non-blank value without "表題" counts as 明細. For example, "その他" returns "明細".
                If _計算設定単独設定項目名.Contains("表題") Then
                    Return "表題"
                Else
                    Return "明細"
                End If

            End If
        End Get
    End Property


    ''' <summary>変財で指定された端数処理詳細設定の明細区分 (データグリッドに表示）</summary>
    Public ReadOnly Property Current端数処理詳細設定明細区分 As String
        Get
            ' Nothing becomes "" so a bound grid column never receives a null value.
            If _Current端数処理詳細設定明細区分 Is Nothing Then
                Return ""
            Else
                Return _Current端数処理詳細設定明細区分
            End If
        End Get
    End Property


    ''' <summary>変財で指定された端数処理詳細設定の明細集計区分 (データグリッドに表示）</summary>
    Public ReadOnly Property Current端数処理詳細設定明細集計区分 As String
        Get
            ' The backing field is written by the Current端数処理詳細設定明細 setter. If 名称表示 is Nothing,
            ' this getter still returns "".
            If _Current端数処理詳細設定明細集計区分 Is Nothing Then
                Return ""
            Else
                Return _Current端数処理詳細設定明細集計区分
            End If
        End Get
    End Property


    ''' <summary>変財で指定された端数処理詳細設定の明細</summary>
    Public Property Current端数処理詳細設定明細 As Row_CyokoMeisai
        Get
            Return _Current端数処理詳細設定明細
        End Get
        Set(ByVal value As Row_CyokoMeisai)
            _Current端数処理詳細設定明細 = value

            ' Assigning a row also refreshes the 集計区分 text from its 名称表示, and assigning Nothing
            ' resets that text to "". The two values stay in step only when they are set through
            ' this property.
            If value IsNot Nothing Then
                _Current端数処理詳細設定明細集計区分 = value.名称表示
            Else
                _Current端数処理詳細設定明細集計区分 = ""
            End If

        End Set
    End Property

#End Region


End Class
