' Normalises the settings dictionary used by the unit-price sheet. Each expected key is passed to
' ParaCheck with a default. Older codes such as "0", "1", "True" and "False" are turned into the
' labels the screens use, and values are derived from the orderer, the processing mode, the shared
' gdic設定, _dic設定ワーク and the T040 parameter text. Order matters: later rules read keys that earlier
' ParaCheck calls supplied, and 歩掛年月 is compared before it is replaced. The method ends by
' trimming every string value, and returns False after logging any exception.
Imports H2.Kihon
Imports H2.Select
Imports H2.Sekisan
Imports H2.Tankahyo.H2KihonClass_parts
Imports H2Classes.Model
Imports SkClasses
Imports SkClasses.Common.DateAndTime
Imports SkClasses.Common.String

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

#Region "Dic設定のチェック"

    ''' <summary>
    ''' Both arguments are ByRef, so the caller gets back the normalised dic設定 and possibly a
    ''' changed orderer name in strHacyusya. The method returns True only when every step runs
    ''' without an exception.
    ''' </summary>
    Private Function dic設定のチェック(ByRef dic設定 As Dictionary(Of String, Object), ByRef strHacyusya As String) As Boolean
        Try
            ' dic is the helper for the ValueGet, ValueSet, DicReverse and dicCopy calls. vm is
            ' used only for the area check near the end.
            Dim dic As New SkClasses.Common.Dictionary
            Dim vm As New H2_ViewModelClass
            ' Each ParaCheck call names a key and its default. Many of these keys are rewritten
            ' further down, so the defaults here are only starting points.
            ParaCheck("自動積み上げ", "しない", dic設定)

            ParaCheck("条件_発注者", gstr条件_発注者, dic設定)
            ParaCheck("発注明細による明細自動チェック及び自動置換機能使用フラグ", CStr(0), dic設定)
            ParaCheck("明細自動置換機能使用フラグ", CStr(0), dic設定)
            ParaCheck("条件指定による明細自動置換機能使用フラグ", CStr(0), dic設定)
            ParaCheck("自動積算権限優先フラグ", CStr(0), dic設定)
            ParaCheck("条件自動設定機能使用フラグ", CStr(0), dic設定)
            ParaCheck("子単価表自動詳細機能使用フラグ", CStr(0), dic設定)
            ParaCheck("単価表明細補正列表示", CStr(0), dic設定)

            ParaCheck("ＩＣＴ活用機能使用フラグ", "使用しない", dic設定)
            ParaCheck("ＩＣＴ活用機能使用フラグ", "使用しない", dic設定)
            ParaCheck("情報化施工機能使用フラグ", "使用しない", dic設定)
            ParaCheck("条件設定チェックフラグ", "使用しない", dic設定)
            ParaCheck("夜間割増自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("小型車割増自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("冬季割増自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("山岳割増自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("賃料補正自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("賃料長期補正自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("損率補正自動設定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("損率補正対象単価表", "", dic設定)
            ParaCheck("タイヤ損耗費自動設定機能使用フラグ", CStr(0), dic設定)
            '施工量補正処理
            ParaCheck("施工量補正自動設定機能使用フラグ", "有効にしない", dic設定)
            ' A stored "0" is mapped to the label "有効にしない" so later code compares against one form
            ' only.
            If dic設定("施工量補正自動設定機能使用フラグ") = "0" Then
                dic設定("施工量補正自動設定機能使用フラグ") = "有効にしない"
            End If
            ParaCheck("施工量補正選択リスト", "", dic設定)
            ParaCheck("歩車道境界ブロック等基準単位変更フラグ", CStr(0), dic設定)
            ParaCheck("検索時の基礎単価階層指定機能使用フラグ", "有効にしない", dic設定)
            ParaCheck("夜間割増引継フラグ", "引継しない", dic設定)
            ParaCheck("夜間割増引継", "なし", dic設定)
            ParaCheck("タイヤ損耗費引継フラグ", CStr(0), dic設定)
            ParaCheck("タイヤ損耗費引継", "なし", dic設定)
            ParaCheck("賃料補正引継フラグ", CStr(0), dic設定)
            ParaCheck("賃料補正引継", "", dic設定)
            ParaCheck("賃料補正初期値", "1", dic設定)
            ParaCheck("賃料長期補正引継フラグ", "有効にしない", dic設定)
            ParaCheck("賃料長期補正引継", "", dic設定)
            ParaCheck("賃料長期補正初期値", "", dic設定)
            ParaCheck("損率補正引継フラグ", CStr(0), dic設定)
            ParaCheck("損率補正引継", "", dic設定)
            ParaCheck("施工量補正引継フラグ", "引継しない", dic設定)
            ParaCheck("施工量補正初期値", "1", dic設定)
            ' Plain numbers become labelled choices: "1" becomes "標準:1" and "0.8" becomes
            ' "標準:0.8". Any other value is left as stored.
            If dic設定("施工量補正初期値") = "1" Then
                dic設定("施工量補正初期値") = "標準:1"
            ElseIf dic設定("施工量補正初期値") = "0.8" Then
                dic設定("施工量補正初期値") = "標準:0.8"
            End If
            ' This block runs only when the shared settings hold a Tokyo condition table that is
            ' itself a dictionary.
            If gdic設定.ContainsKey("東京都_条件対応表") AndAlso TypeOf (gdic設定("東京都_条件対応表")) Is Dictionary(Of String, Object) Then
                ' The condition text is built from the T040_0 value: the M900 parameter is taken
                ' with a tab separator, then its PDF条件 part, and the result goes through
                ' KeywordHenkanToKey.
                Dim str条件 As String = skData.KeywordHenkanToKey(skData.PrmGet(skData.PrmGet(CStr(dic.ValueGet(gdicT040, "T040_0", "")), "M900", vbTab), "PDF条件"))
                Dim 表示value As Boolean = False
                For Each d As Object In gdic設定("東京都_条件対応表")
                    ' Only table entries whose value mentions 施工量区分 or 施工量補正 are considered. The
                    ' first character of such an entry's key is matched against the first
                    ' character of each non-blank line of the condition text.
                    If TypeOf (d.value) Is String AndAlso (d.value.contains("施工量区分") = True OrElse d.value.contains("施工量補正")) Then
                        Dim 表示key As String = d.key.substring(0, 1)
                        Dim sp条件 As String() = Split(str条件, vbCrLf)
                        For m = 0 To sp条件.Length - 1
                            Dim tt条件 As String = sp条件(m)
                            If String.IsNullOrWhiteSpace(tt条件) = False AndAlso tt条件.Length > 0 AndAlso tt条件.Substring(0, 1) = 表示key Then
                                ' On a match, the initial value is cleared in the shared gdic設定,
                                ' not in dic設定. Example: key "A…" and a line "A…" clear it.
                                ' 表示value then ends both loops after the first hit.
                                dic.ValueSet(gdic設定, "施工量補正初期値", "")
                                表示value = True
                                Exit For
                            End If
                        Next
                    End If
                    If 表示value = True Then
                        Exit For
                    End If
                Next
            End If
            ParaCheck("施工量補正引継", "", dic設定)
            ' Carry-over is derived only when the flag contains "する" or "新規計上時", so "引継しない" is
            ' excluded.
            If String.IsNullOrWhiteSpace(dic設定("施工量補正引継フラグ")) = False Then
                If dic設定("施工量補正引継フラグ").contains("する") = True OrElse dic設定("施工量補正引継フラグ").contains("新規計上時") = True Then
                    ' "標準:1" is copied as is. A bare number such as "1.2" becomes "補正:1.2".
                    ' "標準:0.8" is neither, so the carry-over keeps its ParaCheck value.
                    If dic設定("施工量補正初期値").trim = "標準:1" Then
                        dic設定("施工量補正引継") = dic設定("施工量補正初期値").trim
                    ElseIf IsNumeric(dic設定("施工量補正初期値")) Then
                        dic設定("施工量補正引継") = "補正:" & dic設定("施工量補正初期値").trim
                    End If
                End If
            End If

            '施工量区分による補正   20240418 改修
            ParaCheck("施工量補正指定単価表大都市", "", dic設定)

            ParaCheck("施工量補正指定単価表その他地域", "", dic設定)

            ParaCheck("鉄筋工補正引継フラグ", "引継しない", dic設定)
            ParaCheck("鉄筋工補正引継", "", dic設定)
            ParaCheck("鉄筋工補正初期値", "", dic設定)

            ParaCheck("ｱｽﾌｧﾙﾄ夜間割増初期値", "なし", dic設定)
            ParaCheck("生ｺﾝ夜間割増初期値", "なし", dic設定)
            ParaCheck("ｱｽﾌｧﾙﾄ小型車割増初期値", "なし", dic設定)
            ParaCheck("生ｺﾝ小型車割増初期値", "なし", dic設定)
            ParaCheck("砕石小型車割増初期値", "なし", dic設定)
            ParaCheck("生ｺﾝ冬季割増初期値", "なし", dic設定)
            ParaCheck("生ｺﾝ山岳割増初期値", "なし", dic設定)
            ParaCheck("タイヤ損耗費初期値", "なし", dic設定)

            ParaCheck("タイヤ損耗費選択機能使用フラグ", "", dic設定)
            ParaCheck("生ｺﾝｸﾘｰﾄ割増の有無初期値", "", dic設定)


            ParaCheck("ラフテレーンクレーン賃料補正初期値", "", dic設定)
            ParaCheck("トラッククレーン賃料補正初期値", "", dic設定)
            ParaCheck("クローラクレーン賃料補正初期値", "", dic設定)

            ParaCheck("施工パッケージ計算ブロック端数処理", "", dic設定)
            '広島市 20180401新単価適用
            If strHacyusya = "広島市" Then
                ' This reads 歩掛年月 as it arrived, before it is overwritten further down. For 広島市, a
                ' date before 2018/04/01 switches the block rounding to "広島市".
                If IsDate(dic.ValueGet(dic設定, "歩掛年月", "")) AndAlso CType(dic.ValueGet(dic設定, "歩掛年月", ""), Date) < CType("2018/04/01", Date) Then
                    dic.ValueSet(dic設定, "施工パッケージ計算ブロック端数処理", "広島市")
                End If
            End If
            ParaCheck("適用基準単価", "", dic設定)
            ParaCheck("明細コード列初期幅", "", dic設定)
            ParaCheck("その他行等非表示機能使用フラグ", "0", dic設定)
            ParaCheck("明細の参考数量算方法選択使用フラグ", "その他行を非表示にするときのみ案分する", dic設定)
            ParaCheck("発注図書の明細表示機能使用フラグ", "使用しない", dic設定)
            ParaCheck("登録単価一覧機能使用フラグ", "設定しない", dic設定)
            ParaCheck("算定単位を1から1000に変換する機能使用フラグ", "", dic設定)
            ParaCheck("構成比から条件を特定する機能使用フラグ", "0", dic設定)
            ParaCheck("材料の条件コンボリスト追加機能使用フラグ", "アスコン・生コン・砕石のみ使用する", dic設定)
            ParaCheck("明細ユーザー集計区分機能使用フラグ", "表示する", dic設定)
            ' Converts the numeric form: "1" becomes "表示する" and "0" becomes "表示しない".
            If dic設定("明細ユーザー集計区分機能使用フラグ") = "1" Then
                dic設定("明細ユーザー集計区分機能使用フラグ") = "表示する"
            ElseIf dic設定("明細ユーザー集計区分機能使用フラグ") = "0" Then
                dic設定("明細ユーザー集計区分機能使用フラグ") = "表示しない"
            End If
            '2019/10/17 経費率機能
            '20201126経費率対象設定のデフォルト表示しないに
            ParaCheck("経費率対象設定機能使用フラグ", "表示しない", dic設定)
            ParaCheck("管理費区分設定機能使用フラグ", "表示しない", dic設定)
            ParaCheck("フォントサイズ変更機能使用フラグ", "", dic設定)

            ParaCheck("フォントサイズ選択メニューフラグ", "", dic設定)
            ParaCheck("条件リスト改行", "使用しない", dic設定)
            ParaCheck("条件選択表示幅調整機能", "使用する", dic設定)
            ParaCheck("採用する単価の指定機能使用フラグ", "", dic設定)
            ParaCheck("小型車割増等コンボリスト追加機能使用フラグ", "", dic設定)
            ParaCheck("明細ユーザー集計区分", "設定しない" & vbTab & "処分費" & vbTab & "処分費_準備費", dic設定)
            ParaCheck("単価一覧コンボリスト表示機能使用フラグ", "0", dic設定)
            ParaCheck("単価一覧自動表示機能使用フラグ", "使用しない", dic設定)
            ParaCheck("単価一覧に見積単価の表示フラグ", "表示する", dic設定)
            ParaCheck("支給品計算方法関する機能使用フラグ", "神奈川県仕様", dic設定)
            ParaCheck("規格にキーワードを計上する機能使用フラグ", "", dic設定)
            ParaCheck("締固め密度補正自動設定機能使用フラグ", "", dic設定)
            ParaCheck("厚み補正自動設定機能使用フラグ", "", dic設定)
            ParaCheck("瀝青材散布量補正自動設定機能使用フラグ", "", dic設定)
            ParaCheck("瀝青材乳剤補正自動設定機能使用フラグ", "", dic設定)
            ParaCheck("鉄筋工補正自動設定機能使用フラグ", "しない", dic設定)
            ParaCheck("豪雪補正自動設定機能使用フラグ", "しない", dic設定)

            ParaCheck("１日未満補正自動設定機能使用フラグ", "しない", dic設定)
            '20151013 条件ロジックで初期値設定すると　解除チェックを行った時に初期値が設定されるので再入力時に初期値にする処理を削除
            ParaCheck("１日未満補正解除指定機能使用フラグ", "", dic設定)
            ' The initial value is always overwritten here. "有効にする_条件確定" gives "全ての費用" in both 新規
            ' and 変更 modes. Any other flag containing "する" gives it only in 変更 mode. Everything
            ' else gives an empty string, for example "有効にする" in 新規 mode.
            If dic設定("１日未満補正自動設定機能使用フラグ") = "有効にする_条件確定" AndAlso (gstrMode = "新規" Or gstrMode = "変更") Then
                dic設定("１日未満補正初期値") = "全ての費用"
            ElseIf dic設定("１日未満補正自動設定機能使用フラグ").contains("する") = True AndAlso gstrMode = "変更" Then
                dic設定("１日未満補正初期値") = "全ての費用"
            Else
                dic設定("１日未満補正初期値") = ""
            End If

            ParaCheck("単価一覧コンボリスト県コード表示追加機能使用フラグ", "しない", dic設定)
            ParaCheck("選択リストに★を表示機能使用フラグ", "表示する", dic設定)
            ParaCheck("指定の基準コードの時選択リストに★を表示しない機能使用フラグ", "", dic設定)
            ParaCheck("条件選択名変更一覧機能使用フラグ", "", dic設定)
            ParaCheck("治山労務選択機能使用フラグ", "", dic設定)
            ParaCheck("明細種類機能", "", dic設定)
            ParaCheck("明細区分毎_明細種類_初期値", "", dic設定)
            ParaCheck("条件リスト改行", "使用する", dic設定)
            ParaCheck("計算設定_端数処理", "", dic設定)
            ParaCheck("規格に表示する値の優先指定", "", dic設定)
            ParaCheck("条件学習機能使用フラグ", "", dic設定)
            ' When a priority order is present, 規格間の表示文字 is taken from the reversed parameter
            ' dictionary, defaulting to an empty string.
            If dic設定.ContainsKey("パラメータセンタ設定_優先順") Then
                Dim dicPrm As New Dictionary(Of String, Object)
                dic.DicReverse("単価表機能設定", CStr(dic設定("パラメータセンタ設定_優先順")), dicPrm)
                dic.ValueSet(dic設定, "規格間の表示文字", dic.ValueGet(dicPrm, "規格間の表示文字", ""))
            End If
            ' 歩掛年月 comes from gstr歩掛年月 when it is set. Otherwise, or when the value is not a date,
            ' it falls back to 2014/03/31.
            If String.IsNullOrWhiteSpace(gstr歩掛年月) = False Then
                dic.ValueSet(dic設定, "歩掛年月", gstr歩掛年月)
            Else
                dic.ValueSet(dic設定, "歩掛年月", "2014/03/31")
            End If

            If IsDate(dic設定("歩掛年月")) = False Then
                dic.ValueSet(dic設定, "歩掛年月", "2014/03/31")
            End If


            dic.ValueSet(dic設定, "県土木部単価", _Str県土木部単価)
            ' Project type 11 forces 三原市 as the applied standard price.
            If gintProKubu = 11 Then
                dic設定("適用基準単価") = "三原市"
            End If
            If strHacyusya Is Nothing Then strHacyusya = ""
            ' An empty orderer falls back to the applied standard price, so the prefecture checks
            ' below have a name to test.
            If strHacyusya = "" Then strHacyusya = dic設定("適用基準単価")
            ' Wrapping the mode in brackets keeps partial names from matching. For example, mode
            ' "新" gives "[新]", which is not in the list, and an empty mode gives "[]".
            If "[新規][変更][置換][再計算][詳細]".Contains("[" & gstrMode & "]") Then
                ' Nothing in this block applies when either the orderer or the applied standard
                ' price starts with "EH".
                If Not ((strHacyusya.Length > 1 AndAlso strHacyusya.Substring(0, 2) = "EH") Or (dic設定("適用基準単価").length > 1 AndAlso dic設定("適用基準単価").substring(0, 2) = "EH")) Then
                    ' Comparing True against each Contains result makes the chain stop at the
                    ' first true test. The 県土木部単価 tests (長崎, 佐賀, <広島市>, <広島県>) come before the
                    ' orderer-name tests, so they win.
                    Dim f As Boolean = True
                    If f = (dic設定("県土木部単価").contains("長崎")) Then
                        strHacyusya = "長崎県"
                        ' These two flags are stored as Integer 1, not as the string "1".
                        dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1
                        dic設定("条件指定による明細自動置換機能使用フラグ") = 1
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "長崎県"
                        End If
                    ElseIf f = (dic設定("県土木部単価").contains("佐賀")) Then
                        strHacyusya = "佐賀県"
                        dic設定("歩車道境界ブロック等基準単位変更フラグ") = 1
                        dic設定("条件指定による明細自動置換機能使用フラグ") = 1
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "佐賀県"
                        End If
                    ElseIf f = (dic設定("県土木部単価").contains("<広島市>")) Then
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "広島市"
                        End If
                        strHacyusya = "広島市"
                    ElseIf f = (dic設定("県土木部単価").contains("<広島県>")) Then
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "広島県"
                        End If
                        strHacyusya = "広島県"
                    ElseIf f = (CType(strHacyusya, String)?.Contains("神奈川")) Then
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "神奈川県"
                        End If
                        dic設定("その他行等非表示機能使用フラグ") = 1
                    ElseIf f = (CType(strHacyusya, String)?.Contains("横浜")) Then
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "横浜市"
                        End If
                        dic設定("その他行等非表示機能使用フラグ") = 1
                    ElseIf f = (CType(strHacyusya, String)?.Contains("川崎")) Then
                        If String.IsNullOrWhiteSpace(dic設定("適用基準単価")) Then
                            dic設定("適用基準単価") = "川崎市"
                        End If
                        dic設定("施工パッケージ計算ブロック端数処理") = "川崎市"
                        ' When B3K entries are already listed, the surrounding "|" characters are
                        ' trimmed and two more B3K entries are appended. Otherwise the flag
                        ' becomes "1".
                        If dic設定("算定単位を1から1000に変換する機能使用フラグ") IsNot Nothing AndAlso dic設定("算定単位を1から1000に変換する機能使用フラグ").ToString.Contains("単価表[コード]B3K") Then
                            dic設定("算定単位を1から1000に変換する機能使用フラグ") = dic設定("算定単位を1から1000に変換する機能使用フラグ").ToString.Trim("|"c) & "|単価表[コード]B3K00007-320711-00[単位]千m2[開始年月日][終了年月日][備考]運搬（散在塵芥処理）|単価表[コード]B3K00007-320710-00[単位]千m2[開始年月日][終了年月日][備考]散在塵芥収集"
                        Else
                            dic設定("算定単位を1から1000に変換する機能使用フラグ") = "1"
                        End If
                        dic設定("その他行等非表示機能使用フラグ") = 1
                    End If
                End If
            End If
            ' This sets the flag to 1 in every case, overriding the ParaCheck default and the
            ' prefecture branches above.
            dic設定("条件指定による明細自動置換機能使用フラグ") = 1
            ' An explicit update class from _gstr更新区分 takes precedence. Otherwise only the
            ' ParaCheck default applies.
            If String.IsNullOrEmpty(_gstr更新区分) Then
                'ストアドプロシーであらかじめ更新フラグは空白に設定している
                ParaCheck("更新区分", "", dic設定)
            Else
                dic.ValueSet(dic設定, "更新区分", _gstr更新区分)
            End If
            ParaCheck("再作成要", "", dic設定)

            'dic設定からFlag項目を調べる
            Dim dic設定2 As New Dictionary(Of String, Object)
            ' The loop runs over a copy because dic設定 is written inside it, and changing a
            ' Dictionary while enumerating it throws.
            dic.dicCopy(dic設定2, dic設定)
            For Each item In dic設定2
                ' Only non-numeric String values are examined. "TRUE" or "true" becomes "1",
                ' "False" becomes "0", and Integer values are skipped.
                If IsNumeric(item.Value) = False AndAlso IsNothing(TryCast(item.Value, String)) = False Then
                    If LCase(item.Value) = LCase("True") Then
                        dic設定(item.Key) = "1"
                    ElseIf LCase(item.Value) = LCase("False") Then
                        dic設定(item.Key) = "0"
                    End If
                End If
            Next

            '=================================================================================================== 
            If _dic設定ワーク.ContainsKey("ＩＣＴ活用機能使用フラグ") AndAlso CDbl(_dic設定ワーク("ＩＣＴ活用機能使用フラグ")) = 1 Then
                dic設定("ＩＣＴ活用機能使用フラグ") = _dic設定ワーク("ＩＣＴ活用機能使用フラグ")
            End If
            If _dic設定ワーク.ContainsKey("夜間割増引継") Then
                dic設定("夜間割増引継") = _dic設定ワーク("夜間割増引継")
            End If
            ' Reverse direction from the flag loop above: numeric carry-over flags become the
            ' labels "引継しない" and "引継する".
            If Trim(dic設定("夜間割増引継フラグ")) = "0" Then
                dic設定("夜間割増引継フラグ") = "引継しない"
            ElseIf Trim(dic設定("夜間割増引継フラグ")) = "1" Then
                dic設定("夜間割増引継フラグ") = "引継する"
            End If

            'ict
            If gdic設定("ＩＣＴ活用機能使用フラグ").trim = "1" Then
                gdic設定("ＩＣＴ活用機能使用フラグ") = "単価表ごとに指定"
            ElseIf gdic設定("ＩＣＴ活用機能使用フラグ").trim = "0" Then
                gdic設定("ＩＣＴ活用機能使用フラグ") = "使用しない"
            End If
            ' All three tyre values are overwritten from the auto-set flag. "1" gives 引継フラグ "1"
            ' and 引継 "あり"; anything else gives "0" and "なし". The initial value is "なし" either way.
            If dic設定("タイヤ損耗費自動設定機能使用フラグ") = "1" Then
                dic設定("タイヤ損耗費引継フラグ") = "1"
                dic設定("タイヤ損耗費初期値") = "なし"
                dic設定("タイヤ損耗費引継") = "あり"
            Else
                dic設定("タイヤ損耗費引継フラグ") = "0"
                dic設定("タイヤ損耗費初期値") = "なし"
                dic設定("タイヤ損耗費引継") = "なし"
            End If
            If gdic設定("適用基準単価") Is Nothing Then gdic設定("適用基準単価") = ""
            ' This is a substring test against one string, so a partial name such as "岡山" counts
            ' as listed, and so would "" if it were not checked separately. Example: "長崎県" is not
            ' in the list, so the block-unit flag is set to "1".
            If gblnEH公土研 = False AndAlso ("広島県 広島市 岡山市 岡山県 建設物価調査会".Contains(gdic設定("適用基準単価")) = False Or String.IsNullOrWhiteSpace(gdic設定("適用基準単価"))) Then
                gdic設定("歩車道境界ブロック等基準単位変更フラグ") = "1"
            End If
            ' When vm.エリア分類 returns True for this area key, the three display flags are switched
            ' on in the shared settings.
            If vm.エリア分類("明細ユーザー_経費率対象_管理費区分") Then
                gdic設定("明細ユーザー集計区分機能使用フラグ") = "表示する"
                gdic設定("経費率対象設定機能使用フラグ") = "表示する"
                gdic設定("管理費区分設定機能使用フラグ") = "表示する"
            End If
            dicDataCheck(gdic設定)

            ' String values are trimmed into a new dictionary and other values pass through
            ' unchanged. dicCopy then writes them back into dic設定, using the same argument order
            ' as when dic設定2 was filled.
            Dim _dic設定 As New Dictionary(Of String, Object)
            For Each item In dic設定
                If IsNothing(TryCast(item.Value, String)) = False Then
                    _dic設定.Add(item.Key, Trim(item.Value.ToString))
                Else
                    _dic設定.Add(item.Key, item.Value)
                End If
            Next
            dic.dicCopy(dic設定, _dic設定)
            Return True
        Catch ex As Exception
            ' A failure is written to the event log and the file log, and its stack trace is shown
            ' in a message box before False is returned.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.Forms.MessageBox.Show(ex.StackTrace, "Dic設定チェック")
            Return False
        End Try
    End Function

#End Region
End Class
