' Builds one template string of 経費 rows. Each row is a run of key=value pairs joined by
' semicolons, and rows are joined by the literal token "[改行]". The rows come in a fixed order: a
' fixed block, then total rows whose 名称編集 labels depend on Is合算設計書 and _工事費計出力項目Mode, then fixed
' rows, then four 合算 rows whose 出力 flags depend on the same mode. The method only reads those two
' members and changes no state, so repeated calls with the same settings return the same text.
Partial Public Class H2_HiroshimaUtiwake


    ''' <summary>
    ''' Returns the whole template as a single string. No row contains "[改行]", so splitting the
    ''' result on that token gives one string per row, in the order the rows were appended.
    ''' </summary>
    Public Function Get帳票Template経費情報_治山林道() As String

        ' One StringBuilder collects every row. Every Append after the first row is a "[改行]"
        ' followed by a row, so the result has no leading or trailing separator. A new row must
        ' keep that pairing, or two rows would run together or a blank row would appear between
        ' them.
        Dim strAppend As New Text.StringBuilder
        ' Every row starts with the same ten keys in the same order: 項目名, 出力, 明細種別, 階層の深さ, コード_編集,
        ' 名称編集, 規格編集, 数量編集, 単位編集, 出力順. Only the last four rows add an eleventh key. This first row
        ' is the only one with 明細種別=経費明細ルート1.
        strAppend.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
        strAppend.Append("[改行]")
        ' This is the only row with 明細種別=直工ルート1. Every row after it uses 経費明細.
        strAppend.Append("項目名=本工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1")
        strAppend.Append("[改行]")
        ' 出力順 is not unique. This row and the seven after it all carry 2, and later values such as
        ' 13, 22, 28, 30, 35, 38, 41, 43 and 57 are also shared by more than one row.
        strAppend.Append("項目名=直接工事費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=直接工事費;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        ' The 鋼橋製作工 rows sit between the hidden 直接工事費計 row above and the shown 直接工事費 row below,
        ' all at 出力順 2.
        strAppend.Append("項目名=直接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=直接工事費（鋼橋製作工）;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=間接労務費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場管理費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=間接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=間接工事費（鋼橋製作工）;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場製作原価（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工場製作原価（鋼橋製作工）;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=直接工事費（工場製作を除く）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=直接工事費（工場製作を除く）;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=直接工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=直接工事費;規格編集=;数量編集=-;単位編集=-;出力順=2")
        strAppend.Append("[改行]")
        ' 階層の深さ changes to 1 here. Rows in this method use only depths 0, 1 and 2, and depth 2
        ' appears on one row, 請負消費税.
        strAppend.Append("項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3")
        strAppend.Append("[改行]")
        ' The four rows ending in 集計, from here through 支給品費集計, are all 出力=False. The 積上 rows on
        ' either side of them are 出力=True and carry a 名称編集 label.
        strAppend.Append("項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=支給品費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=8")
        strAppend.Append("[改行]")
        ' These three 処分費 rows are 出力=False and leave 数量編集 and 単位編集 empty. The 積上 rows that follow
        ' put "-" in both fields.
        strAppend.Append("項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=10")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=-;単位編集=-;出力順=12")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=回航･えい航費;規格編集=;数量編集=-;単位編集=-;出力順=13")
        strAppend.Append("[改行]")
        ' 運搬費積上 shares 出力順 13 with the 回航･えい航費 row just above it.
        strAppend.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=運搬費;規格編集=;数量編集=-;単位編集=-;出力順=13")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=準備費;規格編集=;数量編集=-;単位編集=-;出力順=14")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=安全費;規格編集=;数量編集=-;単位編集=-;出力順=16")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=役務費;規格編集=;数量編集=-;単位編集=-;出力順=17")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=-;単位編集=-;出力順=18")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=営繕費;規格編集=;数量編集=-;単位編集=-;出力順=20")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=中止現場維持費;規格編集=;数量編集=-;単位編集=-;出力順=21")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=ｲﾒｰｼﾞｱｯﾌﾟ経費;規格編集=;数量編集=-;単位編集=-;出力順=22")
        strAppend.Append("[改行]")
        ' 現場環境改善費率分 is a depth-0 row among depth-1 rows. It shares 出力順 22 with the ｲﾒｰｼﾞｱｯﾌﾟ経費 row
        ' above it and the hidden row below it.
        strAppend.Append("項目名=現場環境改善費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=現場環境改善費;規格編集=;数量編集=-;単位編集=-;出力順=22")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=（現場環境改善費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=22")
        strAppend.Append("[改行]")
        ' From here through the 一般管理費率対象外 row, every row is 出力=False. The four parenthesised rows
        ' ending in 対象外 each get their own 出力順, from 24 to 27.
        strAppend.Append("項目名=共通仮設費積上合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費積上合計;規格編集=;数量編集=;単位編集=;出力順=23")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=24")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=25")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=26")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        strAppend.Append("[改行]")
        ' 共通仮設費率額 and 共通仮設費率分 are both shown, with the same 名称編集 label and 出力順 28. The hidden 率額合計
        ' row also uses 28. On these rows 規格編集 is "-", while most earlier rows leave it empty.
        strAppend.Append("項目名=共通仮設費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=共通仮設費率額合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28")
        strAppend.Append("[改行]")
        ' ｲﾒｰｼﾞｱｯﾌﾟ費率額 puts "-" only in 規格編集, unlike the neighbouring rows, which put it in 数量編集
        ' and 単位編集.
        strAppend.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=29")
        strAppend.Append("[改行]")
        ' 共通仮設費合計 and 共通仮設費計 are both shown under the single label 共通仮設費計, at 出力順 30.
        strAppend.Append("項目名=共通仮設費合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費計;規格編集=;数量編集=-;単位編集=-;出力順=30")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費計;規格編集=;数量編集=-;単位編集=-;出力順=30")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31")
        strAppend.Append("[改行]")
        ' The 純工事費 label is written in parentheses. The 工場純工事費 row after it has the same style but
        ' is hidden.
        strAppend.Append("項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=（純工事費）;規格編集=;数量編集=-;単位編集=-;出力順=32")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=（工場純工事費）;規格編集=;数量編集=-;単位編集=-;出力順=33")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34")
        strAppend.Append("[改行]")
        ' 現場管理費 is shown and 現場管理費計 is hidden, both at 出力順 35.
        strAppend.Append("項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=現場管理費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=36")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=37")
        strAppend.Append("[改行]")
        ' 架設工事原価 and 工事原価 are both shown, with parenthesised labels and a shared 出力順 of 38.
        strAppend.Append("項目名=架設工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=（架設工事原価）;規格編集=;数量編集=-;単位編集=-;出力順=38")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=（工事原価）;規格編集=;数量編集=-;単位編集=-;出力順=38")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=39")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=40")
        strAppend.Append("[改行]")
        ' The two 一般管理費率 rows are both shown under the label 一般管理費率分, at 出力順 41.
        strAppend.Append("項目名=一般管理費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=-;単位編集=-;出力順=41")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=-;単位編集=-;出力順=41")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=契約保証費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=42")
        strAppend.Append("[改行]")
        ' Six rows starting here map different 項目名 spellings to the one label 一般管理費計. The
        ' spellings differ in half-width or full-width parentheses, with or without 等, and 計 or
        ' 管理計. The three 契約保証費含む forms share 出力順 43, and the other three take 44, 45 and 46.
        strAppend.Append("項目名=一般管理費(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費等（契約保証費含む）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費等(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=44")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=45")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=一般管理計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=46")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=47")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=48")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=49")
        strAppend.Append("[改行]")
        ' The fixed block ends here with 68 rows. Whichever branch runs next, its first row is
        ' 工事価格 at 出力順 51.
        strAppend.Append("項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=50")

        ' Both sides of this If append the same seven rows, 工事価格 through 契約保証費計, at 出力順 51 to 57
        ' and with the same 出力 flags. Only the 名称編集 of 工事価格, 消費税相当額, 工事合計 and 工事費計 differ.
        If Is合算設計書 Then
            ' For a 合算 document, mode 0 sets no 名称編集 on 工事価格 or 消費税相当額 and labels both totals 工事費.
            ' Mode 1 uses the starred labels instead. For example, mode 2 falls to Case Else,
            ' which matches Case 0, so mode 1 is the only value that gives starred labels here.
            Select Case _工事費計出力項目Mode
                Case 0
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=51")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=54")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費;規格編集=;数量編集=-;単位編集=-;出力順=55")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費;規格編集=;数量編集=-;単位編集=-;出力順=56")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")
                ' Mode 1 labels 工事合計 and 工事費計 both ＊＊請負工事費計＊＊. The two hidden 入札 rows are the same
                ' as in every other case.
                Case 1
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=54")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")
                ' This Case Else appends text identical to Case 0, so every mode other than 1
                ' produces the same seven rows.
                Case Else

                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=51")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=54")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費;規格編集=;数量編集=-;単位編集=-;出力順=55")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費;規格編集=;数量編集=-;単位編集=-;出力順=56")
                    strAppend.Append("[改行]")
                    strAppend.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")

            End Select
        Else

            ' Outside a 合算 document the starred labels are used whatever the mode, so this text
            ' matches Case 1 above.
            strAppend.Append("[改行]")
            strAppend.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=54")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56")
            strAppend.Append("[改行]")
            strAppend.Append("項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=57")

        End If

        ' These five rows follow whichever branch ran, and all of them are 出力=False. 【参考】法定福利費概算額
        ' shares 出力順 57 with the 契約保証費計 row appended just before it.
        strAppend.Append("[改行]")
        strAppend.Append("項目名=【参考】法定福利費概算額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=【参考】法定福利費概算額;規格編集=;数量編集=-;単位編集=-;出力順=57")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
        strAppend.Append("[改行]")
        ' 請負消費税 is the only depth-2 row. It sits between the depth-1 請負金額 and 請負工事合計 rows.
        strAppend.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
        strAppend.Append("[改行]")
        strAppend.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")


        ' This second Select is not nested in the If, so it runs for both 合算 and non-合算 documents
        ' and reads the mode again. Mode 1 hides all four 合算 rows. Mode 0 and every other value
        ' show 合算工事価格, 合算消費税 and 合算工事合計 and hide 合算契約保証費. Example: Is合算設計書 False with mode 1 puts
        ' starred labels on 工事価格 through 工事費計 and hides every 合算 row.
        Select Case Me._工事費計出力項目Mode
            Case 0
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算消費税;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=64")
                strAppend.Append("[改行]")
                ' Only these four 合算 rows add the extra key 経費明細表示順機能=false after 出力順. In every
                ' case 合算契約保証費 is 出力=False.
                strAppend.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=契約保証費計;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")
            Case 1
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=64")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=契約保証費計;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")
            ' This Case Else appends the same text as Case 0.
            Case Else
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算消費税;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=64")
                strAppend.Append("[改行]")
                strAppend.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=契約保証費計;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false")
        End Select


        ' Every path yields 84 rows joined by 83 "[改行]" tokens: 68 fixed rows, 7 from the If, 5
        ' following rows and 4 合算 rows.
        Return strAppend.ToString

    End Function

End Class
