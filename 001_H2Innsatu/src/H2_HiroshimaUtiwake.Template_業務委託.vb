' Supplies the cost-section layout for the itemized estimate report as text templates, one for
' civil and one for building consignment work, and keeps two lookups for factory-fabrication cost
' breakdown rows. Each template is a chain of records joined by the literal token [改行], and each
' record is a set of semicolon-separated key=value pairs. The pairs give the item name, whether it
' is printed, its detail type, its depth, its edit overrides and its output order. The indexed
' property stores a print flag per cost number, Add明細ユーザー集計区分工場製作費明細 registers hierarchy IDs, and
' Is工場製作費明細 later tests them. Both dictionaries are created lazily, so any read before a write
' returns False. A separate collection class holds estimate detail rows together with a company
' number and name.
Imports System.Windows.Controls

Imports H2.Innsatu.H2_InnsatuMain

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.WPF
Imports SkClasses.WPF.Collections

Partial Public Class H2_HiroshimaUtiwake

#Region "経費計算順設定"
#End Region

#Region "帳票テンプレート方法"

    ''' <summary>
    ''' 帳票テンプレートを設定（積算内訳書）：業務委託土木
    ''' </summary>
    ''' <returns></returns>
    Public Function Get帳票Template経費情報_業務委託土木() As String
        ' The result starts empty but is returned only after the builder finishes, because any
        ' exception is rethrown rather than swallowed.
        Dim strReturn As String = $""
        Dim sb As New Text.StringBuilder
        Try
            ' Unlike the building template, this one begins with the separator token, so the text
            ' before that first token is empty.
            sb.Append("[改行]")
            ' The first two records use their own detail types (経費明細ルート1, 直工ルート1) and every later
            ' record uses 経費明細. 直接工事費 therefore appears twice and is told apart only by 明細種別, so
            ' 項目名 alone is not a unique key.
            sb.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=0")
            sb.Append("[改行]")
            sb.Append("項目名=直接工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=1")
            sb.Append("[改行]")
            ' 出力順 groups records rather than numbering each one: every top-level subtotal from
            ' here through 直接調査費 shares 2, and the breakdown items that follow all share 10.
            sb.Append("項目名=直接工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=設計業務;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *設計業務* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=地質調査委託費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *地質調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=用地調査委託費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *用地調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=解析等調査;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *解析等調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=直工合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *用地調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=直接人件費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接人件費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=直接作業費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接作業費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=人件費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *人件費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=直接調査費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=2")
            sb.Append("[改行]")
            ' From here the records have 階層の深さ=1, one level below the depth-0 totals. Variants
            ' ending in 積上 or carrying 率分 reuse the 名称編集 of their base item; for example, 安全費積上,
            ' 安全費, 安全費(積上) and 安全費(率分) all print as * *安全費* *.
            sb.Append("項目名=電子成果品作成費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *電子成果品作成費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=電子成果品作成費（率分）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *電子成果品作成費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=材料費等積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *材料費等* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=材料費等;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *材料費等* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=材料費等(率計算);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *材料費等(率計算)* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=旅費交通費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *旅費交通費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=旅費交通費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *旅費交通費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            ' Both spellings of this item use the unspaced 名称編集 *電子計算機使用料及器具損料*, unlike the spaced
            ' * *…* * pattern on most other records.
            sb.Append("項目名=電子計算機使用料及び器具損料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=*電子計算機使用料及器具損料*;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=電子計算機使用料及器具損料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=*電子計算機使用料及器具損料*;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *安全費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=安全費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *安全費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=安全費(積上);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *安全費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=安全費(率分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *安全費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=機械経費積積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=*機械経費*;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=機械経費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=*機械経費*;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *運搬費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=運搬費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *運搬費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *準備費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=準備費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *準備費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=仮設費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *仮設費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=仮設費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *仮設費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=借地料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *借地料* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=施工管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *施工管理費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=施工管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *施工管理費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=施工管理費(率分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *施工管理費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            sb.Append("項目名=営繕費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *営繕費* *;規格編集=;数量編集=-;単位編集=-;出力順=10")
            sb.Append("[改行]")
            ' The depth-0 totals at 出力順 20 come after the depth-1 breakdown group at 10, and the
            ' later summaries step through 22, 25, 30, 40 and 43–46.
            sb.Append("項目名=直接経費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接経費* *;規格編集=;数量編集=-;単位編集=-;出力順=20")
            sb.Append("[改行]")
            sb.Append("項目名=間接作業費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *間接作業費* *;規格編集=;数量編集=-;単位編集=-;出力順=20")
            sb.Append("[改行]")
            sb.Append("項目名=間接調査費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *間接調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=20")
            sb.Append("[改行]")
            ' Records with 出力=False stay in the template, so the item is still listed with an
            ' output order even though it is not printed.
            sb.Append("項目名=共通仮設費積上合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *共通仮設費* *;規格編集=;数量編集=-;単位編集=-;出力順=22")
            sb.Append("[改行]")
            sb.Append("項目名=直接原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接原価* *;規格編集=;数量編集=-;単位編集=-;出力順=25")
            sb.Append("[改行]")
            sb.Append("項目名=直接測量費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接測量費* *;規格編集=;数量編集=-;単位編集=-;出力順=25")
            sb.Append("[改行]")
            sb.Append("項目名=純調査費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *純調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=25")
            sb.Append("[改行]")
            sb.Append("項目名=その他原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *その他原価* *;規格編集=;数量編集=-;単位編集=-;出力順=30")
            sb.Append("[改行]")
            sb.Append("項目名=諸経費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *諸経費* *;規格編集=;数量編集=-;単位編集=-;出力順=30")
            sb.Append("[改行]")
            sb.Append("項目名=業務原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務原価* *;規格編集=;数量編集=-;単位編集=-;出力順=40")
            sb.Append("[改行]")
            ' The administrative-cost records set 規格編集 to -, while most other records leave it
            ' empty.
            sb.Append("項目名=一般管理費(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般管理費* *;規格編集=-;数量編集=-;単位編集=-;出力順=43")
            sb.Append("[改行]")
            sb.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般管理費* *;規格編集=-;数量編集=-;単位編集=-;出力順=44")
            sb.Append("[改行]")
            sb.Append("項目名=一般管理費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般管理費* *;規格編集=-;数量編集=-;単位編集=-;出力順=45")
            sb.Append("[改行]")
            sb.Append("項目名=一般管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般管理費* *;規格編集=-;数量編集=-;単位編集=-;出力順=46")
            sb.Append("[改行]")
            ' The full-width and half-width parenthesis spellings of this name are separate
            ' records, both at 出力順=43, and their 名称編集 is the plain text 一般管理費計 rather than a * *…*
            ' * pattern. Records are not appended in ascending 出力順: this 43 follows the 46 just
            ' before it.
            sb.Append("項目名=一般管理費等（契約保証費含む）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
            sb.Append("[改行]")
            sb.Append("項目名=一般管理費等(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
            sb.Append("[改行]")
            ' The three 対象外 records and 一般合計 all share 出力順=49, and none of them is printed.
            sb.Append("項目名=（その他原価対象外）;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *その他原価* *;規格編集=;数量編集=-;単位編集=-;出力順=49")
            sb.Append("[改行]")
            sb.Append("項目名=（一般管理費対象外）;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *その他原価* *;規格編集=;数量編集=-;単位編集=-;出力順=49")
            sb.Append("[改行]")
            sb.Append("項目名=（諸経費対象外）;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=49")
            sb.Append("[改行]")
            sb.Append("項目名=一般合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般管理費* *;規格編集=-;数量編集=-;単位編集=-;出力順=49")
            sb.Append("[改行]")
            sb.Append("項目名=その他設計費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *その他設計費* *;規格編集=;数量編集=-;単位編集=-;出力順=50")
            sb.Append("[改行]")
            sb.Append("項目名=その他測量費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *その他測量費* *;規格編集=;数量編集=-;単位編集=-;出力順=50")
            sb.Append("[改行]")
            sb.Append("項目名=その他地質調査費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *その他地質調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=50")
            sb.Append("[改行]")
            sb.Append("項目名=その他解析等調査費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *その他解析等調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=50")
            sb.Append("[改行]")
            sb.Append("項目名=その他用地調査費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=* *その他用地調査費* *;規格編集=;数量編集=-;単位編集=-;出力順=50")
            sb.Append("[改行]")
            ' The price records for each kind of work share 51 and the fee totals below share 55,
            ' so each alternative for a category sits at the same output position.
            sb.Append("項目名=業務価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務価格* *;規格編集=;数量編集=-;単位編集=-;出力順=51")
            sb.Append("[改行]")
            sb.Append("項目名=測量業務価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *測量業務価格* *;規格編集=;数量編集=-;単位編集=-;出力順=51")
            sb.Append("[改行]")
            sb.Append("項目名=一般調査業務価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *一般調査業務価格* *;規格編集=;数量編集=-;単位編集=-;出力順=51")
            sb.Append("[改行]")
            sb.Append("項目名=解析等調査業務価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *解析等調査業務価格* *;規格編集=;数量編集=-;単位編集=-;出力順=51")
            sb.Append("[改行]")
            ' An empty 名称編集 means the record carries no display-name override.
            sb.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
            sb.Append("[改行]")
            sb.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
            sb.Append("[改行]")
            sb.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=-;単位編集=-;出力順=54")
            sb.Append("[改行]")
            sb.Append("項目名=消費税及び地方消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=-;単位編集=-;出力順=54")
            sb.Append("[改行]")
            sb.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務委託料* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=測量業務費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *測量業務費* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=地質調査業務費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *地質調査業務費* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=解析等調査委託費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *解析等調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=解析等調査業務費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *解析等調査委託費* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=業務費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務費計* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=業務費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務費計* *;規格編集=;数量編集=-;単位編集=-;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *契約保証費計* *;規格編集=;数量編集=-;単位編集=-;出力順=57")
            sb.Append("[改行]")
            ' This record has an empty 項目名 and sits unprinted at 出力順=58.
            sb.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=58")
            sb.Append("[改行]")
            sb.Append("項目名=【参考】法定福利費概算額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=【参考】法定福利費概算額;規格編集=;数量編集=-;単位編集=-;出力順=59")
            sb.Append("[改行]")
            sb.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=60")
            sb.Append("[改行]")
            ' 請負消費税 is the only record at depth 2, nested under the depth-1 contract records
            ' around it.
            sb.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=60")
            sb.Append("[改行]")
            sb.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=60")
            sb.Append("[改行]")
            sb.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務価格計* *;規格編集=;数量編集=-;単位編集=-;出力順=70")
            sb.Append("[改行]")
            sb.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=-;単位編集=-;出力順=71")
            sb.Append("[改行]")
            ' Of the three combined totals, this template prints only 合算工事合計, while the building
            ' template prints all three.
            sb.Append("項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務費計* *;規格編集=;数量編集=-;単位編集=-;出力順=72")
            sb.Append("[改行]")
            ' No separator precedes the next append, so both 経費明細表示順機能 pairs land on this final
            ' record, first false and then true.
            sb.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=73;経費明細表示順機能=false")
            sb.Append(";経費明細表示順機能=true")
            strReturn = sb.ToString
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, so callers
            ' see the failure unchanged.
            Throw
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' 帳票テンプレートを設定（積算内訳書）：業務委託建築
    ''' </summary>
    ''' <returns></returns>
    Public Function Get帳票Template経費情報_業務委託建築() As String
        Dim strReturn As String = $""
        Dim sb As New Text.StringBuilder
        Try
            ' This template has no leading separator and holds only a subset of the civil items:
            ' the direct cost, price, tax and contract totals, with no cost breakdown.
            sb.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
            sb.Append("[改行]")
            sb.Append("項目名=直接工事費;出力=False;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1")
            sb.Append("[改行]")
            ' Here 直接工事費 gets a fixed quantity of 1 and unit 式, whereas most other records in this
            ' template leave 数量編集 and 単位編集 empty rather than setting them to -.
            sb.Append("項目名=直接工事費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費* *;規格編集=;数量編集=1;単位編集=式;出力順=2")
            sb.Append("[改行]")
            sb.Append("項目名=業務価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務価格* *;規格編集=;数量編集=;単位編集=;出力順=51")
            sb.Append("[改行]")
            ' Empty-named records appear at 52, 58 and 61 among the named ones, and 入札価格 shares 52
            ' with this one.
            sb.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=52")
            sb.Append("[改行]")
            sb.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=52")
            sb.Append("[改行]")
            sb.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=53")
            sb.Append("[改行]")
            sb.Append("項目名=消費税相当額;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=;単位編集=;出力順=54")
            sb.Append("[改行]")
            sb.Append("項目名=工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事費計* *;規格編集=;数量編集=;単位編集=;出力順=55")
            sb.Append("[改行]")
            sb.Append("項目名=工事費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事費計* *;規格編集=;数量編集=;単位編集=;出力順=56")
            sb.Append("[改行]")
            sb.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *契約保証費計* *;規格編集=;数量編集=;単位編集=;出力順=57")
            sb.Append("[改行]")
            sb.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
            sb.Append("[改行]")
            sb.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
            sb.Append("[改行]")
            sb.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
            sb.Append("[改行]")
            sb.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
            sb.Append("[改行]")
            sb.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
            sb.Append("[改行]")
            sb.Append("項目名=合算工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務価格計* *;規格編集=;数量編集=;単位編集=;出力順=62")
            sb.Append("[改行]")
            sb.Append("項目名=合算消費税;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=;単位編集=;出力順=63")
            sb.Append("[改行]")
            ' Only this last record sets quantity and unit to -, and it is the only record in this
            ' template that carries 経費明細表示順機能=true.
            sb.Append("項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *業務費計* *;規格編集=;数量編集=-;単位編集=-;出力順=64;経費明細表示順機能=true")
            strReturn = sb.ToString
        Catch ex As Exception
            Throw
        End Try
        Return strReturn
    End Function

#End Region

#Region "項目出力有無"

#Region "工場製作費明細に明細IDを追加、Get"
    ''' <summary>
    ''' 明細ユーザー集計区分工場製作費
    ''' </summary>
    ''' <param name="int工事費No"></param>
    ''' <value>工場製作費の明細を出力するかをセットする、取得する</value>
    ''' <remarks></remarks>
    Default Public Property Has明細ユーザー集計区分工場製作費(int工事費No As Integer) As Boolean
        Get
            ' Both a missing dictionary and a missing key read as False. For example, after
            ' setting cost number 3 to True, number 3 reads True and number 4 reads False.
            Dim bln出力有無 As Boolean
            If _dic明細ユーザー集計区分工場製作費 Is Nothing Then
                bln出力有無 = False
            Else
                If _dic明細ユーザー集計区分工場製作費.ContainsKey(int工事費No) = True Then
                    bln出力有無 = _dic明細ユーザー集計区分工場製作費.Item(int工事費No)
                Else
                    bln出力有無 = False
                End If
            End If

            Return bln出力有無
        End Get
        Set(value As Boolean)
            ' The dictionary is created on first write, which is why the getter must tolerate
            ' Nothing.
            If _dic明細ユーザー集計区分工場製作費 Is Nothing Then
                _dic明細ユーザー集計区分工場製作費 = New Dictionary(Of Integer, Boolean)
            End If

            ' Writes act as an upsert: an existing key is overwritten, so Add never meets a
            ' duplicate key.
            If _dic明細ユーザー集計区分工場製作費.ContainsKey(int工事費No) = True Then
                _dic明細ユーザー集計区分工場製作費.Item(int工事費No) = value
            Else
                _dic明細ユーザー集計区分工場製作費.Add(int工事費No, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 工場製作費明細の階層IDを追加
    ''' </summary>
    ''' <param name="int階層ID">階層ID</param>
    ''' <remarks></remarks>
    Public Sub Add明細ユーザー集計区分工場製作費明細(int階層ID As Integer)
        ' The dictionary serves as a set of hierarchy IDs: every value stored is Nothing and only
        ' the keys matter.
        If _dic明細ユーザー集計区分工場製作費明細 Is Nothing Then
            _dic明細ユーザー集計区分工場製作費明細 = New Dictionary(Of Integer, Object)
            _dic明細ユーザー集計区分工場製作費明細.Clear()
        End If

        ' Duplicate IDs are skipped, so registering the same ID twice has no further effect.
        If _dic明細ユーザー集計区分工場製作費明細.ContainsKey(int階層ID) = False Then
            _dic明細ユーザー集計区分工場製作費明細.Add(int階層ID, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' 工場製作費明細かを返す
    ''' </summary>
    ''' <param name="int階層ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Is工場製作費明細(int階層ID As Integer) As Boolean
        Dim bln出力有無 As Boolean

        ' Until an ID has been registered, the dictionary is Nothing and every ID reads as not a
        ' factory-fabrication detail.
        If _dic明細ユーザー集計区分工場製作費明細 Is Nothing Then
            bln出力有無 = False
        Else
            ' Membership alone decides the answer, since the registered keys carry no meaningful
            ' value.
            bln出力有無 = _dic明細ユーザー集計区分工場製作費明細.ContainsKey(int階層ID)
        End If

        Return bln出力有無
    End Function
#End Region

#End Region

End Class

''' <summary>
''' Observable collection of Row_Sekisan_meisai rows that also records the company number and name
''' for the rows.
''' </summary>
Public Class Collection_Sekisan_meisai
    Inherits ItemPropertyChangedObservableCollection(Of Row_Sekisan_meisai)

#Region "プロパティー"
    Private _CompanyNo As Integer
    ''' <summary>
    ''' Plain stored value: the setter assigns the field and raises no change notification of its
    ''' own.
    ''' </summary>
    Public Property CompanyNo() As Integer
        Get
            Return _CompanyNo
        End Get
        Set(ByVal Value As Integer)
            _CompanyNo = Value
        End Set
    End Property

    Private _CompanyName As String
    ''' <summary>
    ''' Like CompanyNo, this is a plain stored value with no notification on change.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(Value As String)
            _CompanyName = Value
        End Set
    End Property
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Adds nothing beyond the base constructor, so CompanyNo starts at 0 and CompanyName at
    ''' Nothing until they are set.
    ''' </summary>
    Public Sub New()
        Call MyBase.New()
    End Sub

#End Region

End Class
