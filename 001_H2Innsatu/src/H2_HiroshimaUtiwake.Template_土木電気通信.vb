' Builds one string that describes every row of an expense summary template. Each row gives the
' item name, whether it is output, the detail kind, the hierarchy depth, override texts for code,
' name, spec, quantity and unit, and a sort order. Each row is a semicolon-separated list of
' key=value pairs, and rows are joined by the literal marker "[改行]" rather than a real line break.
' Almost every row is fixed text. Only the closing rows depend on the instance's Is合算設計書 flag and
' its _工事費計出力項目Mode field, which are read but never changed. The method keeps no state between
' calls, so for the same flag and mode it always returns the same text.
Option Explicit On
Option Strict Off

Imports H2.Kihon
Imports System.Text
Imports H2Classes.ViewModel
Imports H2Classes.Model
Imports System.Windows
Imports H2Classes.Model.H2.仕訳
Imports SkClasses
Imports H2.Innsatu.工種サマリー出力Module
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports SkClasses.Win
Imports H2Classes.ViewModel.H2.経費
Imports H2Classes.Model.H2
Imports H2Classes.ViewModel.経費.仕訳.処理
Imports SkClasses.Win.SkGcSpread
Imports H2Classes.ViewModel.経費.仕訳
Imports H2Classes.ViewModel.H2
Imports H2Classes.Model.経費
Imports H2Classes.Constant
Imports H2.Utility
Imports H2Classes.ViewModel.経費.Helper
Imports H2Classes.Model.k
Imports SkClasses.Common
Imports H2Classes.Model.経費.HiroshimaUtiwake
Imports H2Classes.ViewModel.経費.HiroshimaUtiwake

Partial Public Class H2_HiroshimaUtiwake

