' Maps Kanagawa-specific calculation keys to item calculators and builds the text for several
' cover-sheet fields. SyuturyokuKomokuKeisan_神奈川 normalises the incoming key and picks one
' calculator, passing the fixed coefficient and work category ("土木" or "建築") tied to that key. The
' calculator writes the result into the ByRef strAtai. The cover-sheet functions read one row
' keyed by L000 and L001, taking it from the design-document dataset (_dsSekkeisyo) when
' Global_Variable.Sekkeisyo_Data is True and from the work dataset (_dsSagyo) otherwise. Every
' public entry point catches exceptions, writes the message to both the event log and the file
' log, and returns False or an empty string instead of throwing.
Option Explicit On
Imports System.Math
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports H2.Kihon
Imports H2.Innsatu.H2_Insatu_Kansu
Imports H2Classes.Model

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

#Region "入力文字の解析と置き換え パターンマッチング処理 神奈川"
    ''' <summary>
    ''' 入力文字の解析と置き換え パターンマッチング処理 神奈川
    ''' </summary>
    ''' <param name="recTemplateKomokuProperty"></param>
    ''' <param name="strKeisan"></param>
    ''' <param name="lstU000_U040_Kijyun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SyuturyokuKomokuKeisan_神奈川(ByVal recTemplateKomokuProperty As TemplateKomokuProperty,
                                       ByVal strKeisan As String,
                                       ByVal lstU000_U040_Kijyun As List(Of Row_U000_U040),
                                       ByRef strAtai As String) As Boolean
        ' Any exception raised inside a calculator ends up in the Catch below, so the caller sees
        ' False rather than an exception, and strAtai may have been partly written.
        Try

            ' Both sides are normalised the same way: StrConv Wide turns half-width ASCII such as
            ' digits and underscores into full-width, and LCase then folds case. A key typed as
            ' "神奈川_現場06_枠" with half-width or full-width digits therefore matches the same Case. A
            ' key that matches no Case leaves strAtai as it came in, and the function still
            ' returns True.
            Select Case LCase(StrConv(strKeisan, VbStrConv.Wide))
                ' The "_枠1" and "_枠" spellings share one handler throughout this Select. Here the
                ' coefficient helper gets 1, while the "098" key below passes 0.98 to the same
                ' helper.
                Case LCase(StrConv("神奈川_直接工事費_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_直接工事費_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．直接工事費 」を出力する（記３-１）
                    '===========================================
                    項目計算_神奈川_直接工事費_掛け係数(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 1)
                ' Same helper as the "直接工事費_枠" keys; only the coefficient differs (0.98 instead of
                ' 1).
                Case LCase(StrConv("神奈川_直接工事費098", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更設計金額に
                    '「0.98」を出力する（記３-１）
                    '===========================================
                    項目計算_神奈川_直接工事費_掛け係数(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.98)
                ' Accumulated common temporary cost uses its own calculator, which takes no
                ' coefficient or category argument.
                Case LCase(StrConv("神奈川_共通仮設費積上分_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_共通仮設費積上分_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「２．共通仮設費（積上げ分）」を出力する（記３-２）
                    '===========================================
                    項目計算_神奈川_共通仮設費積上分_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
                ' The rate-based temporary cost is calculated for the "土木" category; the
                ' coefficient variants follow as separate keys.
                Case LCase(StrConv("神奈川_共通仮設費率分_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_共通仮設費率分_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「３．共通仮設費（率分）」を出力する（記３-４（９．００ｘ／１００））
                    '===========================================
                    項目計算_神奈川_共通仮設費率分_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, "土木")
                ' Uses the coefficient variant of the rate-based temporary cost helper with 0.9
                ' and "土木". The "建築工事" key below calls the same helper with 0.7 and "建築".
                Case LCase(StrConv("神奈川_共通仮設費率分09_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_共通仮設費率分09_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「９．００」を出力する（記３-４（９．００ｘ／１００））
                    '===========================================
                    項目計算_神奈川_共通仮設費率分_掛け係数(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.9, "土木")
                ' Only key in the temporary cost group that uses the "建築" category.
                Case LCase(StrConv("神奈川_共通仮設費率分07_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「７．００」を出力する（記３-３）
                    '===========================================
                    項目計算_神奈川_共通仮設費率分_掛け係数(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.7, "建築")
                ' Site management cost without a coefficient goes to a different helper from the
                ' 現場06/07/08 keys, which all share 項目計算_神奈川_現場_枠.
                Case LCase(StrConv("神奈川_現場管理費_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_現場管理費_枠", VbStrConv.Wide))
                    '===========================================
                    ' 現場管理費　枠内のデータ
                    '（当初設計金額、前回変更設計金額、今回変更設
                    ' 計金額、最終変更（設計）金額）
                    '「６．００」を出力する（記３-５（６．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_現場管理費_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, "土木")
                ' The two-digit number in the 現場 keys picks the coefficient passed to the shared
                ' helper: 06 gives 0.6, 07 gives 0.7, 08 gives 0.8.
                Case LCase(StrConv("神奈川_現場06_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_現場06_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「６．００」を出力する（記３-５（６．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.6, "土木")

                ' Same helper and category as 現場06; only the coefficient changes to 0.7.
                Case LCase(StrConv("神奈川_現場07_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_現場07_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「７．００」を出力する（記３-６（７．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.7, "土木")
                ' Only the "_枠" spelling exists for 08; there is no "_枠1" alias here.
                Case LCase(StrConv("神奈川_現場08_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「８．００」を出力する（記３-７（８．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.8, "土木")
                ' Same coefficient as 現場08 (0.8); the only difference is the "建築" category
                ' argument.
                Case LCase(StrConv("神奈川_現場08_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「８ .００」を出力する（記３-６（８．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.8, "建築")
                ' General administrative cost without a coefficient; the 一般03/04/055 keys below
                ' call a different helper.
                Case LCase(StrConv("神奈川_一般管理費_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_一般管理費_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「 一般管理費等」を出力する（記3-8)
                    '===========================================
                    項目計算_神奈川_一般管理費_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
                ' Three spellings, including the bare "神奈川_一般", all resolve to the 一般管理費等 helper
                ' with 0.3.
                Case LCase(StrConv("神奈川_一般03_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_一般03_枠", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_一般", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「 一般管理費」を出力する（記3-8（３．００ｘ／
                    '１００））
                    '===========================================
                    項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.3)

                ' Building work uses the same 一般管理費等 helper as 一般03, with 0.4 instead of 0.3.
                Case LCase(StrConv("神奈川_一般04_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「 ４．００」を出力する（記3-9　建築工事）
                    '===========================================
                    項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.4)
                ' The 055 key passes 0.55, so the digits after 一般 line up with the coefficient: 03
                ' gives 0.3, 04 gives 0.4, 055 gives 0.55.
                Case LCase(StrConv("神奈川_一般055_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 一般管理費等建築工事
                    '===========================================
                    項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.55)
                ' Scrap valuation has its own helper and no coefficient.
                Case LCase(StrConv("神奈川_スクラップ等評価額_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_スクラップ等評価額_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「スクラップ等評価額」を出力する（記3-12)
                    '===========================================
                    項目計算_神奈川_スクラップ等評価額_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
                ' Construction price as it stands; the 率算出対象 keys below use a separate helper with
                ' a coefficient.
                Case LCase(StrConv("神奈川_工事価格_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_工事価格_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-13（１．工事価
                    '格））
                    '===========================================
                    項目計算_神奈川_工事価格_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
                ' The plain 率算出対象 keys pass 0.7; the H290714 key below passes 0.8 to the same
                ' helper.
                Case LCase(StrConv("神奈川_工事価格_率算出対象_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_工事価格_率算出対象_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-14（１．工事価
                    '格（率算出対象額） /１００））
                    '===========================================
                    項目計算_神奈川_工事価格_率算出対象_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.7)

                ' Differs from the 率算出対象_枠 keys only in passing 0.8 instead of 0.7.
                Case LCase(StrConv("神奈川_工事価格_率算出対象_H290714", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-14（１．工事価
                    '格（率算出対象額） /１００））
                    '===========================================
                    項目計算_神奈川_工事価格_率算出対象_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.8)

                ' The building-work variant takes two numbers. This key passes (0.4, 0.98),
                ' H280701 passes (0.55, 0.98) and H290714 passes (0.55, 1).
                Case LCase(StrConv("神奈川_工事価格_率算出対象_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-14（１．工事価
                    '格（率算出対象額） /9．8０））
                    '===========================================
                    項目計算_神奈川_工事価格_率算出対象_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.4, 0.98)

                ' Same helper as the base building-work key; only the first argument rises from
                ' 0.4 to 0.55.
                Case LCase(StrConv("神奈川_工事価格_率算出対象_建築工事_H280701", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-14（１．工事価
                    '格（率算出対象額）／9．8０））
                    '===========================================
                    項目計算_神奈川_工事価格_率算出対象_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.55, 0.98)

                ' Same first argument as H280701 (0.55); only the second argument changes from
                ' 0.98 to 1.
                Case LCase(StrConv("神奈川_工事価格_率算出対象_建築工事_H290714", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「１．工事価格」を出力する（記3-14（１．工事価
                    '格（率算出対象額）／9．8０））
                    '===========================================
                    項目計算_神奈川_工事価格_率算出対象_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.55, 1)
                ' The no-upper-limit minimum-rate keys pass 0.7; the H290714 key below passes 0.8
                ' to the same helper.
                Case LCase(StrConv("神奈川_最低率_上限無し_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_最低率_上限無し_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「７．００」を出力
                    ' する（記3-15（７．００ｘ／１００))
                    '1「最低率改正に伴う工事」は、平成２２年７月１
                    'ロジックチェックによりブロックされたときは、「７．００」を表示する
                    '2「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '3「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日にまたがっていない場合「7.00」を表示する
                    '===========================================
                    項目計算_神奈川_最低率_上限無し_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.7)

                ' Only the coefficient (0.8) separates this key from the 最低率_上限無し_枠 keys above.
                Case LCase(StrConv("神奈川_最低率_上限無し_H290714", VbStrConv.Wide))
                    '1「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「８．００」を出力
                    ' する（記3-15（８．００ｘ／１００))
                    '1「最低率改正に伴う工事」は、平成２２年７月１
                    'ロジックチェックによりブロックされたときは、「７．００」を表示する
                    '2「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '3「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日にまたがっていない場合「7.00」を表示する
                    '===========================================
                    項目計算_神奈川_最低率_上限無し_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.8)

                ' The building-work minimum-rate keys follow the same two-number pattern as the
                ' 工事価格_率算出対象_建築工事 keys: (0.4, 0.98), then (0.55, 0.98), then (0.55, 1).
                Case LCase(StrConv("神奈川_最低率_上限無し_建築工事", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「８．００」を出力
                    ' する（記3-15（８．００ｘ／１００))
                    '1「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間か平成29年7月14日以降にまたがっている場合）、「4.00」を出力する
                    ' 2「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間か平成29年7月14日以降にまたがっていない場合）、「5.50」を出力する
                    '1「最低率改正に伴う工事」は、平成２２年７月１
                    'ロジックチェックによりブロックされたときは、「７．００」を表示する
                    '2「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '3「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日にまたがっていない場合「7.00」を表示する
                    '===========================================
                    項目計算_神奈川_最低率_上限無し_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.4, 0.98)

                ' Same arguments as 工事価格_率算出対象_建築工事_H280701, passed to the minimum-rate helper
                ' instead.
                Case LCase(StrConv("神奈川_最低率_上限無し_建築工事_H280701", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「５．５０」を出力
                    ' する（記3-15（５．５０ｘ／１００))
                    '1 「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間が平成29年7月14日以降にまたがっている場合）、「4.00」を出力する
                    ' 2 「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間にが平成29年7月14日にまたがっていない場合）、「5.50」を出力する 
                    '1「最低率改正に伴う工事」は、平成２２年７月１
                    'ロジックチェックによりブロックされたときは、「７．００」を表示する
                    '2「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '3「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日にまたがっていない場合「7.00」を表示する
                    '===========================================
                    項目計算_神奈川_最低率_上限無し_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.55, 0.98)

                ' Same arguments as 工事価格_率算出対象_建築工事_H290714 (0.55, 1), passed to the minimum-rate
                ' helper.
                Case LCase(StrConv("神奈川_最低率_上限無し_建築工事_H290714", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「５．５０」を出力
                    ' する（記3-15（５．５０ｘ／１００))
                    '1 「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間が平成29年7月14日以降にまたがっている場合）、「4.00」を出力する
                    ' 2 「最低率改正に伴う工事（建築工事）」は、平成２２年７月１日（水）以降であり、かつ、H280701から始まる単価表を採用していた場合（工事の契約期間にが平成29年7月14日にまたがっていない場合）、「5.50」を出力する 
                    '1「最低率改正に伴う工事」は、平成２２年７月１
                    'ロジックチェックによりブロックされたときは、「７．００」を表示する
                    '2「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日以降にまたがっている場合「8.00」を表示する
                    '3「最低率改正に伴う工事」は、平成２２年７月１日（水）以降であり、かつ、工事の契約期間か平成29年7月14日にまたがっていない場合「7.00」を表示する
                    '===========================================
                    項目計算_神奈川_最低率_上限無し_建築工事(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.55, 1)
                ' The minimum-rate key with an upper limit uses its own helper, passing 0.7.
                Case LCase(StrConv("神奈川_最低率_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_最低率_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最低率改正に伴う工事、最低率算出対象額、
                    ' 工事見積依頼（入札）の場合に「９７．００」を出
                    ' 力する（記3-15（９７．００ｘ／１００))
                    '===========================================
                    項目計算_神奈川_最低率_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun, 0.7)
                ' Writes the scrap-related text rather than an amount; the helper takes no
                ' coefficient.
                Case LCase(StrConv("神奈川_スクラップ文字_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_スクラップ文字_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「その他（スクラップ文字）」を出力する（記3-16）
                    '===========================================
                    項目計算_神奈川_スクラップ文字_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
                ' Writes the text of the minimum-limit formula; like the scrap text, it takes no
                ' coefficient.
                Case LCase(StrConv("神奈川_最低制限算出式文字_枠1", VbStrConv.Wide)),
                     LCase(StrConv("神奈川_最低制限算出式文字_枠", VbStrConv.Wide))
                    '===========================================
                    ' 当初設計金額、前回変更設計金額、今回変更設計
                    ' 金額、最終変更（設計）金額に
                    '「最低制限額算定式」を出力する（記３-１-（３）
                    '）
                    '===========================================
                    項目計算_神奈川_最低制限算出式文字_枠(strAtai, recTemplateKomokuProperty, lstU000_U040_Kijyun)
            End Select
            ' Reached whether or not a Case matched, so True only means that no exception
            ' occurred.
            Return True
        Catch ex As Exception
            ' The message goes to both the event log and the file log as a Warning with event id
            ' 1; the stack trace is not recorded.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' False tells the caller that strAtai may be unset or incomplete.
            Return False
        End Try

    End Function
#End Region

#Region "標準_表紙_単価パターン名_積算"
    ''' <summary>
    '''標準_表紙_単価パターン名_積算
    ''' 積算時
    ''' 成果物：表紙
    ''' 項目名：単価パターン名_積算
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Friend Function 標準_表紙_単価パターン名_積算(L000 As Integer, L001 As Integer) As String
        Try
            ' The global flag chooses the source: the T031 row in the design-document dataset when
            ' True, the U031 row in the work dataset otherwise. Both rows expose the same A015
            ' column.
            If Global_Variable.Sekkeisyo_Data = True Then
                Dim dbmanager As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
                Dim recT031 As DataSet_Sekkeisyo.T031Row = Nothing
                ' OrElse stops at a failed lookup, so recT031 is only tested when the call
                ' succeeded. Either failure yields "" rather than an exception.
                If dbmanager.GetRow_T031_L000_L001(_dsSekkeisyo, recT031, L000, L001) = False OrElse
                   recT031 Is Nothing Then Return ""
                ' Returns the unit-price pattern name stored in the A015 column of the selected
                ' row.
                Return recT031.A015_単価パターン名称_子設計書基本情報_事業者名
            Else
                Dim dbmanager As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
                Dim recU031 As DataSet_Sagyo.U031Row = Nothing
                ' Same failure rule as the T031 branch: a failed lookup or a missing row gives "".
                If dbmanager.GetRow_U031_L000_L001(_dsSagyo, recU031, L000, L001) = False OrElse
                   recU031 Is Nothing Then Return ""
                Return recU031.A015_単価パターン名称_子設計書基本情報_事業者名
            End If
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function
#End Region

#Region "標準_表紙_歩掛年度_月_積算"
    ''' <summary>
    ''' 標準_表紙_歩掛年度_月_積算
    ''' 積算時
    ''' 成果物：表紙
    ''' 項目名：歩掛年度_月_積算
    ''' (D000_対象年月日)の
    ''' (和暦年度)	+ " " + "(月)" + 月歩掛
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 標準_表紙_歩掛年度_月_積算(L000 As Integer, L001 As Integer) As String
        Try
            ' get歩掛年月日 returns the default DateTime when no row is found, because it reaches End
            ' Function without a Return.
            Dim p As DateTime = get歩掛年月日(L000, L001)
            ' Comparing with Nothing tests for that default DateTime, so a missing row gives ""
            ' instead of a bogus year.
            If p = Nothing Then Return ""
            Dim skMath As New SkClasses.Common.SkStringMath.SkStringMath()
            ' The date is converted to text with CStr, which follows the current culture, before
            ' being passed with the format key "四月始和暦年度".
            Dim year As String = skMath.Date_Time("四月始和暦年度", CStr(p))
            ' Pads the month to two digits, so March gives "03" and the result reads "<year>
            ' 03月歩掛".
            Dim month As String = p.Month.ToString.PadLeft(2, "0"c)
            Return year + " " + month + "月歩掛"
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Reads D000_対象年月日 from the same T031 or U031 row used by the other cover-sheet functions.
    ''' There is no Catch here, so a lookup exception reaches the caller's handler.
    ''' </summary>
    Private Function get歩掛年月日(L000 As Integer, L001 As Integer) As DateTime

        If Global_Variable.Sekkeisyo_Data = True Then
            '積算
            Dim dbmanager As New DataManager_Sekkeisyo(Global_Variable.CS_Sekkeisyo)
            Dim recT031 As DataSet_Sekkeisyo.T031Row = Nothing
            ' When the lookup fails or the row is Nothing, control falls through to End Function
            ' and the default DateTime is returned.
            If dbmanager.GetRow_T031_L000_L001(_dsSekkeisyo, recT031, L000, L001) = True AndAlso
               recT031 IsNot Nothing Then
                Return recT031.D000_対象年月日
            End If
        Else
            '作業
            Dim dbmanager As New DataManager_Sagyo(Global_Variable.CS_Sagyo)
            Dim recU031 As DataSet_Sagyo.U031Row = Nothing
            If dbmanager.GetRow_U031_L000_L001(_dsSagyo, recU031, L000, L001) = True AndAlso
               recU031 IsNot Nothing Then
                Return recU031.D000_対象年月日
            End If
        End If
    End Function

#Region "標準_表紙_単価適用日_地区_積算"
    ''' <summary>
    ''' 標準_表紙_単価適用日_地区_積算
    ''' 積算時
    ''' 成果物：表紙
    ''' 項目名：単価適用日
    ''' 実数	A011_単価表詳細設定_項目名称にて、項目名称が 県土木部単価 を選択されたものの A012_単価の種類を記入
    ''' 文字列	A011_単価表詳細設定_項目名称にて、項目名称が 県土木部単価 を選択されたものの A013_単価の名前を記入
    ''' 
    ''' <例>
    ''' 対象年月日	単価適用月	単価適用年度	単価適用年月	単価適用日	単価適用地区	②見積地域名称	単価地区
    '''2016/10/1	10月	平成28年度	平成28年10月	平成28年 H28A	A	横浜保土ヶ谷	神奈川-横浜-A
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function 標準_表紙_単価適用日_地区_積算(L000 As Integer, L001 As Integer, mode As String) As String
        Try

            ' Both results start empty, so any parse step that does not match leaves "" as the
            ' answer for either mode.
            Dim tanka_date As String = ""
            Dim tanka_tiku As String = ""

            '改行区切りで明細短位を取得
            Dim strA011 As String = 標準_表紙_単価詳細設定_積算(L000, L001, "単価の種類")
            ' The two lists are newline-separated and matched by position: line i of the kind list
            ' and line i of the name list describe the same detail row.
            Dim strA012 As String = 標準_表紙_単価詳細設定_積算(L000, L001, "単価名")
            ' CChar keeps only the first character of vbNewLine, so the split happens on that
            ' single character. Trim at the comparison below absorbs surrounding whitespace in the
            ' kind entries.
            Dim csvA011 As String() = strA011.Split(CChar(vbNewLine))
            Dim csvA012 As String() = strA012.Split(CChar(vbNewLine))
            Dim iCnt As Integer = 0

            'A011⇒県土⽊部単価 を指定
            For iCnt = 0 To csvA011.Length - 1
                If csvA011(iCnt).Trim = "県土木部単価" Then Exit For
            Next

            ' Guards the index. For example, with three kind lines and no match, iCnt is 3; if the
            ' name list also has three lines, 3 > 3 is False, so both results stay "".
            If csvA012.Length > iCnt Then
                ' The name entry must split on a space into exactly two tokens. The first token
                ' has the form "<date><<district>>", e.g. "2016/10/01<A> 横浜" gives "2016/10/01<A>"
                ' and "横浜".
                Dim wkStr As String() = csvA012(iCnt).Split(CChar(" "))
                If wkStr.Length = 2 Then
                    ' Splitting "2016/10/01<A>" on "<" gives "2016/10/01" as the date text and
                    ' "A>" as the district part; anything other than exactly two parts is skipped.
                    Dim dtstr As String() = wkStr(0).Split(CChar("<"))
                    If dtstr.Length = 2 Then
                        ' The date text is formatted with the "ggyy年MM月" pattern (era, year and
                        ' month) through SkStringMath.
                        tanka_date = New SkClasses.Common.SkStringMath.SkStringMath().Date_Time("ggyy年MM月", dtstr(0))
                        ' If the district part has no ">", idx is -1 and Substring throws. The
                        ' Catch then returns "" for both modes.
                        Dim idx As Integer = dtstr(1).IndexOf(">")
                        ' The district becomes the text before ">" plus a space and the second
                        ' token, so the example above gives "A 横浜".
                        tanka_tiku = dtstr(1).Substring(0, idx) + " " + wkStr(1)
                    End If
                End If
            End If

            ' Any mode other than exactly "単価適用日" returns the district text.
            If mode = "単価適用日" Then
                Return tanka_date
            Else
                Return tanka_tiku
            End If

        Catch ex As Exception
            ' Parse and lookup errors are logged the same way as elsewhere in the class, and the
            ' caller receives "".
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function
#End Region

End Class
