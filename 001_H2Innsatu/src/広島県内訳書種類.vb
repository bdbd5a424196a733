''' <summary>
''' The kind of the Hiroshima (and neighbouring) new-form breakdown (広島県新様式内訳書) that
''' H2_HiroshimaUtiwake.帳票種類 holds; no file declared it. 自動判別 (0, the default of a new
''' breakdown) means "not chosen yet": Disp_Preview_Hiroshima then decides the kind from the
''' expense classes of the estimate (Check経費区分). The members are the ones the code names.
''' </summary>
Public Enum 広島県内訳書種類
    自動判別 = 0
    土木
    農林
    治山林道
    電気通信
    土木災害簡略版
    土木災害簡略版越戸ダムあり
    土木災害簡略版越戸ダムなし
    広島県_土木災害復旧工事
    業務委託土木
    業務委託建築営繕
    植栽管理業務
    地域維持業務
    運転単価契約
    機械工事
    弾薬
    福山
    福山_営繕
    福山書式１
    福山書式２
    福山書式３
    福山市土木
    福山市下水
    福山市水道
    福山市公共下水道
    福山市特環
    福山市上下水道
    福山市上下水道工事
    福山市道路
    福山市下水道
    福山市建築
    福山市ベース
    福山市造成
    官積算方式_福山県土_橋梁下部工
    官積算方式_福山県土_橋梁架設工
    官積算方式_福山県土_土木一式工事
    変更設計内訳書
    変更設計内訳書_率
    変更設計内訳書_例
    広島市下水道工事
    広島県下水道工事
    現場調書_工種種目等_広島
    現場調書_工種種目等_尾道_福山
    労務調書_広島
    内訳書
    見積内訳書
    R01内訳書
    山口
    山口_土木災害対応版
    修正
    営繕土木_幅下げ
    営繕土木_行下げ
    営繕土木_幅下げ_改版0801
    東広島市工事価格内訳書
    用途指定なしの内訳書
End Enum
