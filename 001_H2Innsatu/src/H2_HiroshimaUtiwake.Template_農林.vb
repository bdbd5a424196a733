Imports System.Text
Imports H2.Kihon
Imports H2Classes.Model
Imports SkClasses.Common

Partial Public Class H2_HiroshimaUtiwake

    ''' <summary>
    ''' 農林用帳票テンプレート取得
    ''' </summary>
    Public Function Get帳票Template経費情報_農林() As String
        ' Entries are joined with the literal marker "[改行]", not a real line break. Each entry is
        ' a list of key=value pairs separated by semicolons.
        Dim Template As New StringBuilder

        ' The result never starts or ends with "[改行]". Every entry after this first one is
        ' preceded by exactly one marker.
        Template.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
        Template.Append("[改行]")
        ' 本工事費 is the only entry with 明細種別=直工ルート1. The opening 経費 entry is the only one with
        ' 経費明細ルート1, and every later entry uses 経費明細.
        Template.Append("項目名=本工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1")
        Template.Append("[改行]")
        ' Print order values repeat, for example 2 here and on the next seven entries. Only append
        ' order tells entries with equal values apart in this text.
        Template.Append("項目名=直接工事費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        ' This entry and the ones at 340, 342 and 344 wrap their labels in half-width "* *", as
        ' does the hidden 直接工事費計 before them. The visible 直接工事費 at 346 uses the plain label. The
        ' totals at 51 and later use full-width ＊＊ instead, which is a different string.
        Template.Append("項目名=直接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費（鋼橋製作工）* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        ' This entry and the next one leave 名称編集 empty, unlike the other visible order-2 entries.
        ' 工場管理費 without the （鋼橋製作工） suffix is a separate entry at order 36.
        Template.Append("項目名=間接労務費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        Template.Append("項目名=工場管理費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        Template.Append("項目名=間接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *間接工事費（鋼橋製作工）* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        Template.Append("項目名=工場製作原価（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工場製作原価（鋼橋製作工）* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        Template.Append("項目名=直接工事費（工場製作を除く）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費（工場製作を除く）* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        Template.Append("項目名=直接工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=直接工事費;規格編集=;数量編集=-;単位編集=-;出力順=2")
        Template.Append("[改行]")
        ' Depth 0 is a top-level line and 1 is indented under it. Depth 2 appears only on 請負消費税.
        Template.Append("項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3")
        Template.Append("[改行]")
        ' The 集計 entries at orders 4 to 7 are all hidden and at depth 1. Their 積上 counterparts are
        ' visible and labelled: 工場製作費 at order 3 and 支給品費 at order 8.
        Template.Append("項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4")
        Template.Append("[改行]")
        Template.Append("項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5")
        Template.Append("[改行]")
        ' Item names with half-width katakana are distinct strings from their full-width forms and
        ' must be kept character for character.
        Template.Append("項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6")
        Template.Append("[改行]")
        Template.Append("項目名=支給品費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7")
        Template.Append("[改行]")
        Template.Append("項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=8")
        Template.Append("[改行]")
        ' The three 処分費 entries at orders 9 to 11 are hidden. The visible 処分費積上 comes much later,
        ' at order 48.
        Template.Append("項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9")
        Template.Append("[改行]")
        Template.Append("項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=10")
        Template.Append("[改行]")
        Template.Append("項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11")
        Template.Append("[改行]")
        Template.Append("項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=-;単位編集=-;出力順=12")
        Template.Append("[改行]")
        ' 回航･えい航費積上 and 運搬費積上 both use order 13, so only their append order separates them.
        Template.Append("項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=回航･えい航費;規格編集=;数量編集=-;単位編集=-;出力順=13")
        Template.Append("[改行]")
        Template.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=運搬費;規格編集=;数量編集=-;単位編集=-;出力順=13")
        Template.Append("[改行]")
        Template.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=準備費;規格編集=;数量編集=-;単位編集=-;出力順=14")
        Template.Append("[改行]")
        ' No entry uses order 15. 準備費積上 at 14 is followed directly by 安全費積上 at 16, so order
        ' numbers here do not have to be contiguous.
        Template.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=安全費;規格編集=;数量編集=-;単位編集=-;出力順=16")
        Template.Append("[改行]")
        Template.Append("項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=役務費;規格編集=;数量編集=-;単位編集=-;出力順=17")
        Template.Append("[改行]")
        Template.Append("項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=-;単位編集=-;出力順=18")
        Template.Append("[改行]")
        ' Unlike its 積上 neighbours, this entry has no label and leaves 数量編集 and 単位編集 empty instead
        ' of "-".
        Template.Append("項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19")
        Template.Append("[改行]")
        Template.Append("項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=営繕費;規格編集=;数量編集=-;単位編集=-;出力順=20")
        Template.Append("[改行]")
        Template.Append("項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=中止現場維持費;規格編集=;数量編集=-;単位編集=-;出力順=21")
        Template.Append("[改行]")
        Template.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=ｲﾒｰｼﾞｱｯﾌﾟ経費;規格編集=;数量編集=-;単位編集=-;出力順=22")
        Template.Append("[改行]")
        ' Here 現場環境改善費率分 sits at depth 1. Get帳票Template経費情報_治山林道 puts the same item at depth 0
        ' with the same order 22.
        Template.Append("項目名=現場環境改善費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=現場環境改善費;規格編集=;数量編集=-;単位編集=-;出力順=22")
        Template.Append("[改行]")
        Template.Append("項目名=（現場環境改善費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=22")
        Template.Append("[改行]")
        ' This hidden depth-0 total carries its own label, but 出力 is False.
        Template.Append("項目名=共通仮設費積上合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費積上合計;規格編集=;数量編集=;単位編集=;出力順=23")
        Template.Append("[改行]")
        ' This entry and the three after it, at orders 24 to 27, are hidden depth-1 entries with
        ' no label. Together with （現場環境改善費率対象外） at order 22 they form the five 率対象外 entries.
        Template.Append("項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=24")
        Template.Append("[改行]")
        Template.Append("項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=25")
        Template.Append("[改行]")
        Template.Append("項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=26")
        Template.Append("[改行]")
        Template.Append("項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        Template.Append("[改行]")
        ' The two entries 共通仮設費率額 and 共通仮設費率分 share the label 共通仮設費（率分） and order 28.
        Template.Append("項目名=共通仮設費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費（率分）;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        Template.Append("[改行]")
        Template.Append("項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費（率分）;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        Template.Append("[改行]")
        ' This hidden depth-1 total shares the label and order 28 with the two visible entries
        ' above. Get帳票Template経費情報_治山林道 spells the same label 共通仮設費率分 without the brackets.
        Template.Append("項目名=共通仮設費率額合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=共通仮設費（率分）;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        Template.Append("[改行]")
        ' This is the only entry that sets 規格編集 to "-" while leaving 数量編集 and 単位編集 empty.
        Template.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=29")
        Template.Append("[改行]")
        Template.Append("項目名=共通仮設費合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費計;規格編集=;数量編集=-;単位編集=-;出力順=30")
        Template.Append("[改行]")
        ' 共通仮設費合計 and 共通仮設費計 share order 30. Only 共通仮設費合計 carries the label 共通仮設費計, while in
        ' Get帳票Template経費情報_治山林道 both entries carry it.
        Template.Append("項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=30")
        Template.Append("[改行]")
        Template.Append("項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31")
        Template.Append("[改行]")
        ' 純工事費 leaves 名称編集 empty here, where Get帳票Template経費情報_治山林道 uses （純工事費）. 架設工事原価 and 工事原価
        ' at order 38 follow the same pattern.
        Template.Append("項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=32")
        Template.Append("[改行]")
        ' The factory subtotals 工場純工事費 at 33 and 工場製作原価 at 39 are hidden, while 工場間接労務費 at 31 and
        ' 工場管理費 at 36 are visible.
        Template.Append("項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=33")
        Template.Append("[改行]")
        Template.Append("項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34")
        Template.Append("[改行]")
        Template.Append("項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35")
        Template.Append("[改行]")
        ' 現場管理費 and the hidden 現場管理費計 share order 35.
        Template.Append("項目名=現場管理費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35")
        Template.Append("[改行]")
        Template.Append("項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=36")
        Template.Append("[改行]")
        Template.Append("項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=37")
        Template.Append("[改行]")
        Template.Append("項目名=架設工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=38")
        Template.Append("[改行]")
        ' 架設工事原価 and 工事原価 share order 38, and both are visible.
        Template.Append("項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=38")
        Template.Append("[改行]")
        Template.Append("項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=39")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=40")
        Template.Append("[改行]")
        ' Both 一般管理費 rate entries are labelled 一般管理費等 at order 41. Get帳票Template経費情報_治山林道 labels
        ' them 一般管理費率分.
        Template.Append("項目名=一般管理費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費等;規格編集=-;数量編集=-;単位編集=-;出力順=41")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費等;規格編集=-;数量編集=-;単位編集=-;出力順=41")
        Template.Append("[改行]")
        Template.Append("項目名=契約保証費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=42")
        Template.Append("[改行]")
        ' These three names differ only in the wording and in full-width versus half-width
        ' parentheses. Each spelling is a separate item name, so none can be dropped as a
        ' duplicate of another.
        Template.Append("項目名=一般管理費(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理費等（契約保証費含む）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理費等(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        Template.Append("[改行]")
        ' The entries at orders 44, 45 and 46 each get their own order but reuse the label 一般管理費計,
        ' as the three spellings at 43 do. Six entries in all carry that label.
        Template.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=44")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=45")
        Template.Append("[改行]")
        Template.Append("項目名=一般管理計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=46")
        Template.Append("[改行]")
        Template.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=47")
        Template.Append("[改行]")
        ' 処分費積上 at 48 and ｽｸﾗｯﾌﾟ積上 at 49 are visible. Their 集計 or plain counterparts earlier in
        ' the list are hidden.
        Template.Append("項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=48")
        Template.Append("[改行]")
        Template.Append("項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=49")
        Template.Append("[改行]")
        ' This entry has no trailing marker. The next block supplies it, so any entry inserted
        ' here needs its own leading "[改行]".
        Template.Append("項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=50")

        ' Combined estimate documents take the mode-dependent totals. A single document takes the
        ' fixed block in the Else branch.
        If Me.Is合算設計書 Then
            ' Both arms of this Select, and the Else branch of the If, append the same seven
            ' entries with the same labels and flags. For example, 工事合計 is labelled ＊＊請負工事費計＊＊
            ' whether Is合算設計書 is true or false and whatever the mode. So orders 51 to 57 never
            ' change here, unlike in Get帳票Template経費情報_治山林道, where mode 0 gives plain labels.
            Select Case _工事費計出力項目Mode
                Case Is = 0
                    ' Each branch must open with "[改行]" because the last common entry above ends
                    ' without one.
                    Template.Append("[改行]")
                    ' The orders continue from 50 without a gap, running from 51 to 57 in every
                    ' branch.
                    Template.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51")
                    Template.Append("[改行]")
                    ' 入札価格 and 設計入札差額 are hidden depth-1 entries in every branch. Only price, tax
                    ' and the two totals are visible.
                    Template.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
                    Template.Append("[改行]")
                    Template.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
                    Template.Append("[改行]")
                    Template.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=54")
                    Template.Append("[改行]")
                    Template.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55")
                    Template.Append("[改行]")
                    Template.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56")
                    Template.Append("[改行]")
                    Template.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")
                ' Any mode other than 0 lands here, and the result matches Case Is = 0 entry for
                ' entry.
                Case Else
                    Template.Append("[改行]")
                    Template.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51")
                    Template.Append("[改行]")
                    Template.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
                    Template.Append("[改行]")
                    Template.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
                    Template.Append("[改行]")
                    Template.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=54")
                    Template.Append("[改行]")
                    Template.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55")
                    Template.Append("[改行]")
                    Template.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56")
                    Template.Append("[改行]")
                    Template.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")
            End Select
        Else
            ' A single estimate gets the same block as both combined-estimate cases.
            Template.Append("[改行]")
            Template.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51")
            Template.Append("[改行]")
            Template.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
            Template.Append("[改行]")
            Template.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
            Template.Append("[改行]")
            Template.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=54")
            Template.Append("[改行]")
            Template.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55")
            Template.Append("[改行]")
            Template.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56")
            Template.Append("[改行]")
            ' 契約保証費計 ends the totals at order 57. The reference entry below reuses 57.
            Template.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")
        End If

        ' These entries are emitted whatever the document type or mode.
        Template.Append("[改行]")
        ' This hidden reference entry repeats order 57, which 契約保証費計 also uses, and it carries a
        ' label although it is hidden.
        Template.Append("項目名=【参考】法定福利費概算額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=【参考】法定福利費概算額;規格編集=;数量編集=-;単位編集=-;出力順=57")
        Template.Append("[改行]")
        ' This entry has an empty item name and still occupies order 58.
        Template.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
        Template.Append("[改行]")
        ' The 請負 entries at orders 59 to 61 are all hidden and carry no label.
        Template.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
        Template.Append("[改行]")
        Template.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
        Template.Append("[改行]")
        Template.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
        Template.Append("[改行]")
        ' 合算工事価格 and 合算消費税 are emitted here with plain labels and again in the Select block below
        ' with starred labels. Both copies end up in the text.
        Template.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事価格;規格編集=;数量編集=-;単位編集=-;出力順=62")
        Template.Append("[改行]")
        ' This entry has no trailing marker of its own. The marker after it supplies the separator
        ' before the mode block. Both copies of 合算工事価格 and 合算消費税 have 出力=False.
        Template.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=消費税相当額;規格編集=;数量編集=-;単位編集=-;出力順=63")
        ' This marker separates the fixed entries from the mode block, so the first entry of each
        ' case must not add another one.
        Template.Append("[改行]")

        ' The two arms are identical, so the mode has no effect on this block. All four 合算 entries
        ' are hidden in both arms. In Get帳票Template経費情報_治山林道, three of them are visible in mode 0
        ' and in its Case Else.
        Select Case _工事費計出力項目Mode
            Case Is = 0
                Template.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62")
                Template.Append("[改行]")
                Template.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63")
                Template.Append("[改行]")
                ' 合算工事合計 uses the plain label 請負工事費計, while the two entries above use starred
                ' labels.
                Template.Append("項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=請負工事費計;規格編集=;数量編集=-;単位編集=-;出力順=64")
                Template.Append("[改行]")
                ' Only this last entry carries the extra key 経費明細表示順機能=false. With no trailing
                ' marker, the whole string ends here.
                Template.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=契約保証費計;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")
            ' Apart from the case label, this arm is the same as Case Is = 0. A change made to one
            ' arm has to be copied to the other to keep them identical.
            Case Else
                Template.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62")
                Template.Append("[改行]")
                Template.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63")
                Template.Append("[改行]")
                Template.Append("項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=請負工事費計;規格編集=;数量編集=-;単位編集=-;出力順=64")
                Template.Append("[改行]")
                ' As in Case Is = 0, this is the last entry of the whole template and the only one
                ' in this arm with the extra 経費明細表示順機能 key.
                Template.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=契約保証費計;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")
        End Select

        ' The result is a single string with no real line breaks. A caller splitting it must split
        ' on "[改行]" and then on ";" and "=".
        Return Template.ToString()
    End Function

End Class
