' Supplies the built-in Hiroshima breakdown-sheet template and drives the Hiroshima tab of this
' print window. When `_HirosimaUtiwakeData` already exists, the template comes from that object;
' otherwise a default `TemplateProperty` is assembled from fixed semicolon-delimited strings.
' `_HirosimaUtiwakeData` is the state the three methods share: the template builder creates it if
' absent, and the cell updater reads its `帳票種類` to choose a sheet layout. Showing or hiding the
' Hiroshima tab swaps it with the normal view grid by exchanging both visibility and row heights.
Imports System.Windows.Controls.Primitives
Imports GrapeCity.Windows.SpreadGrid
Imports System.Text
Imports GrapeCity.Windows.SpreadGrid.Input
Imports atcl = H2.AppConfigReader.AppSettings
Imports H2.Resources
Imports SkClasses.Common
Imports SkClasses.Common.MathRoundUtil
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkConst
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Gakusyu.GakusyuWin
Imports GrapeCity.Windows.SpreadGrid.Annotation

Partial Public Class H2_Insatu
    Inherits System.Windows.Window


    ''' <summary>
    ''' 特殊帳票として組み込むテンプレートを返す
    ''' </summary>
    ''' <returns></returns>
    Private Function GetTemplateHiroshimaUtiwake() As TemplateProperty
        ' When the breakdown data object exists, its own `Get帳票Template` for the current `帳票種類` is
        ' the result and nothing below runs. The default path below creates that object, so a
        ' second call after a successful default build always takes this branch.
        If _HirosimaUtiwakeData IsNot Nothing Then
            GetTemplateHiroshimaUtiwake = _HirosimaUtiwakeData.Get帳票Template(_HirosimaUtiwakeData.帳票種類)
        Else
            ' Default path: the template is filled field by field inside the Try, so an exception
            ' midway still returns a partly filled template.
            Dim myTemplate As TemplateProperty = New TemplateProperty
            Try
                Dim stringMath As SkClasses.Common.SkStringMath.SkStringMath = New SkClasses.Common.SkStringMath.SkStringMath
                Dim stringData As SkClasses.Common.SkStringMath.SkStringData = New SkClasses.Common.SkStringMath.SkStringData
                Dim dic As SkClasses.Common.Dictionary
                dic = New SkClasses.Common.Dictionary

                ' Expense-detail definition, one record per item. Records are joined by the
                ' literal token `[改行]`, and each record holds `key=value` pairs separated by `;`.
                ' `出力` decides whether the row prints, `階層の深さ` is its nesting level, `名称編集` and
                ' similar keys give replacement text (empty leaves the item as is), and `出力順`
                ' orders the rows.
                Dim wk経費項目名 As StringBuilder = New StringBuilder()
                ' Root record for expenses, at depth 0 with `出力順` 0, marked not to print.
                wk経費項目名.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=直接工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=本 工 事 費;規格編集=;数量編集=;単位編集=;出力順=1")
                wk経費項目名.Append("[改行]")
                ' The direct-cost summary row prints with quantity 1 and unit 式 forced, unlike
                ' most rows, which leave quantity and unit empty.
                wk経費項目名.Append("項目名=直接工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *直接工事費* *;規格編集=;数量編集=1;単位編集=式;出力順=2")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=支給品費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=8")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=10")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=12")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=運搬費;規格編集=;数量編集=;単位編集=;出力順=13")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=準備費;規格編集=;数量編集=;単位編集=;出力順=14")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=;単位編集=;出力順=15")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=安全費;規格編集=;数量編集=;単位編集=;出力順=16")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=役務費;規格編集=;数量編集=;単位編集=;出力順=17")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=;単位編集=;出力順=18")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=営繕費;規格編集=;数量編集=;単位編集=;出力順=20")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=ｲﾒｰｼﾞｱｯﾌﾟ経費;規格編集=;数量編集=;単位編集=;出力順=21")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=中止現場維持費;規格編集=;数量編集=;単位編集=;出力順=22")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=共通仮設費積上合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *共通仮設費積上合計* *;規格編集=;数量編集=;単位編集=;出力順=23")
                wk経費項目名.Append("[改行]")
                ' The four parenthesised rate-exclusion items are all depth 1 and never print
                ' (`出力=False`).
                wk経費項目名.Append("項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=24")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=25")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=26")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=共通仮設費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=;単位編集=;出力順=28")
                wk経費項目名.Append("[改行]")
                ' `共通仮設費率額` and this record share `出力順` 28 and the same display name. The same
                ' pairing recurs at orders 30 and 41, so alternative item names map onto one
                ' printed position.
                wk経費項目名.Append("項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=;単位編集=;出力順=28")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=29")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=共通仮設費合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *共通仮設費計* *;規格編集=;数量編集=;単位編集=;出力順=30")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *共通仮設費計* *;規格編集=;数量編集=;単位編集=;出力順=30")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *純工事費* *;規格編集=;数量編集=;単位編集=;出力順=32")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=33")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=35")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=36")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=37")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事原価* *;規格編集=;数量編集=;単位編集=;出力順=38")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=39")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=40")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=41")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=41")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=契約保証費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=42")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=;単位編集=;出力順=43")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=;単位編集=;出力順=44")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=;単位編集=;出力順=45")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=一般管理計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=;単位編集=;出力順=46")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=47")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=48")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=49")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=50")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事価格* *;規格編集=;数量編集=;単位編集=;出力順=51")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=52")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=53")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=;単位編集=;出力順=54")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事費計* *;規格編集=;数量編集=;単位編集=;出力順=55")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事費計* *;規格編集=;数量編集=;単位編集=;出力順=56")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=契約保証費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *契約保証費計* *;規格編集=;数量編集=;単位編集=;出力順=57")
                wk経費項目名.Append("[改行]")
                ' A record with an empty `項目名` still takes `出力順` 58 and is hidden.
                wk経費項目名.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
                wk経費項目名.Append("[改行]")
                ' The only record at depth 2, nested under the contract-amount rows, and hidden.
                wk経費項目名.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=合算工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事価格* *;規格編集=;数量編集=;単位編集=;出力順=62")
                wk経費項目名.Append("[改行]")
                wk経費項目名.Append("項目名=合算消費税;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *消費税相当額* *;規格編集=;数量編集=;単位編集=;出力順=63")
                wk経費項目名.Append("[改行]")
                ' The combined-total rows put `-` in quantity and unit instead of leaving them
                ' empty.
                wk経費項目名.Append("項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *工事費計* *;規格編集=;数量編集=-;単位編集=-;出力順=64")
                wk経費項目名.Append("[改行]")
                ' The last record has no trailing `[改行]` and carries an extra key,
                ' `経費明細表示順機能=false`, in addition to the common set.
                wk経費項目名.Append("項目名=合算契約保証費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=* *契約保証費計* *;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")

                With myTemplate
                    ' Identity fields of the built-in template; `帳票種類` is stored as the string
                    ' "1".
                    .テンプレートID = "標準0234広島新様式内訳書"
                    .テンプレート名 = "広島新様式内訳書"
                    .管理区分 = "標準"
                    .帳票種類 = CStr(1)
                    .対象表 = ""

                    .出力 = "True"
                    .備考 = ""
                    .社内備考 = ""
                    ' Header cell bindings, one `[改行]`-terminated record each: source section,
                    ' table ID and field name, the target `座標` as two colon-separated numbers, and
                    ' the sheet number.
                    .設定情報 = "セクション=基本情報;テーブルID=20;フィールド名=工事場所1;項目名=工事場所1;項目値=;出力指定=True;座標=5:14;型=;エクセルシート番号=1[改行]" &
                              "セクション=基本情報;テーブルID=20;フィールド名=工事名1;項目名=工事名1;項目値=;出力指定=True;座標=5:13;型=;エクセルシート番号=1[改行]" &
                              "セクション=環境設定;テーブルID=20;フィールド名=出力会社名;項目名=出力会社名;項目値=;出力指定=True;座標=11:6;型=;エクセルシート番号=1[改行]"
                    ' Option string in the same `key=value;` form. The direct-cost and expense
                    ' stacking levels and the zero-amount and memo options are appended below, so
                    ' the string must keep ending with `;`.
                    .定義情報 = "経費明細の出力=True;" &
                              "運転単価表を除いて出力する=False;" &
                              "指定文字を名称に含む行を非表示=;" &
                              "指定文字に一致の名称行を非表示=;" &
                              "経費率式を出力する=False;" &
                              "工事費単位で改ページする=False;" &
                              "開始ページ=;" &
                              "出力範囲1=A1:M21;開始レコード1=1;終了レコード1=1;明細当行数1=1;" &
                              "出力範囲2=;開始レコード2=;終了レコード2=;明細当行数2=;" &
                              "出力範囲3=;開始レコード3=;終了レコード3=;明細当行数3=;" &
                              "出力順=階層順;"

                    ' The same level rule is applied twice, once for direct costs and once for
                    ' expenses. An explicit setting wins; otherwise 東広島市工事価格内訳書 and 用途指定なしの内訳書 use
                    ' 4, 福山市水道 uses 2, and every other type asks `Get帳票出力レベル表示`.
                    Dim wk種類 As 広島県内訳書種類
                    ' On this path the field is still Nothing, so this condition holds and the
                    ' object is created here. Later lines in the method dereference it without
                    ' checking again.
                    If _HirosimaUtiwakeData Is Nothing OrElse _HirosimaUtiwakeData.Get設定値("直工積上レベル") = "" Then
                        ' Assigning the class field, not a local, is what makes later calls take
                        ' the delegating branch at the top.
                        If _HirosimaUtiwakeData Is Nothing Then _HirosimaUtiwakeData = New H2_HiroshimaUtiwake
                        wk種類 = _HirosimaUtiwakeData.帳票種類
                        Select Case wk種類

                            Case 広島県内訳書種類.東広島市工事価格内訳書,
                                 広島県内訳書種類.用途指定なしの内訳書
                                .定義情報 = .定義情報 & "直工積上レベル=4;"

                            Case 広島県内訳書種類.福山市水道
                                .定義情報 = .定義情報 & "直工積上レベル=2;"

                            Case Else
                                ' `False` selects the direct-cost variant of the level display;
                                ' the expense block passes `True`.
                                .定義情報 = .定義情報 & String.Format("直工積上レベル={0};", _HirosimaUtiwakeData.Get帳票出力レベル表示(False))

                        End Select
                    Else
                        .定義情報 = .定義情報 & "直工積上レベル=" & _HirosimaUtiwakeData.Get設定値("直工積上レベル") & ";"
                    End If

                    ' By now the field has been created, so this test depends on whether `経費積上レベル`
                    ' returns an empty setting.
                    If _HirosimaUtiwakeData Is Nothing OrElse _HirosimaUtiwakeData.Get設定値("経費積上レベル") = "" Then
                        ' Reads `帳票種類` from the instance created above; the `Is Nothing` half of
                        ' the condition cannot be true here.
                        wk種類 = _HirosimaUtiwakeData.帳票種類
                        Select Case wk種類

                            Case 広島県内訳書種類.東広島市工事価格内訳書,
                                 広島県内訳書種類.用途指定なしの内訳書
                                .定義情報 = .定義情報 & "経費積上レベル=4;"

                            Case 広島県内訳書種類.福山市水道
                                .定義情報 = .定義情報 & "経費積上レベル=2;"

                            Case Else
                                ' Expense level for the remaining types, e.g. a type outside the
                                ' three named ones yields `経費積上レベル=<value>;` from
                                ' `Get帳票出力レベル表示(True)`.
                                .定義情報 = .定義情報 & String.Format("経費積上レベル={0};", _HirosimaUtiwakeData.Get帳票出力レベル表示(True))

                        End Select
                    Else
                        .定義情報 = .定義情報 & "経費積上レベル=" & _HirosimaUtiwakeData.Get設定値("経費積上レベル") & ";"
                    End If


                    ' Defaults when a setting is empty: zero-amount direct-cost rows print except
                    ' where quantity is 0, zero-amount expense rows do not print, and memo rows
                    ' are off. A non-empty stored setting is copied verbatim instead.
                    If _HirosimaUtiwakeData Is Nothing OrElse _HirosimaUtiwakeData.Get設定値("直接工事費金額0円行の出力") = "" Then
                        .定義情報 = .定義情報 & "直接工事費金額0円行の出力=出力する(数量0は出力しない);"
                    Else
                        .定義情報 = .定義情報 & "直接工事費金額0円行の出力=" & _HirosimaUtiwakeData.Get設定値("直接工事費金額0円行の出力") & ";"
                    End If
                    If _HirosimaUtiwakeData Is Nothing OrElse _HirosimaUtiwakeData.Get設定値("経費明細金額0円行の出力") = "" Then
                        .定義情報 = .定義情報 & "経費明細金額0円行の出力=出力しない;"
                    Else
                        .定義情報 = .定義情報 & "経費明細金額0円行の出力=" & _HirosimaUtiwakeData.Get設定値("経費明細金額0円行の出力") & ";"
                    End If
                    If _HirosimaUtiwakeData Is Nothing OrElse _HirosimaUtiwakeData.Get設定値("メモ行の出力") = "" Then
                        .定義情報 = .定義情報 & "メモ行の出力=False;"
                    Else
                        .定義情報 = .定義情報 & "メモ行の出力=" & _HirosimaUtiwakeData.Get設定値("メモ行の出力") & ";"
                    End If


                    ' Output ranges and record bounds are set as separate properties. Only set 1
                    ' is populated; sets 2 and 3 stay empty strings, matching the empty 出力範囲2/3
                    ' keys in the option string.
                    .出力範囲1 = "A1:Z10"
                    .出力範囲2 = ""
                    .出力範囲3 = ""
                    .Excel出力列 = ""
                    .開始レコード1 = "1"
                    .終了レコード1 = "1"
                    .明細当行数1 = CStr(1)
                    .開始レコード2 = ""
                    .終了レコード2 = ""
                    .明細当行数2 = ""
                    .開始レコード3 = ""
                    .終了レコード3 = ""
                    .明細当行数3 = ""

                    ' The Hiroshima-city expense layout is used only when its generator returns
                    ' text. If it returns Nothing or "", the default record list built above is
                    ' used instead, so `経費明細情報` is never left empty on this path.
                    If _HirosimaUtiwakeData.Is広島市経費区分出力 Then
                        .経費明細情報 = GetHiroshimaUtiwakeKeihiHiroshimashi()
                        If String.IsNullOrEmpty(.経費明細情報) Then
                            .経費明細情報 = wk経費項目名.ToString()
                        End If
                    Else
                        .経費明細情報 = wk経費項目名.ToString()
                    End If
                End With
            Catch ex As Exception
                ' Failures are only logged as warnings to both the event log and the file log; the
                ' caller still receives the template as filled up to the point of failure.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            End Try
            ' Returns the template even after a caught exception, so callers cannot tell a partial
            ' build from a complete one.
            GetTemplateHiroshimaUtiwake = myTemplate
        End If
    End Function

    ''' <summary>
    ''' 広島県用内訳書タブの表示・非表示を切り替える
    ''' </summary>
    Private Sub HiroshimaUtiwakeVisibleChange(bln表示 As Boolean)
        'True -> 表示
        If bln表示 = True Then
            ' Acts only when the state actually changes, so repeated calls with the same flag do
            ' nothing. Showing the Hiroshima grid collapses the view grid and gives the Hiroshima
            ' row all the star height while the view row drops to 0.
            If Grid_HiroshimaUtiwake.Visibility = Windows.Visibility.Collapsed Then
                Grid_HiroshimaUtiwake.Visibility = Windows.Visibility.Visible
                Grid_View.Visibility = Windows.Visibility.Collapsed
                RowDefinition_View.Height = New GridLength(0)
                RowDefinition_Hiroshima.Height = New GridLength(1, GridUnitType.Star)
            End If
        Else
            ' The reverse swap: the view grid and its row regain the star height and the Hiroshima
            ' row is set to 0, so the two rows never share space.
            If Grid_HiroshimaUtiwake.Visibility = Windows.Visibility.Visible Then
                Grid_HiroshimaUtiwake.Visibility = Windows.Visibility.Collapsed
                Grid_View.Visibility = Windows.Visibility.Visible
                RowDefinition_View.Height = New GridLength(1, GridUnitType.Star)
                RowDefinition_Hiroshima.Height = New GridLength(0)
            End If
        End If

    End Sub
    ''' <summary>
    ''' 広島：内訳書種類を入れると値を変更する
    ''' </summary>
    ''' <param name="KomokuName"></param>
    ''' <param name="KomokuValue"></param>
    Private Sub GcSS_Hiroshima00_KomokuValueKoshin(KomokuName As String, KomokuValue As String)
        ' Writes one header value into the `GcSS_Hiroshima00` sheet. The cell is chosen from the
        ' item name and the current `帳票種類`, because the sheet layout differs by breakdown type.
        ' Requires `_HirosimaUtiwakeData` to be set before the call.
        Dim iCol As Integer
        Dim iRow As Integer
        Select Case _HirosimaUtiwakeData.帳票種類
            ' Layout used by 福山市水道, 東広島市工事価格内訳書 and 用途指定なし: e.g. `工事名1` goes to row 7, column 6.
            ' This layout also has cells for the address and name.
            Case 広島県内訳書種類.福山市水道,
                 広島県内訳書種類.東広島市工事価格内訳書, 広島県内訳書種類.用途指定なしの内訳書
                Select Case KomokuName
                    Case "出力会社名"
                        iRow = 4
                        iCol = 13
                    Case "出力住所"
                        iRow = 3
                        iCol = 13
                    Case "出力氏名"
                        iRow = 6
                        iCol = 13
                    Case "工事名1"
                        iRow = 7
                        iCol = 6
                    Case "工事場所1"
                        iRow = 8
                        iCol = 6
                    ' Any other item name leaves the sheet untouched, including the active cell.
                    Case Else
                        Exit Sub
                End Select
                ' The target cell is made active before the edit, so `BeginEdit` and
                ' `CommitCellEdit` operate on it rather than on whatever cell was active before.
                GcSS_Hiroshima00.ActiveCellPosition = New CellPosition(iRow, iCol)
                ' The edit cycle runs only when the text differs; an equal value causes no
                ' begin/commit.
                If GcSS_Hiroshima00.Cells(iRow, iCol).Text <> KomokuValue Then
                    GcSS_Hiroshima00.BeginEdit()
                    GcSS_Hiroshima00.Cells(iRow, iCol).Text = KomokuValue
                    GcSS_Hiroshima00.CommitCellEdit(True)
                End If
            ' Layout for every other breakdown type, which supports only company name, work name
            ' and work place. For example, `出力会社名` goes to row 6, column 11.
            Case Else
                Select Case KomokuName
                    Case "出力会社名"
                        iRow = 6
                        iCol = 11
                    Case "工事名1"
                        iRow = 6
                        iCol = 5
                    Case "工事場所1"
                        iRow = 8
                        iCol = 5
                    ' Here `出力住所` and `出力氏名` have no cell, so they fall through to this exit
                    ' without writing.
                    Case Else
                        Exit Sub
                End Select
                GcSS_Hiroshima00.ActiveCellPosition = New CellPosition(iRow, iCol)
                If GcSS_Hiroshima00.Cells(iRow, iCol).Text <> KomokuValue Then
                    GcSS_Hiroshima00.BeginEdit()
                    GcSS_Hiroshima00.Cells(iRow, iCol).Text = KomokuValue
                    GcSS_Hiroshima00.CommitCellEdit(True)
                End If
        End Select
    End Sub


End Class
