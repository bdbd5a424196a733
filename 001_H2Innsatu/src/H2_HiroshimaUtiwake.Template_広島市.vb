' Builds the fixed expense-detail report template for the 広島市 layout and returns it as one string.
' The single function appends a set sequence of records. Each record is a list of key=value pairs
' joined by semicolons, and records are separated by the literal token [改行] rather than a real
' line break. Every record carries the same ten keys: 項目名, 出力, 明細種別, 階層の深さ, five 編集 fields and
' 出力順. Only the last record adds another key. No input or shared state is read, so each call
' returns identical text.
Option Explicit On
Option Infer Off

Imports System
Imports H2.Kihon
Imports H2.Select
Imports SkClasses
Imports SkClasses.WPF
Imports SkClasses.Win
Imports H2Classes.WPF
Imports H2Classes.WPF.Design


Partial Public Class H2_HiroshimaUtiwake

    ''' <summary>
    ''' No escaping is applied to any value, so an item name or edit value containing ';', '=' or
    ''' the [改行] token would make the records and pairs impossible to tell apart once joined.
    ''' </summary>
    Public Function Get帳票Template経費情報_広島市() As String
        ' A StringBuilder collects 149 Append calls (75 records plus 74 separators), so the text
        ' is built once instead of being copied on every concatenation.
        Dim ret As New System.Text.StringBuilder

        '基本的なテンプレートを作成

        Try
            ' This first record is the only one whose 明細種別 is 経費明細ルート1. It is the only one with
            ' 出力順=0, and it has 出力=False.
            ret.Append("項目名=経費;出力=False;明細種別=経費明細ルート1;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=0")
            ' The separator goes between records, never after the last one, so splitting on [改行]
            ' gives exactly 75 pieces with no empty trailing piece.
            ret.Append("[改行]")
            ' This is the only record with 明細種別=直工ルート1. Every record after it uses 経費明細.
            ret.Append("項目名=直接工事費;出力=True;明細種別=直工ルート1;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=1")
            ret.Append("[改行]")
            ' This is the only record whose 数量編集 and 単位編集 hold real values (1 and 式). Elsewhere
            ' those fields are either empty or "-".
            ret.Append("項目名=直接工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=1;単位編集=式;出力順=2")
            ret.Append("[改行]")
            ' 名称編集 is filled here, which pairs the 積上 item with a separate name. Most records
            ' leave 名称編集 empty.
            ret.Append("項目名=工場製作費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=工場製作費;規格編集=;数量編集=;単位編集=;出力順=3")
            ret.Append("[改行]")
            ret.Append("項目名=工場製作費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=4")
            ret.Append("[改行]")
            ret.Append("項目名=工場塗装費集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=5")
            ret.Append("[改行]")
            ret.Append("項目名=ｽｸﾗｯﾌﾟ集計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=6")
            ret.Append("[改行]")
            ret.Append("項目名=時間的制約労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=7")
            ret.Append("[改行]")
            ret.Append("項目名=時間的制約額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=8")
            ret.Append("[改行]")
            ret.Append("項目名=支給品費集計;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=9")
            ret.Append("[改行]")
            ret.Append("項目名=支給品費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=支給品費;規格編集=;数量編集=;単位編集=;出力順=10")
            ret.Append("[改行]")
            ret.Append("項目名=経費対象となる支給材費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=11")
            ret.Append("[改行]")
            ret.Append("項目名=管材費（直工）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=12")
            ret.Append("[改行]")
            ret.Append("項目名=管材費（事業損失防止費）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=13")
            ret.Append("[改行]")
            ret.Append("項目名=無償貸与機械等評価額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=14")
            ret.Append("[改行]")
            ret.Append("項目名=処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=15")
            ret.Append("[改行]")
            ret.Append("項目名=準備費内処分費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=16")
            ret.Append("[改行]")
            ret.Append("項目名=処分費超過額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=17")
            ret.Append("[改行]")
            ' 階層の深さ takes only the values 0, 1 and 2 in this template. Depth 0 marks totals such
            ' as this one, and the depth-2 records sit in a run here (出力順 20 to 29), plus 32 and
            ' 68.
            ret.Append("項目名=共通仮設費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=18")
            ret.Append("[改行]")
            ret.Append("項目名=共通仮設費(積分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=19")
            ret.Append("[改行]")
            ret.Append("項目名=仮設費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=仮設費;規格編集=;数量編集=;単位編集=;出力順=20")
            ret.Append("[改行]")
            ret.Append("項目名=回航･えい航費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=回航･えい航費;規格編集=;数量編集=;単位編集=;出力順=21")
            ret.Append("[改行]")
            ret.Append("項目名=運搬費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=運搬費;規格編集=;数量編集=;単位編集=;出力順=22")
            ret.Append("[改行]")
            ret.Append("項目名=準備費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=準備費;規格編集=;数量編集=;単位編集=;出力順=23")
            ret.Append("[改行]")
            ret.Append("項目名=事業損失防止施設費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=事業損失防止施設費;規格編集=;数量編集=;単位編集=;出力順=24")
            ret.Append("[改行]")
            ret.Append("項目名=安全費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=安全費;規格編集=;数量編集=;単位編集=;出力順=25")
            ret.Append("[改行]")
            ret.Append("項目名=役務費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=役務費;規格編集=;数量編集=;単位編集=;出力順=26")
            ret.Append("[改行]")
            ret.Append("項目名=技術管理費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=技術管理費;規格編集=;数量編集=;単位編集=;出力順=27")
            ret.Append("[改行]")
            ret.Append("項目名=水雷･傷害等保険料;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=28")
            ret.Append("[改行]")
            ret.Append("項目名=営繕費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=営繕費;規格編集=;数量編集=;単位編集=;出力順=29")
            ret.Append("[改行]")
            ' The half-width ｲﾒｰｼﾞｱｯﾌﾟ spelling and the full-width イメージアップ spelling on the next
            ' record are distinct strings. They form two separate records, and a lookup matching
            ' one spelling will not match the other.
            ret.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=30")
            ret.Append("[改行]")
            ret.Append("項目名=イメージアップ経費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=31")
            ret.Append("[改行]")
            ret.Append("項目名=中止現場維持費積上;出力=True;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=中止現場維持費積上;規格編集=;数量編集=;単位編集=;出力順=32")
            ret.Append("[改行]")
            ret.Append("項目名=（共通仮設費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=33")
            ret.Append("[改行]")
            ret.Append("項目名=（ｲﾒｰｼﾞｱｯﾌﾟ費率対象外）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=34")
            ret.Append("[改行]")
            ret.Append("項目名=（環境対策費率対象外）;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=35")
            ret.Append("[改行]")
            ret.Append("項目名=（現場管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=36")
            ret.Append("[改行]")
            ret.Append("項目名=（一般管理費率対象外）;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=37")
            ret.Append("[改行]")
            ' "共通仮設費(率分)" and "共通仮設費率分" on the next line are also different strings, each with its
            ' own record and 出力順. 規格編集 is "-" on both.
            ret.Append("項目名=共通仮設費(率分);出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=38")
            ret.Append("[改行]")
            ret.Append("項目名=共通仮設費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=39")
            ret.Append("[改行]")
            ret.Append("項目名=ｲﾒｰｼﾞｱｯﾌﾟ費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=40")
            ret.Append("[改行]")
            ret.Append("項目名=イメージアップ経費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=41")
            ret.Append("[改行]")
            ret.Append("項目名=工場間接労務費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=42")
            ret.Append("[改行]")
            ret.Append("項目名=純工事費;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=43")
            ret.Append("[改行]")
            ret.Append("項目名=工場純工事費;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=44")
            ret.Append("[改行]")
            ret.Append("項目名=現場管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=45")
            ret.Append("[改行]")
            ret.Append("項目名=現場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=46")
            ret.Append("[改行]")
            ' This record repeats 出力順=46 from the record above. That makes it the only duplicate,
            ' so 75 records share the 74 values 0 to 73.
            ret.Append("項目名=現場管理費計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=-;数量編集=-;単位編集=-;出力順=46")
            ret.Append("[改行]")
            ret.Append("項目名=工場管理費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=47")
            ret.Append("[改行]")
            ret.Append("項目名=工事一時中止現場維持等費;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=48")
            ret.Append("[改行]")
            ret.Append("項目名=工事原価;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=49")
            ret.Append("[改行]")
            ret.Append("項目名=工場製作原価;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=50")
            ret.Append("[改行]")
            ret.Append("項目名=一般管理費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=51")
            ret.Append("[改行]")
            ' 一般管理費率分 and 一般管理費率額 on the next line both set 名称編集 to 一般管理費率分. Two different items
            ' therefore carry the same edited name.
            ret.Append("項目名=一般管理費率分;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=52")
            ret.Append("[改行]")
            ret.Append("項目名=一般管理費率額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=一般管理費率分;規格編集=-;数量編集=;単位編集=;出力順=53")
            ret.Append("[改行]")
            ret.Append("項目名=一般管理費等;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=-;数量編集=;単位編集=;出力順=54")
            ret.Append("[改行]")
            ret.Append("項目名=内契約保証補正額;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=内契約保証補正額;規格編集=-;数量編集=;単位編集=;出力順=55")
            ret.Append("[改行]")
            ret.Append("項目名=業務委託料;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=56")
            ret.Append("[改行]")
            ret.Append("項目名=処分費積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=57")
            ret.Append("[改行]")
            ret.Append("項目名=ｽｸﾗｯﾌﾟ積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=58")
            ret.Append("[改行]")
            ret.Append("項目名=諸経費対象外積上;出力=True;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=59")
            ret.Append("[改行]")
            ret.Append("項目名=工事価格;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=60")
            ret.Append("[改行]")
            ret.Append("項目名=入札価格;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=61")
            ret.Append("[改行]")
            ret.Append("項目名=設計入札差額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=62")
            ret.Append("[改行]")
            ret.Append("項目名=消費税相当額;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=63")
            ret.Append("[改行]")
            ' 工事合計 sets 名称編集 to 工事費計, which is also the 項目名 of the following record. Matching by
            ' name text alone could confuse the two.
            ret.Append("項目名=工事合計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=工事費計;規格編集=;数量編集=;単位編集=;出力順=64")
            ret.Append("[改行]")
            ret.Append("項目名=工事費計;出力=True;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=65")
            ret.Append("[改行]")
            ' 項目名 is empty here, so this record is identified only by its position and by 出力順=66.
            ' It has 出力=False.
            ret.Append("項目名=;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=66")
            ret.Append("[改行]")
            ret.Append("項目名=請負金額;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=67")
            ret.Append("[改行]")
            ' 請負消費税 is the last depth-2 record. From here on the remaining records are all
            ' 出力=False.
            ret.Append("項目名=請負消費税;出力=False;明細種別=経費明細;階層の深さ=2;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=68")
            ret.Append("[改行]")
            ret.Append("項目名=請負工事合計;出力=False;明細種別=経費明細;階層の深さ=1;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=69")
            ret.Append("[改行]")
            ret.Append("項目名=合算工事価格;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=70")
            ret.Append("[改行]")
            ret.Append("項目名=合算消費税;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=;単位編集=;出力順=71")
            ret.Append("[改行]")
            ret.Append("項目名=合算工事合計;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=72")
            ret.Append("[改行]")
            ' The final record gets no trailing [改行]. It is also the only record with the extra
            ' key 経費明細表示順機能, whose value is written as lowercase "false", while every 出力 value
            ' uses "False". A case-sensitive comparison would treat the two spellings differently.
            ret.Append("項目名=合算契約保証費;出力=False;明細種別=経費明細;階層の深さ=0;コード_編集=;名称編集=;規格編集=;数量編集=-;単位編集=-;出力順=73;経費明細表示順機能=false")


        Catch ex As Exception

            ' Throw with no operand rethrows the same exception and keeps its original stack
            ' trace, so a failure inside the Try reaches the caller unchanged.
            Throw

        End Try


        ' This line is reached only if every Append succeeded, because an exception leaves the
        ' function through the rethrow. A caller therefore never receives a half-built template.
        Return ret.ToString

    End Function

End Class