#Region "帳票関連処理"

    ''' <summary>
    ''' Every row except the last is followed by exactly one "[改行]", so the result has no leading or
    ''' trailing marker, and splitting on the marker yields one piece per row.
    ''' </summary>
    Public Function Get帳票Template経費情報_土木電気通信() As String


        ' The rows are accumulated in this builder in the order they are appended, and that order
        ' is the order of the returned text.
        Dim builder As New Text.StringBuilder


        '項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0
        Dim 経費line0 As String = "項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0"
        ' The root row 経費 uses 明細種別=経費明細ルート1 with 出力=False. Only this row and the next one use a
        ' root kind; every other row uses 経費明細.
        builder.Append(経費line0)

        ' Each separator is appended after a row rather than before the next one, so the first row
        ' starts the string with no marker.
        builder.Append("[改行]")

        '項目名=本工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1
        Dim lineBase2 As String = "項目名=本工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1"
        ' 本工事費 is the only row whose 明細種別 is 直工ルート1, and it is output at 出力順=1.
        builder.Append(lineBase2)
        builder.Append("[改行]")

        ' Eight rows, from here through 直接工事費, all carry 出力順=2. Every row whose 名称編集 is wrapped in
        ' ＊＊ sits at 階層の深さ=0, and total rows like this one set 数量編集 and 単位編集 to "-".
        Dim 直接工事費計line2 As String = "項目名=直接工事費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊直接工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(直接工事費計line2)
        builder.Append("[改行]")

        ' The rows suffixed （鋼橋製作工） are separate 項目名 entries from the plain 工場管理費 and 工場製作原価 rows
        ' further down, which use 出力順 36 and 39.
        Dim 直接工事費line2 As String = "項目名=直接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊直接工事費（鋼橋製作工）＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(直接工事費line2)
        builder.Append("[改行]")

        '項目名=間接労務費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2
        Dim 間接労務費line2 As String = "項目名=間接労務費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(間接労務費line2)
        builder.Append("[改行]")

        '項目名=工場管理費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2
        Dim 工場管理費line2 As String = "項目名=工場管理費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(工場管理費line2)
        builder.Append("[改行]")

        Dim 間接工事費line2 As String = "項目名=間接工事費（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊間接工事費（鋼橋製作工）＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(間接工事費line2)
        builder.Append("[改行]")

        Dim 工場製作原価line2 As String = "項目名=工場製作原価（鋼橋製作工）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工場製作原価（鋼橋製作工）＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(工場製作原価line2)
        builder.Append("[改行]")

        Dim 工場製作を除く直接工事費line2 As String = "項目名=直接工事費（工場製作を除く）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊直接工事費（工場製作を除く）＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(工場製作を除く直接工事費line2)
        builder.Append("[改行]")

        Dim 工場製作を含む直接工事費line2 As String = "項目名=直接工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊直接工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=2"
        builder.Append(工場製作を含む直接工事費line2)
        builder.Append("[改行]")

        ' Depth-1 breakdown rows start here. 積上 rows are output with 名称編集 set to the cost name,
        ' while the 集計 rows at orders 4 to 7 are 出力=False with a blank 名称編集.
        Dim 工場製作費積上line3 As String = "項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3"
        builder.Append(工場製作費積上line3)
        builder.Append("[改行]")

        '項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4
        Dim 工場製作費集計line4 As String = "項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4"
        builder.Append(工場製作費集計line4)
        builder.Append("[改行]")

        '項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5
        Dim 工場塗装費集計line5 As String = "項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5"
        builder.Append(工場塗装費集計line5)
        builder.Append("[改行]")

        '項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6
        Dim ｽｸﾗｯﾌﾟ集計line6 As String = "項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6"
        builder.Append(ｽｸﾗｯﾌﾟ集計line6)
        builder.Append("[改行]")

        '項目名=支給品費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7
        Dim 支給品費集計line7 As String = "項目名=支給品費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7"
        builder.Append(支給品費集計line7)
        builder.Append("[改行]")

        ' Like 工場製作費積上, this 積上 row is output with a plain name. The three 処分費 rows that follow
        ' are hidden and keep blank overrides.
        Dim 支給品費積上line8 As String = "項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=8"
        builder.Append(支給品費積上line8)
        builder.Append("[改行]")

        '項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9
        Dim 処分費line9 As String = "項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9"
        builder.Append(処分費line9)
        builder.Append("[改行]")

        '項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=10
        Dim 準備費内処分費line10 As String = "項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=10"
        builder.Append(準備費内処分費line10)
        builder.Append("[改行]")

        '項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11
        Dim 処分費超過額line11 As String = "項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11"
        builder.Append(処分費超過額line11)
        builder.Append("[改行]")

        ' The emitted 項目名 contains a half-width "･" that the variable name lacks, and the text of
        ' the literal is what counts. The numeric suffixes on variable names do not track 出力順:
        ' this row is 12, and the next variable also ends in 12 although its row is 13.
        Dim 回航えい航費積上line12 As String = "項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=12"
        builder.Append(回航えい航費積上line12)
        builder.Append("[改行]")

        Dim 運搬費積上line12 As String = "項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=運搬費;規格編集=;数量編集=;単位編集=;出力順=13"
        builder.Append(運搬費積上line12)
        builder.Append("[改行]")

        Dim 準備費積上line13 As String = "項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=準備費;規格編集=;数量編集=;単位編集=;出力順=14"
        builder.Append(準備費積上line13)
        builder.Append("[改行]")

        Dim 事業損失防止施設費積上line13 As String = "項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=;単位編集=;出力順=15"
        builder.Append(事業損失防止施設費積上line13)
        builder.Append("[改行]")

        Dim 安全費積上line14 As String = "項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=安全費;規格編集=;数量編集=;単位編集=;出力順=16"
        builder.Append(安全費積上line14)
        builder.Append("[改行]")

        Dim 役務費積上line15 As String = "項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=役務費;規格編集=;数量編集=;単位編集=;出力順=17"
        builder.Append(役務費積上line15)
        builder.Append("[改行]")

        Dim 技術管理費積上line16 As String = "項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=;単位編集=;出力順=18"
        builder.Append(技術管理費積上line16)
        builder.Append("[改行]")

        '項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19
        Dim 水雷傷害等保険料line17 As String = "項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19"
        builder.Append(水雷傷害等保険料line17)
        builder.Append("[改行]")

        Dim 営繕費積上line18 As String = "項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=営繕費;規格編集=;数量編集=;単位編集=;出力順=20"
        builder.Append(営繕費積上line18)
        builder.Append("[改行]")

        Dim 中止現場維持費積上line19 As String = "項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=中止現場維持費;規格編集=;数量編集=;単位編集=;出力順=21"
        builder.Append(中止現場維持費積上line19)
        builder.Append("[改行]")

        Dim ｲﾒｰｼﾞｱｯﾌﾟ経費積上line20 As String = "項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=ｲﾒｰｼﾞｱｯﾌﾟ経費;規格編集=;数量編集=;単位編集=;出力順=22"
        builder.Append(ｲﾒｰｼﾞｱｯﾌﾟ経費積上line20)
        builder.Append("[改行]")

        ' 現場環境改善費率分 shares 出力順 22 with the ｲﾒｰｼﾞｱｯﾌﾟ経費積上 row before it and the 率対象外 row after it,
        ' so order values alone do not separate these three rows.
        Dim 現場環境改善費率分line21 As String = "項目名=現場環境改善費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=現場環境改善費;規格編集=;数量編集=-;単位編集=-;出力順=22"
        builder.Append(現場環境改善費率分line21)
        builder.Append("[改行]")

        '項目名=（現場環境改善費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=22
        Dim 現場環境改善費率対象外line21 As String = "項目名=（現場環境改善費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=22"
        builder.Append(現場環境改善費率対象外line21)
        builder.Append("[改行]")

        ' This depth-0 subtotal has a ＊＊ heading but 出力=False, and it sits between the 積上 rows and
        ' the parenthesised 率対象外 rows.
        Dim 共通仮設費積上合計line22 As String = "項目名=共通仮設費積上合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊共通仮設費積上合計＊＊;規格編集=;数量編集=;単位編集=;出力順=23"
        builder.Append(共通仮設費積上合計line22)
        builder.Append("[改行]")

        ' The parenthesised 率対象外 rows are all hidden depth-1 rows, with 出力順 running from 24 to 27.
        Dim 共通仮設費率対象外line23 As String = "項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=24"
        builder.Append(共通仮設費率対象外line23)
        builder.Append("[改行]")

        Dim ｲﾒｰｼﾞｱｯﾌﾟ経費率対象外line24 As String = "項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=25"
        builder.Append(ｲﾒｰｼﾞｱｯﾌﾟ経費率対象外line24)
        builder.Append("[改行]")

        Dim 現場管理費率対象外line25 As String = "項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=26"
        builder.Append(現場管理費率対象外line25)
        builder.Append("[改行]")

        Dim 一般管理費率対象外line26 As String = "項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27"
        builder.Append(一般管理費率対象外line26)
        builder.Append("[改行]")

        ' This row and the four appended directly as literals below it also use 出力順=27, which
        ' gives six rows at 27 counting 一般管理費率対象外. Appending a literal without a local variable
        ' produces the same text.
        Dim 機器単体費集計27 As String = "項目名=機器単体費集計(製作･据付調整);出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27"
        builder.Append(機器単体費集計27)
        builder.Append("[改行]")

        builder.Append("項目名=機器単体費集計(製作のみ);出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        builder.Append("[改行]")
        builder.Append("項目名=（現場環境改善費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        builder.Append("[改行]")
        builder.Append("項目名=支給機器単体費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        builder.Append("[改行]")
        builder.Append("項目名=技術者等集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=27")
        builder.Append("[改行]")

        ' 共通仮設費率額, 共通仮設費率分 and 共通仮設費率額合計 share the 名称編集 共通仮設費率分 and 出力順=28. Only the third is
        ' hidden, and all three put "-" in 規格編集, 数量編集 and 単位編集.
        Dim 共通仮設費率額line27 As String = "項目名=共通仮設費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28"
        builder.Append(共通仮設費率額line27)
        builder.Append("[改行]")

        Dim 共通仮設費率分line27 As String = "項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28"
        builder.Append(共通仮設費率分line27)
        builder.Append("[改行]")

        Dim 共通仮設費率額合計line27 As String = "項目名=共通仮設費率額合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=共通仮設費率分;規格編集=-;数量編集=-;単位編集=-;出力順=28"
        builder.Append(共通仮設費率額合計line27)
        builder.Append("[改行]")

        '項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=29
        Dim ｲﾒｰｼﾞｱｯﾌﾟ経費率額line28 As String = "項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=29"
        ' Unlike the depth-0 rate rows, this depth-1 row sets only 規格編集 to "-" and leaves 数量編集 and
        ' 単位編集 blank.
        builder.Append(ｲﾒｰｼﾞｱｯﾌﾟ経費率額line28)
        builder.Append("[改行]")

        ' Three spellings of the 共通仮設費 total share the heading ＊＊共通仮設費＊＊ and 出力順=30, and all three
        ' are output.
        Dim 共通仮設費合計line29 As String = "項目名=共通仮設費合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊共通仮設費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=30"
        builder.Append(共通仮設費合計line29)
        builder.Append("[改行]")

        Dim 共通仮設費計line29 As String = "項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊共通仮設費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=30"
        builder.Append(共通仮設費計line29)
        builder.Append("[改行]")

        Dim 共通仮設費line29 As String = "項目名=共通仮設費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊共通仮設費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=30"
        builder.Append(共通仮設費line29)
        builder.Append("[改行]")

        ' 工場間接労務費 is output at depth 1 with order 31, between the 共通仮設費 totals and 純工事費.
        Dim 工場間接労務費line30 As String = "項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31"
        builder.Append(工場間接労務費line30)
        builder.Append("[改行]")

        ' 純工事費 (order 32) is an output heading, while the factory counterpart 工場純工事費 (order 33) is
        ' hidden.
        Dim 純工事費line31 As String = "項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊純工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=32"
        builder.Append(純工事費line31)
        builder.Append("[改行]")

        Dim 工場純工事費line32 As String = "項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=33"
        builder.Append(工場純工事費line32)
        builder.Append("[改行]")

        Dim 現場管理費積上line33 As String = "項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34"
        builder.Append(現場管理費積上line33)
        builder.Append("[改行]")

        ' 現場管理費 and the hidden 現場管理費計 take 出力順=35 and leave 名称編集 blank.
        Dim 現場管理費line34 As String = "項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(現場管理費line34)
        builder.Append("[改行]")

        Dim 現場管理費計line34 As String = "項目名=現場管理費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(現場管理費計line34)
        builder.Append("[改行]")

        Dim 工場管理費line35 As String = "項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=36"
        builder.Append(工場管理費line35)
        builder.Append("[改行]")

        Dim 工事一時中止現場維持等費line36 As String = "項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=37"
        builder.Append(工事一時中止現場維持等費line36)
        builder.Append("[改行]")

        ' The 技術者間接費 and 機器 rows return to 出力順=35 after the rows at 36 and 37. The position of a
        ' row in the string therefore differs from the order given by its 出力順 value.
        Dim 技術者間接費line34 As String = "項目名=技術者間接費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(技術者間接費line34)
        builder.Append("[改行]")

        Dim 技術者間接費計line34 As String = "項目名=技術者間接費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊技術者間接費計＊＊;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(技術者間接費計line34)
        builder.Append("[改行]")

        ' Four 機器管理費 variants, one for each case named in brackets, are all output at depth 0 with
        ' a blank 名称編集. They are followed by the ＊＊機器管理費計＊＊ heading.
        Dim 機器管理費製作及び据付line34 As String = "項目名=機器管理費（製作及び据付調整を行う場合）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器管理費製作及び据付line34)
        builder.Append("[改行]")
        Dim 機器管理費複合line34 As String = "項目名=機器管理費（複合した場合）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器管理費複合line34)
        builder.Append("[改行]")
        Dim 機器管理費製作のみline34 As String = "項目名=機器管理費（製作のみを行う場合）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器管理費製作のみline34)
        builder.Append("[改行]")
        Dim 機器管理費支給line34 As String = "項目名=機器管理費（支給する場合）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器管理費支給line34)
        builder.Append("[改行]")


        Dim 機器管理費計line34 As String = "項目名=機器管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊機器管理費計＊＊;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器管理費計line34)
        builder.Append("[改行]")

        Dim 機器間接費line34 As String = "項目名=機器間接費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊機器間接費＊＊;規格編集=-;数量編集=-;単位編集=-;出力順=35"
        builder.Append(機器間接費line34)
        builder.Append("[改行]")

        ' 架設工事原価 and 工事原価 both use 出力順=38. The plain 工場製作原価 after them is hidden at 39.
        Dim 架設工事原価line35 As String = "項目名=架設工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊架設工事原価＊＊;規格編集=;数量編集=-;単位編集=-;出力順=38"
        builder.Append(架設工事原価line35)
        builder.Append("[改行]")

        Dim 工事原価line35 As String = "項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事原価＊＊;規格編集=;数量編集=-;単位編集=-;出力順=38"
        builder.Append(工事原価line35)
        builder.Append("[改行]")

        Dim 工場製作原価line35 As String = "項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=39"
        builder.Append(工場製作原価line35)
        builder.Append("[改行]")

        ' The variable name says 計, but the emitted 項目名 is 一般管理費積上, which is output at depth 1
        ' with order 40.
        Dim 一般管理費計line36 As String = "項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=40"
        builder.Append(一般管理費計line36)
        builder.Append("[改行]")

        ' 一般管理費率分額 and 一般管理費率額 share 出力順=41. Only the second one supplies a 名称編集.
        Dim 一般管理費率額line36 As String = "項目名=一般管理費率分額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=41"
        builder.Append(一般管理費率額line36)
        builder.Append("[改行]")

        Dim 一般管理費率額とは36 As String = "項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費率分額;規格編集=-;数量編集=-;単位編集=-;出力順=41"
        builder.Append(一般管理費率額とは36)
        builder.Append("[改行]")

        Dim 契約保証費line38 As String = "項目名=契約保証費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=42"
        builder.Append(契約保証費line38)
        builder.Append("[改行]")

        ' Three 項目名 spellings that differ in 等 and in full-width or half-width brackets are each
        ' emitted as separate rows. All three share the heading 一般管理費計 and 出力順=43.
        Dim 一般管理費契約保証費込みline39 As String = "項目名=一般管理費(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43"
        builder.Append(一般管理費契約保証費込みline39)
        builder.Append("[改行]")

        Dim 一般管理費等契約保証費含むline39 As String = "項目名=一般管理費等（契約保証費含む）;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43"
        builder.Append(一般管理費等契約保証費含むline39)
        builder.Append("[改行]")

        Dim 一般管理費等契約保証費含む2line39 As String = "項目名=一般管理費等(契約保証費含む);出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=43"
        builder.Append(一般管理費等契約保証費含む2line39)
        builder.Append("[改行]")

        ' 出力順 jumps from 43 to 46 here, and three rows share 46.
        Dim 一般管理費等line39Old As String = "項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=46"
        builder.Append(一般管理費等line39Old)
        builder.Append("[改行]")

        Dim 一般管理費計line39 As String = "項目名=一般管理費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊一般管理費計＊＊;規格編集=-;数量編集=-;単位編集=-;出力順=46"
        builder.Append(一般管理費計line39)
        builder.Append("[改行]")

        Dim 一般管理計line39 As String = "項目名=一般管理計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=一般管理費計;規格編集=-;数量編集=-;単位編集=-;出力順=46"
        builder.Append(一般管理計line39)
        builder.Append("[改行]")

        ' Four output depth-1 rows follow at orders 47 to 50: 業務委託料, 処分費積上, ｽｸﾗｯﾌﾟ積上 and 諸経費対象外積上.
        Dim 業務委託料line39 As String = "項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=47"
        builder.Append(業務委託料line39)
        builder.Append("[改行]")

        Dim 処分費積上line40 As String = "項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=48"
        builder.Append(処分費積上line40)
        builder.Append("[改行]")

        Dim ｽｸﾗｯﾌﾟ積上line41 As String = "項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=49"
        builder.Append(ｽｸﾗｯﾌﾟ積上line41)
        builder.Append("[改行]")

        Dim 諸経費対象外積上line42 As String = "項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=50"
        builder.Append(諸経費対象外積上line42)
        builder.Append("[改行]")

        ' 工事費, 機器単体費, 工事価格 and 工事価格計 all take 出力順=51, each with its own ＊＊ heading.
        Dim 工事費line43 As String = "項目名=工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51"
        builder.Append(工事費line43)
        builder.Append("[改行]")

        Dim 機器単体費line43 As String = "項目名=機器単体費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊機器単体費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51"
        builder.Append(機器単体費line43)
        builder.Append("[改行]")

        Dim 工事価格line44 As String = "項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51"
        builder.Append(工事価格line44)
        builder.Append("[改行]")

        Dim 工事価格計line44 As String = "項目名=工事価格計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=51"
        builder.Append(工事価格計line44)
        builder.Append("[改行]")

        ' 入札価格 and 設計入札差額 are hidden depth-1 rows at orders 52 and 53.
        Dim 入札価格line45 As String = "項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=52"
        builder.Append(入札価格line45)
        builder.Append("[改行]")

        Dim 設計入札差額line46 As String = "項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=53"
        builder.Append(設計入札差額line46)
        builder.Append("[改行]")

        Dim 消費税相当額line2 As String = "項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=消費税相当額;規格編集=;数量編集=-;単位編集=-;出力順=54"
        ' No separator follows 消費税相当額. Every branch below opens with "[改行]", which keeps exactly
        ' one marker between rows.
        builder.Append(消費税相当額line2)

        ' All paths emit 工事合計, 請負工事費計 and 契約保証費計 with the same flags and orders 55 to 57, and
        ' 契約保証費計 is always hidden. Only the headings change: Is合算設計書=True with mode 0 gives
        ' ＊＊工事費＊＊ and ＊＊請負工事費＊＊, and every other combination gives ＊＊工事費計＊＊ and ＊＊請負工事費計＊＊.
        If Me.Is合算設計書 Then
            ' Only the value 0 selects the shorter headings. Any other integer, including a
            ' negative one, falls to Case Else.
            Select Case Me._工事費計出力項目Mode
                Case 0
                    builder.Append("[改行]")
                    Dim 工事合計line48 As String = "項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55"
                    builder.Append(工事合計line48)
                    builder.Append("[改行]")

                    Dim 請負工事費計line49 As String = "項目名=請負工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56"
                    builder.Append(請負工事費計line49)
                    builder.Append("[改行]")

                    Dim 契約保証費計line50 As String = "項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊契約保証費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=57"
                    builder.Append(契約保証費計line50)

                ' This text is identical, row for row, to the non-合算 branch below.
                Case Else
                    builder.Append("[改行]")
                    Dim 工事合計line48_2 As String = "項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55"
                    builder.Append(工事合計line48_2)
                    builder.Append("[改行]")

                    Dim 請負工事費計line49_2 As String = "項目名=請負工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56"
                    builder.Append(請負工事費計line49_2)
                    builder.Append("[改行]")

                    Dim 契約保証費計line50_2 As String = "項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊契約保証費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=57"
                    builder.Append(契約保証費計line50_2)
            End Select
        Else
            ' A design document that is not 合算 ignores the mode here and always gets the 計
            ' headings.
            builder.Append("[改行]")
            Dim 工事合計line48_3 As String = "項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=55"
            builder.Append(工事合計line48_3)
            builder.Append("[改行]")

            Dim 請負工事費計line49_3 As String = "項目名=請負工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=56"
            builder.Append(請負工事費計line49_3)
            builder.Append("[改行]")

            Dim 契約保証費計line50_3 As String = "項目名=契約保証費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊契約保証費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=57"
            builder.Append(契約保証費計line50_3)
        End If

        ' This marker closes the last row of whichever branch ran, because each branch ends
        ' without one.
        builder.Append("[改行]")

        ' This row shares 出力順=57 with 契約保証費計 and keeps its 名称編集 identical to its 項目名.
        Dim 参考line51 As String = "項目名=【参考】法定福利費概算額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=【参考】法定福利費概算額;規格編集=;数量編集=-;単位編集=-;出力順=57"
        builder.Append(参考line51)
        builder.Append("[改行]")

        ' This row is emitted with an empty 項目名, hidden, with every edit field blank, at 出力順=58.
        Dim 空想line52 As String = "項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58"
        builder.Append(空想line52)
        builder.Append("[改行]")

        Dim 請負金額line53 As String = "項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59"
        builder.Append(請負金額line53)
        builder.Append("[改行]")

        ' 請負消費税 is the only row at 階層の深さ=2, placed between 請負金額 and 請負工事合計, which are both at
        ' depth 1.
        Dim 請負消費税line54 As String = "項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60"
        builder.Append(請負消費税line54)
        builder.Append("[改行]")

        Dim 請負工事合計line55 As String = "項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61"
        builder.Append(請負工事合計line55)
        builder.Append("[改行]")

        ' The 合算 rows from here on are appended whether or not Is合算設計書 is set. Only their 出力 flags
        ' vary below.
        Dim 合算工事価格line56 As String = "項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊工事価格＊＊;規格編集=;数量編集=-;単位編集=-;出力順=62"
        builder.Append(合算工事価格line56)
        builder.Append("[改行]")

        Dim 合算消費税line57 As String = "項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊消費税相当額＊＊;規格編集=;数量編集=-;単位編集=-;出力順=63"
        builder.Append(合算消費税line57)
        builder.Append("[改行]")

        ' This switch reads only the mode. Mode 0 outputs 合算工事合計 and 合算契約保証費, and any other value
        ' emits the same two rows with 出力=False and unchanged headings.
        Select Case Me._工事費計出力項目Mode
            Case 0
                Dim 合算工事合計line57 As String = "項目名=合算工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=64"
                builder.Append(合算工事合計line57)
                builder.Append("[改行]")

                ' This is the final row, so no separator follows it. It is one of only two rows in
                ' the template, the other being its Case Else twin, that carry an extra key,
                ' 経費明細表示順機能=false.
                Dim 合算契約保証費line58 As String = "項目名=合算契約保証費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊契約保証費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false"
                builder.Append(合算契約保証費line58)
            ' Apart from 出力=False on both rows, this branch matches Case 0 exactly, including the
            ' trailing 経費明細表示順機能=false key.
            Case Else
                Dim 合算工事合計line57_2 As String = "項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊請負工事費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=64"
                builder.Append(合算工事合計line57_2)
                builder.Append("[改行]")

                Dim 合算契約保証費line58_2 As String = "項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=＊＊契約保証費計＊＊;規格編集=;数量編集=-;単位編集=-;出力順=65;経費明細表示順機能=false"
                builder.Append(合算契約保証費line58_2)
        End Select

        ' The builder's text is returned as is, with no trimming or validation of the assembled
        ' rows.
        Return builder.ToString

    End Function

#End Region

End Class
