' Translates a caller's raw print parameters into the keyed settings dictionary that the estimate
' printing code reads, renaming keys and filling defaults for anything missing. Every value is
' read through the helper's ValueGet with a fallback and written through ValueSet. Rounding
' settings for estimates 1–4 are gathered into a nested dictionary, and the priority-order string
' is turned into another nested dictionary. Per-estimate and per-design-document constants are
' copied under a 定数_ prefix. Any exception is shown in a message box and reported by returning
' False.
Option Strict Off
Option Explicit On

Namespace H2.Sekisan
Partial Public Class VB6_Innsatu
    ''' <summary>
    ''' Fills retDicPrm in place and returns True on success. A null orgDicPrm throws at
    ''' ContainsKey, inside the Try, so it is reported rather than propagated. On failure retDicPrm
    ''' keeps whatever keys were already written before the exception, so callers should not use it
    ''' after a False result. The output folder defaults to the user's Documents folder when the
    ''' input has no 出力先パス key.
    ''' </summary>
    Private Function convert_InnsatuDic(ByVal orgDicPrm As Dictionary(Of String, Object), ByRef retDicPrm As Dictionary(Of String, Object)) As Boolean
        ' Used only as a helper for reads and writes on the two dictionaries passed in. It does
        ' not hold any of the converted data itself.
        Dim dic As New SkClasses.Common.Dictionary

        Try
            '----------------------------
            '辞書×辞書
            '----------------------------
            If orgDicPrm.ContainsKey("デバッグ") Then
                dic.ValueSet(retDicPrm, "デバッグ", "True")
            End If

            ' Mode and the code-reassignment function pass through unchanged, with an empty string
            ' when absent.
            Dim vMode As String = dic.ValueGet(orgDicPrm, "モード", "")
            '20210223
            Dim vFunc As String = dic.ValueGet(orgDicPrm, "コードの付替", "")

            ' Missing estimate identifiers become 0, so downstream code sees 0 rather than a
            ' missing key.
            Dim v設計書No As Integer = dic.ValueGet(orgDicPrm, "sekkeisyono", 0)
            Dim v積算No As Integer = dic.ValueGet(orgDicPrm, "sekisanno", 0)
            Dim v工事コード As String = dic.ValueGet(orgDicPrm, "ProCode", "")
            Dim v工事区分 As String = dic.ValueGet(orgDicPrm, "ProKubu", "")

            Dim v歩掛年月 As String = dic.ValueGet(orgDicPrm, "bukakarinenngetu", "")
            '20200113
            Dim vBukakarinenngetu As DateTime
            ' Both a missing key (empty string) and unparseable text fall back to 2013/01/01. For
            ' example, an input of "abc" fails IsDate and yields that default date instead of
            ' throwing. IsDate("") is already False, so the first test only makes the empty case
            ' explicit.
            If v歩掛年月 = "" Or IsDate(v歩掛年月) = False Then
                vBukakarinenngetu = DateTime.Parse("2013/01/01")
            Else
                vBukakarinenngetu = DateTime.Parse(v歩掛年月)
            End If

            ' Output-destination contact fields are read from short romanized keys and re-stored
            ' below under 出力… names, defaulting to empty strings.
            Dim v出力先_ファックス As String = dic.ValueGet(orgDicPrm, "fax", "")
            Dim v出力先_電話番号 As String = dic.ValueGet(orgDicPrm, "tel", "")
            Dim v出力先_会社名 As String = dic.ValueGet(orgDicPrm, "kaisyamei", "")
            Dim v出力先_氏名 As String = dic.ValueGet(orgDicPrm, "shimei", "")
            Dim v出力先_住所 As String = dic.ValueGet(orgDicPrm, "jyuusyo", "")
            Dim v出力回答者氏名 As String = dic.ValueGet(orgDicPrm, "出力回答者氏名", "")
            ' sekkeimode becomes the design mode (設計モード) and dispmode the display mode (表示モード) in
            ' the output.
            Dim v改訂 As String = dic.ValueGet(orgDicPrm, "sekkeimode", "")
            Dim vdispmode As String = dic.ValueGet(orgDicPrm, "dispmode", "")

            Dim v工事名1 As String = dic.ValueGet(orgDicPrm, "koujimei1", "")
            Dim v工事名2 As String = dic.ValueGet(orgDicPrm, "koujimei2", "")

            '設計書モード、表示モード
            If v改訂 = "" Then
                ' Only when sekkeimode is empty are both modes forced, to "1" and "01". Any
                ' dispmode the caller supplied is overwritten in that case. When sekkeimode is
                ' present, dispmode passes through even if it is empty.
                v改訂 = "1"
                vdispmode = "01"
            End If

            ' From here, values are written under the key names the printing code expects. For
            ' example, input "sekkeisyono" becomes output "設計書No".
            dic.ValueSet(retDicPrm, "ProCode", v工事コード)
            dic.ValueSet(retDicPrm, "ProKubu", v工事区分)

            dic.ValueSet(retDicPrm, "モード", vMode)
            '20210223
            dic.ValueSet(retDicPrm, "コードの付替", vFunc)
            ' The three parent-total keys are reset to 0 on every call, whatever the input
            ' contained.
            dic.ValueSet(retDicPrm, "親契約保証費1", 0)
            dic.ValueSet(retDicPrm, "親工事合計1", 0)
            dic.ValueSet(retDicPrm, "親工事価格1", 0)

            dic.ValueSet(retDicPrm, "設計書No", v設計書No)
            dic.ValueSet(retDicPrm, "積算No", v積算No)
            ' The same normalized date is also stored again under 定数_歩掛年月 further down, so both
            ' keys always agree.
            dic.ValueSet(retDicPrm, "歩掛年月", vBukakarinenngetu)

            dic.ValueSet(retDicPrm, "出力ファックス", v出力先_ファックス)
            dic.ValueSet(retDicPrm, "出力電話", v出力先_電話番号)
            dic.ValueSet(retDicPrm, "出力会社名", v出力先_会社名)
            dic.ValueSet(retDicPrm, "出力氏名", v出力先_氏名)
            dic.ValueSet(retDicPrm, "出力住所", v出力先_住所)
            dic.ValueSet(retDicPrm, "出力回答者氏名", v出力回答者氏名)
            '20190904
            dic.ValueSet(retDicPrm, "出力先パス", dic.ValueGet(orgDicPrm, "出力先パス", System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)))
            dic.ValueSet(retDicPrm, "設計モード", v改訂)
            dic.ValueSet(retDicPrm, "表示モード", vdispmode)

            dic.ValueSet(retDicPrm, "工事名1", v工事名1)
            dic.ValueSet(retDicPrm, "工事名2", v工事名2)

            dic.ValueSet(retDicPrm, "定数_歩掛年月", vBukakarinenngetu)

            ' The data payload is copied untouched, defaulting to an empty string.
            dic.ValueSet(retDicPrm, "data", dic.ValueGet(orgDicPrm, "data", ""))
            dic.ValueSet(retDicPrm, "data", dic.ValueGet(orgDicPrm, "data", ""))

            '内訳表＜Ｎディクショナリー
            Dim dic端数処理 As New Dictionary(Of String, Object)
            '【積算ト、直工_内訳表＜Ｎ_丸め桁】
            '【積算ト、直工_内訳表＜Ｎ_端数処理】
            '【積算ト、直工_Ｎ_階層数】
            '【積算ト、直工_内訳表＞Ｎ_丸め桁】
            '【積算ト、直工_内訳表＞Ｎ_端数処理】

            For i As Integer = 1 To 4
                ' For each estimate 1–4, every rounding key is copied under the same name into
                ' dic端数処理, defaulting to the string "0". The full-width Ｎ is part of the literal
                ' key text, not replaced by a number. For example, with i = 2 the key is
                ' "積算2直工_内訳表＜Ｎ_丸め桁".
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＜Ｎ_丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＜Ｎ_丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＜Ｎ_端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＜Ｎ_端数処理", "0"))

                ' Hierarchy depth for the direct-work breakdown, also defaulting to "0".
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_Ｎ_階層数", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_Ｎ_階層数", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＞Ｎ_丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＞Ｎ_丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＞Ｎ_端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＞Ｎ_端数処理", "0"))
                '20190409
                '内訳表＜Ｎ＞、表題単価_端数処理
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＜Ｎ_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＜Ｎ_表題端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "直工_内訳表＞Ｎ_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "直工_内訳表＞Ｎ_表題端数処理", "0"))

                ' Common temporary-cost title rounding sits beside the direct-work keys in the
                ' same flat nested dictionary.
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_表題端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_表題端数処理", "0"))

                '【積算ト、特別単端表_明細丸め桁】
                '【積算ト、特別単端表_明細端数処理】
                '【積算ト、特別単端表_表題端数処理】
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "特別単端表_明細丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "特別単端表_明細丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "特別単端表_明細端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "特別単端表_明細端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "特別単端表_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "特別単端表_表題端数処理", "0"))

                ' Each table type (special unit price, standard unit price, construction package,
                ' machine operation) gets detail digits, detail rounding, title rounding and title
                ' significant digits.
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "特別単端表_表題有効桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "特別単端表_表題有効桁", "0"))

                '【積算ト、標準単価表_明細丸め桁】
                '【積算ト、標準単価表_明細端数処理】
                '【積算ト、標準単価表_表題端数処理】
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "標準単価表_明細丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "標準単価表_明細丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "標準単価表_明細端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "標準単価表_明細端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "標準単価表_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "標準単価表_表題端数処理", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "標準単価表_表題有効桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "標準単価表_表題有効桁", "0"))

                '【積算ト、施工パッケージ_明細丸め桁】
                '【積算ト、施工パッケージ_明細端数処理】
                '【積算ト、施工パッケージ_表題端数処理】
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "施工パッケージ_明細丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "施工パッケージ_明細丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "施工パッケージ_明細端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "施工パッケージ_明細端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "施工パッケージ_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "施工パッケージ_表題端数処理", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "施工パッケージ_表題有効桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "施工パッケージ_表題有効桁", "0"))

                '【積算ト、機械運転単価表_明細丸め桁】
                '【積算ト、機械運転単価表_明細端数処理】
                '【積算ト、機械運転単価表_表題端数処理】
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "機械運転単価表_明細丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "機械運転単価表_明細丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "機械運転単価表_明細端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "機械運転単価表_明細端数処理", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "機械運転単価表_表題端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "機械運転単価表_表題端数処理", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "機械運転単価表_表題有効桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "機械運転単価表_表題有効桁", "0"))


                '20190409
                '内訳表＜Ｎ_丸め桁(Nは1～4)
                '内訳表＜Ｎ_端数処理(Nは1～4)
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＜Ｎ_端数処理", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_Ｎ_階層数", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_Ｎ_階層数", "0"))

                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_丸め桁", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_丸め桁", "0"))
                dic.ValueSet(dic端数処理, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_端数処理", dic.ValueGet(orgDicPrm, "積算" & CStr(i) & "共通仮設費_内訳表＞Ｎ_端数処理", "0"))

            Next
            ' The whole nested dictionary is stored as a single value, so consumers must fetch
            ' "dic端数処理" first and then look up the per-estimate keys inside it.
            dic.ValueSet(retDicPrm, "dic端数処理", dic端数処理)

            'パラメータセンタ設定＜優先順＞
            Dim vJun As String = dic.ValueGet(orgDicPrm, "パラメータセンタ設定_優先順", "")
            ' A fresh dictionary is created on each call and filled by dicserializeReverce from
            ' the serialized string. The output therefore holds this dictionary object, not the
            ' original string.
            Dim orgJun As New Dictionary(Of String, Object)
            dic.dicserializeReverce(0, orgJun, vJun)
            dic.ValueSet(retDicPrm, "パラメータセンタ設定_優先順", orgJun)

            '定数_規格動作
            Dim v規格動作ID As String = dic.ValueGet(orgDicPrm, "プロパティ規格動作：労務（夜間等）補正", "")
            ' The labour-correction property ID is copied under the same key, or an empty string
            ' if absent.
            dic.ValueSet(retDicPrm, "プロパティ規格動作：労務（夜間等）補正", v規格動作ID)

            '広島県新様式内訳書 API_地域が設定されている場合
            Dim v広島県新様式 As String = dic.ValueGet(orgDicPrm, "hiroshimaken", "")
            ' Unlike most keys, this one is written only when the input is non-blank. Downstream
            ' code must test for its presence rather than expect an empty value.
            If String.IsNullOrWhiteSpace(v広島県新様式) = False Then
                dic.ValueSet(retDicPrm, "広島県新様式内訳書", v広島県新様式)
            End If

            ' This loop covers estimates 1–5, one more than the rounding loop above. Each key is
            ' copied with a 定数_ prefix, defaulting to an empty string. For example, "積算3消費税率"
            ' becomes "定数_積算3消費税率".
            For i As Integer = 1 To 5
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "支給品費", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "支給品費", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "最終計算種類", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "最終計算種類", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "工種名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "工種名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "前払金割合選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "前払金割合選択名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "ｲﾒｰｼﾞｱｯﾌﾟ選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "ｲﾒｰｼﾞｱｯﾌﾟ選択名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "施工地域選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "施工地域選択名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "契約保証費選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "契約保証費選択名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "消費税率", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "消費税率", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "緊急工事選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "緊急工事選択名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "間接労務工場管理計上区分", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "間接労務工場管理計上区分", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "経費区分名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "経費区分名", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "経費区分備考", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "経費区分備考", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "法定福利費", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "法定福利費", ""))
                dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "週休２日制補正選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "週休２日制補正選択名", ""))

                ' For each estimate there are 30 design-document slots, each with 12 keys. That
                ' produces 5 × 30 × 12 = 1800 output keys, plus 5 × 14 = 70 from the outer loop.
                ' Numbers are not padded, so "設計書1" and "設計書10" are distinct keys. For example, i
                ' = 2 and j = 15 give "定数_積算2設計書15工種名".
                For j As Integer = 1 To 30
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "工種名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "工種名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "前払金割合選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "前払金割合選択名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "ｲﾒｰｼﾞｱｯﾌﾟ選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "ｲﾒｰｼﾞｱｯﾌﾟ選択名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "施工地域選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "施工地域選択名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "契約保証費選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "契約保証費選択名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "消費税率", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "消費税率", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "緊急工事選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "緊急工事選択名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "間接労務工場管理計上区分", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "間接労務工場管理計上区分", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "経費区分名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "経費区分名", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "経費区分備考", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "経費区分備考", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "法定福利費", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "法定福利費", ""))
                    dic.ValueSet(retDicPrm, "定数_積算" & i.ToString & "設計書" & j.ToString & "週休２日制補正選択名", dic.ValueGet(orgDicPrm, "積算" & i.ToString & "設計書" & j.ToString & "週休２日制補正選択名", ""))

                Next
            Next

            ' Reached only when every copy above completed without an exception.
            Return True
        Catch ex As Exception
            ' The error is shown in a modal WPF message box, which blocks the calling thread until
            ' it is dismissed. The caller then receives False.
            System.Windows.MessageBox.Show(ex.Message.ToString)
            Return False
        End Try

    End Function


End Class
End Namespace
