' Applies one automatic surcharge or correction (割増・補正) to each unit-price table row listed in
' strGyo. For each row it reads the row's M900 parameter text from the global T040 record and uses
' Hosei_Hantei_Sub to check that the correction applies to the row's price category. It then
' checks the matching enable flag in dic設定 and rewrites M900. Next it looks up the row's base
' price through MakeKisoCode, KisoKensaku and the global T010 records, and computes a new
' aggregated price plus a price-formula string. These results go to set自動割増等設定_T040_sub, which
' writes them into the row. The globals in H2_SP_Yobidashi (gdicT040, gdicT010, gdic設定,
' gdicGakusyu, gstrMode, gstr失敗理由) are read and changed along the way, and some real-number
' corrections open a CalculatorWindow dialog.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports H2.Sekisan.Sekisan
Imports IH.Sekisan.Sekisan
Imports SkClasses.WPF.Calculator
Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' str補正キー names the correction, and str補正値 is the chosen value. str補正値 is ByRef and may be
    ''' rewritten, for example forced to "なし" or normalised to "実数入力:value", so the caller sees the
    ''' value actually stored. strGyo is a comma-separated list of zero-based row indexes. dicHosei
    ''' maps correction names to surcharge amounts. Returns True when all rows finish or when
    ''' processing stops early because the correction does not apply, and False on a missing base
    ''' price or any exception.
    ''' </summary>
    Public Function set自動割増等設定_T040(ByVal str補正キー As String, ByVal str補正区分 As String, ByRef str補正値 As String, ByVal strGyo As String, ByRef dicHosei As Dictionary(Of String, Decimal), ByVal strHacyusya As String, ByVal lstJyoken As List(Of H2Classes.Model.JyokenClass), ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki), ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai), ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu), lstKisoTanka As List(Of KisoTanka), ByRef lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal IsEnableItiranSentakuGakysyu As Boolean, ByVal strJyoken() As String, ByVal intMaxRow_Jyoken As Integer, ByRef dicSelectedJoken As Dictionary(Of String, String), ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        'T040項目による割増等自動設定
        Dim str端数処理 As String = String.Empty
        '端数処理桁数はデフォルトは小数点第0位まで表示(切り捨て）
        Dim int設定桁数_shusetsu As Integer = 0
        Dim gCalc As H2_SP_Keisan
        Dim int現在行 As Integer
        ' Formula text for the row's new price. It starts from the row's M014 and grows with " +
        ' amount" or " * rate" pieces as corrections are applied.
        Dim str夜間割増後の単価計算式 As String
        ' True when the orderer condition matches the 広島市 text. For such orderers, night and
        ' small-vehicle surcharges stay allowed on direct or quoted prices.
        Dim bln発注者判定 As Boolean = False
        Dim str_old_疑似 As String
        ' When greater than zero, the final formula is wrapped as significant digits (有効桁) instead
        ' of as plain digit rounding.
        Dim int有効数字 As Integer = 0
        ' Set when a rounding rule for rent-corrected prices is found. It then stops the loss-rate
        ' section from replacing that rule with the general calculated-price rule.
        Dim bln_new_nenkan_progress As Boolean = False

        Set自動割増等設定_T040 = False
        Try
            ' Drops everything from the first "(実数入力" onward, so "あり(実数入力…)" becomes "あり" before
            ' any comparison.
            If str補正値.Length > 0 AndAlso Split(str補正値, "(実数入力").Count > 1 Then
                str補正値 = Split(str補正値, "(実数入力")(0)
            End If

            ' One calculator instance serves both rounding-rule lookups later in the method.
            gCalc = New H2_SP_Keisan()

            Dim skSD As New SkClasses.Common.SkStringMath.SkStringData
            Dim skD As New SkClasses.Common.Dictionary
            ' Entries that are not numeric are ignored by the row loop below.
            Dim arrGyo() As String = Split(strGyo, ",")

            ' Checks whether the orderer text is contained in "広島市", so a shorter piece of that
            ' name also matches. The blank guard is needed because Contains with an empty string
            ' is always True.
            If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstr条件_発注者) AndAlso "広島市".Contains(H2_SP_Yobidashi.gstr条件_発注者) Then
                bln発注者判定 = True
            Else
                bln発注者判定 = False
            End If

            For Each str行 As String In arrGyo

                If IsNumeric(str行) Then
                    str夜間割増後の単価計算式 = String.Empty
                    ' The row index is zero-based for lstTankahyoMeisai, while T040 keys are
                    ' one-based: row 0 reads "T040_1".
                    int現在行 = CInt(str行)
                    '表示中の単価表のM900をメモリ上に保持(手入力単価か否かを判定するため)
                    Dim strSaveM900 As String = skSD.PrmGet(H2_SP_Yobidashi.gdicT040("T040_" + (int現在行 + 1).ToString.Trim), "M900", vbTab)

                    ' spTanka records how the row's price was set. It decides between the
                    ' computed-price path and the direct or quoted-price path below.
                    Dim str単価式の単価 As String = skSD.PrmGet(strSaveM900, "spTanka")
                    If Not String.IsNullOrWhiteSpace(str単価式の単価) And "見積単価　直接単価入力".Contains(str単価式の単価) Then
                        ' On hand-entered prices an "あり…" correction is turned back to "なし" with a
                        ' message, except for the long-term rent correction. Night and
                        ' small-vehicle surcharges are also kept when the 広島市 orderer check
                        ' passed.
                        If str補正値.Length > 1 AndAlso str補正値.Substring(0, 2) = "あり" AndAlso str補正キー <> "賃料長期補正" Then
                            If Not bln発注者判定 OrElse (str補正キー <> "夜間割増" AndAlso str補正キー <> "小型車割増") Then
                                MessageBox.Show("直接単価入力、又は見積もり単価には夜間などの補正を掛けられないため、補正を無しに変更しました。")
                                str補正値 = "なし"
                            End If
                        End If

                        ' The fresh-concrete pour-night surcharge is reset to "夜間割増なし". Condition
                        ' rows titled 生ｺﾝ夜間割増 are reset as well, and both sides are converted to
                        ' full width so half-width and full-width katakana titles match.
                        If str補正キー = "生ｺﾝ打設量夜間割増" AndAlso str補正値.Length > 1 AndAlso Not str補正値.Contains("夜間割増なし") Then
                            MessageBox.Show("直接単価入力、又は見積もり単価には" + str補正キー + "などの補正を掛けられないため、補正を無しに変更しました。")
                            str補正値 = "夜間割増なし"
                            '選択条件を消す
                            For Each jm In lstJyokenMeisai

                                If StrConv(jm.タイトル, VbStrConv.Wide) = StrConv("生ｺﾝ夜間割増", VbStrConv.Wide) Then

                                    jm.選択条件 = "なし"

                                End If

                            Next
                        End If
                    End If

                    ' Builds a one-pair "key=value" text, so each PrmGet below returns the value
                    ' only when the key equals that correction's name and returns nothing
                    ' otherwise.
                    Dim strHosei As String = str補正キー + "=" + str補正値
                    Dim str夜間割増 As String = skSD.PrmGet(strHosei, "夜間割増")
                    Dim str小型車割増 As String = skSD.PrmGet(strHosei, "小型車割増")
                    Dim str冬季割増 As String = skSD.PrmGet(strHosei, "冬季割増")
                    Dim str山岳割増 As String = skSD.PrmGet(strHosei, "山岳割増")
                    Dim strTireSonmouhi As String = skSD.PrmGet(strHosei, "タイヤ損耗費")
                    skSD.PrmGet(strHosei, "生ｺﾝ打設量夜間割増")
                    skSD.PrmGet(strHosei, "生ｺﾝ小型車割増額")
                    skSD.PrmGet(strHosei, "生ｺﾝその他割増額")
                    Dim strTagetHosei_old As String = ""
                    Dim strNewM900 As String = ""
                    Dim strTagetHosei_M900を保存するキー As String = ""
                    ' The package-detail aggregation setting is handled on its own. It finds the
                    ' T040 record whose M900 spKubun equals this row's, writes the setting into
                    ' A040 and into M900, then leaves the whole function, so any later rows in
                    ' strGyo are not visited.
                    If str補正キー.Contains("施工パッケージ明細集計") Then
                        For Each kvp In H2_SP_Yobidashi.gdicT040
                            strNewM900 = kvp.Value
                            strTagetHosei_M900を保存するキー = kvp.Key
                            If skSD.PrmGet(skSD.PrmGet(strNewM900, "M900", vbTab), "spKubun") = skSD.PrmGet(strSaveM900, "spKubun") Then
                                ' "しない" is stored as an empty value rather than as text.
                                If skSD.PrmGet(strHosei, "施工パッケージ明細集計") = ("しない") Then
                                    strHosei = skSD.PrmSet(strHosei, "施工パッケージ明細集計=")
                                End If
                                strNewM900 = skSD.PrmSet(strNewM900, "A040=" + skSD.PrmGet(strHosei, "施工パッケージ明細集計"), vbTab)
                                strSaveM900 = skSD.PrmSet(strSaveM900, strHosei)
                                strNewM900 = skSD.PrmSet(strNewM900, "M900=" + strSaveM900, vbTab)
                                Exit For
                            End If
                        Next
                        ' Writes the rebuilt T040 record and the row's M900 back in one step
                        ' before the early return.
                        H2_SP_Yobidashi.gdicT040(strTagetHosei_M900を保存するキー) = strNewM900
                        lstTankahyoMeisai(int現在行).M900 = strSaveM900
                        Set自動割増等設定_T040 = True
                        Exit Function
                    End If
                    Dim strDicNo As String = ""
                    Dim strKijyunCode As String = skSD.PrmGet(strSaveM900, "SPKijyun_Code")
                    Dim str単価区分 As String = skSD.PrmGet(strSaveM900, "SPKubun")
                    Dim strHoseiGroupCode As String = ""
                    Dim strTagetHosei As String = ""
                    Dim strHoseiHopeK As String = ""

                    ' Passes the space-separated list of correction groups to check. It gets back
                    ' strTagetHosei, the comma-separated correction names that apply to this price
                    ' category, and strHoseiGroupCode, a prefix used with the names to key
                    ' dicHosei. It also gets strTagetHosei_old, which the enable checks below
                    ' test.
                    Call Hosei_Hantei_Sub("割増　タイヤ損耗費　賃料補正　賃料長期補正" + " 損率補正　施工量補正　鉄筋工補正", strTagetHosei, strHoseiHopeK, str単価区分, strKijyunCode, dic設定, strHoseiGroupCode, strTagetHosei_old)
                    ' If the requested correction does not apply to this row's category, the
                    ' function returns True at once and the remaining rows are left untouched.
                    If Not strTagetHosei.Contains(str補正キー) Then
                        Set自動割増等設定_T040 = True
                        Exit Function
                    End If
                    ' The pour-night surcharge is written only when the fresh-concrete flag
                    ' contains 生コン割増挿入. Both sides are compared in full width so the half-width
                    ' "ｺﾝ" spelling also matches. Otherwise this row is skipped.
                    If str補正キー.Contains("打設量夜間割増") Then
                        If Split(strHosei, "=").Count > 1 AndAlso StrConv(CStr(dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ")), VbStrConv.Wide).Contains(StrConv("生コン割増挿入", VbStrConv.Wide)) Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ打設量夜間割増=" + Split(strHosei, "=")(1))
                        Else
                            Continue For
                        End If
                    End If
                    '補正は夜間割増か
                    If ((Not strTagetHosei_old.Contains("打設量夜間割増")) AndAlso strTagetHosei_old.Contains("夜間割増")) And strHosei.Contains("夜間割増") Then
                        ' Enabled means the flag is neither "0" nor a text containing "しない". The
                        ' dictionary holds Object values, so Trim and Contains are resolved
                        ' late-bound.
                        If dic設定("夜間割増自動設定機能使用フラグ").trim <> "0" And dic設定("夜間割増自動設定機能使用フラグ").contains("しない") = False Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "夜間割増=" + str夜間割増)
                        Else
                            Continue For
                        End If
                    End If
                    '補正は小型車割増か
                    If (strTagetHosei_old.Contains("小型車割増")) And strHosei.Contains("小型車割増") Then
                        ' Same enable rule as the night surcharge: any flag other than "0" or a
                        ' "しない" text writes the small-vehicle value.
                        If dic設定("小型車割増自動設定機能使用フラグ").trim <> "0" And dic設定("小型車割増自動設定機能使用フラグ").contains("しない") = False Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "小型車割増=" + str小型車割増)
                        Else
                            Continue For
                        End If
                    End If
                    '補正は冬季割増か
                    If (strTagetHosei_old.Contains("冬季割増")) And strHosei.Contains("冬季割増") Then
                        ' Same enable rule for the winter surcharge.
                        If dic設定("冬季割増自動設定機能使用フラグ").trim <> "0" And dic設定("冬季割増自動設定機能使用フラグ").contains("しない") = False Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "冬季割増=" + str冬季割増)
                        Else
                            Continue For
                        End If
                    End If
                    '補正は山岳割増か
                    If (strTagetHosei_old.Contains("山岳割増")) And strHosei.Contains("山岳割増") Then
                        ' Same enable rule for the mountain surcharge.
                        If dic設定("山岳割増自動設定機能使用フラグ").trim <> "0" And dic設定("山岳割増自動設定機能使用フラグ").contains("しない") = False Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "山岳割増=" + str山岳割増)
                        Else
                            Continue For
                        End If
                    End If
                    'TireSonmouhi
                    If (strTagetHosei_old.Contains("タイヤ損耗費")) And strHosei.Contains("タイヤ損耗費") Then
                        ' Unlike the other corrections, a disabled tire-wear flag does not skip
                        ' the row. It stores "なし" and continues.
                        If dic設定("タイヤ損耗費自動設定機能使用フラグ") = 1 Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "タイヤ損耗費=" + strTireSonmouhi)
                        Else
                            strSaveM900 = skSD.PrmSet(strSaveM900, "タイヤ損耗費=なし")
                        End If
                    End If

                    '補正は賃料補正か
                    If (strTagetHosei_old.Contains("賃料補正")) And strHosei.Contains("賃料補正") Then
                        ' Rent correction is enabled by "1" or any text containing "する". The
                        ' stored value has the form "<group>_<value>", for example "賃料補正_標準".
                        If dic設定("賃料補正自動設定機能使用フラグ") = ("1") Or dic設定("賃料補正自動設定機能使用フラグ").contains("する") = True Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "賃料補正=" + strTagetHosei + "_" + str補正値)
                        Else
                            Continue For
                        End If
                    End If
                    If (strTagetHosei_old.Contains("賃料長期補正")) And strHosei.Contains("賃料長期補正") Then
                        ' The long-term rent correction is enabled only by a flag containing "する".
                        If dic設定("賃料長期補正自動設定機能使用フラグ").contains("する") = True Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "賃料長期補正=" + strTagetHosei + "_" + str補正値)
                        Else
                            Continue For
                        End If
                    End If
                    '補正は損率補正か
                    If (strTagetHosei_old.Contains("損率補正")) And strHosei.Contains("損率補正") Then
                        ' In 再計算 mode the stored loss-rate value is read back to rebuild the
                        ' global rate list instead of being overwritten. In other modes the new
                        ' choice is stored.
                        If dic設定("損率補正自動設定機能使用フラグ").contains("しない") = False Then
                            Dim sonritsu_hosei As String = skSD.PrmGet(strSaveM900, "損率補正")
                            ' For a Hiroshima-prefecture price standard on a culvert-drain table,
                            ' a stored loss rate with no multiplier gets "損率乗算補正=0". This keeps
                            ' the multiplier prompt from opening during recalculation.
                            If H2_SP_Yobidashi.gstrMode = "再計算" AndAlso Not String.IsNullOrEmpty(sonritsu_hosei) AndAlso H2_SP_Yobidashi.gdic設定("適用基準単価").contains("広島県") AndAlso String.IsNullOrEmpty(skSD.PrmGet(strSaveM900, "損率乗算補正")) AndAlso 暗渠排水管_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then
                                strSaveM900 = skSD.PrmSet(strSaveM900, "損率乗算補正=0")
                            End If
                            If H2_SP_Yobidashi.gstrMode = "再計算" AndAlso sonritsu_hosei.Contains("率指定") Then
                                sonritsu_hosei = skSD.skReplace(sonritsu_hosei, "率指定", "").Trim
                                sonritsu_hosei = skSD.skReplace(sonritsu_hosei, "@", "=")
                                sonritsu_hosei = skSD.skReplace(sonritsu_hosei, ":", ";")
                                sonritsu_hosei = Split(sonritsu_hosei, "損率補正_")(0)
                                H2_SP_Yobidashi.gdic設定("損率") = sonritsu_hosei

                            ElseIf H2_SP_Yobidashi.gstrMode = "再計算" Then
                                ' Splits a stored value such as "損率補正_標準:1.1(110%)" into the group
                                ' name "損率補正" and the item text. The item becomes the list
                                ' "標準=1.1" once the trailing "(110%)" is cut. The item text is
                                ' also restored to str補正値, so the later label match sees the same
                                ' "標準:1.1(110%)".
                                strTagetHosei = Split(sonritsu_hosei, "補正_")(0) & "補正"
                                If Split(sonritsu_hosei, "補正_").Count > 1 Then
                                    H2_SP_Yobidashi.gdic設定("損率") = skSD.skReplace(Split(sonritsu_hosei, "補正_")(1), ":", "=")
                                    If Split(H2_SP_Yobidashi.gdic設定("損率").ToString, "=").Count > 1 AndAlso Split(H2_SP_Yobidashi.gdic設定("損率").ToString, "=")(1).LastIndexOf("(") > -1 Then
                                        H2_SP_Yobidashi.gdic設定("損率") = H2_SP_Yobidashi.gdic設定("損率").ToString.Substring(0, H2_SP_Yobidashi.gdic設定("損率").ToString.LastIndexOf("("))
                                    End If
                                    str補正値 = Split(sonritsu_hosei, "補正_")(1)
                                End If
                            Else
                                ' When the choice has changed, an existing multiplier is cleared
                                ' under the Hiroshima-prefecture standard, so it is asked for or
                                ' read again for the new rate.
                                If strTagetHosei + "_" + str補正値 <> sonritsu_hosei AndAlso H2_SP_Yobidashi.gdic設定("適用基準単価").contains("広島県") AndAlso strSaveM900.Contains("損率乗算補正=") Then
                                    strSaveM900 = skSD.PrmSet(strSaveM900, "損率乗算補正=")
                                End If
                                strSaveM900 = skSD.PrmSet(strSaveM900, "損率補正=" + strTagetHosei + "_" + str補正値)
                            End If
                        Else
                            Continue For
                        End If
                    End If

                    '補正は施工量補正か
                    If (strTagetHosei_old.Contains("施工量補正")) And strHosei.Contains("施工量補正") Then
                        ' Enabled when the flag is not blank and not exactly "有効にしない". The rebar
                        ' check below uses the same rule.
                        If Not String.IsNullOrWhiteSpace(dic設定("施工量補正自動設定機能使用フラグ")) AndAlso dic設定("施工量補正自動設定機能使用フラグ") <> ("有効にしない") Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "施工量補正=" + strTagetHosei + "_" + str補正値)
                        Else
                            Continue For
                        End If
                    End If
                    '補正は鉄筋工補正か
                    If (strTagetHosei_old.Contains("鉄筋工補正")) And strHosei.Contains("鉄筋工補正") Then
                        If Not String.IsNullOrWhiteSpace(dic設定("鉄筋工補正自動設定機能使用フラグ")) AndAlso dic設定("鉄筋工補正自動設定機能使用フラグ") <> ("有効にしない") Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "鉄筋工補正=" + strTagetHosei + "_" + str補正値)
                        Else
                            Continue For
                        End If
                    End If
                    ' Both fresh-concrete amount items depend on the 生ｺﾝ割増 group and on one shared
                    ' flag. The raw value, for example "label:amount", is stored.
                    If (strTagetHosei_old.Contains("生ｺﾝ割増")) And strHosei.Contains("生ｺﾝ小型車割増額") Then
                        If Not String.IsNullOrWhiteSpace(dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ")) AndAlso dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ") <> "有効にしない" Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ小型車割増額=" + str補正値)
                        Else
                            Continue For
                        End If
                    End If
                    If (strTagetHosei_old.Contains("生ｺﾝ割増")) And strHosei.Contains("生ｺﾝその他割増額") Then
                        If Not String.IsNullOrWhiteSpace(dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ")) AndAlso dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ") <> "有効にしない" Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝその他割増額=" + str補正値)
                        Else
                            Continue For
                        End If
                    End If

                    'コードを基に基礎単価を取得
                    Dim strH2GroupCode As String = MakeKisoCode(H2_SP_Yobidashi.gdicT040("T040_" + (int現在行 + 1).ToString.Trim))
                    Dim strKensakuNo As String = ""
                    Dim query1 = KisoKensaku(strH2GroupCode, lstKisoTanka, strKensakuNo, dic設定)
                    If query1.Count > 0 Then strDicNo = query1.First.dicNo
                    If strDicNo = "" OrElse H2_SP_Yobidashi.gdicT010.ContainsKey(strDicNo) = False Then
                        MessageBox.Show("基礎単価のstrDicNoが見つかりません⇒" + strDicNo)
                        Return False
                    End If
                    ' The current unit price text (A012) from the base-price record is passed
                    ' unchanged to the sub.
                    Dim str現単価 As String = skSD.PrmGet(H2_SP_Yobidashi.gdicT010(strDicNo), "A012", vbTab)
                    Dim str集計単価 As Decimal = 0
                    Dim str現在の価格 As Decimal = 0

                    ' Computed-price path. A 計算単価 row with a numeric M014 uses M014 as both
                    ' current and aggregated price. Other rows take C014 as the current price and
                    ' C011 as the aggregated price from the base-price record.
                    If String.IsNullOrWhiteSpace(str単価式の単価) OrElse Not "見積単価　直接単価入力".Contains(str単価式の単価) Then
                        If str単価式の単価 = "計算単価" AndAlso IsNumeric(lstTankahyoMeisai(int現在行).M014) Then
                            str現在の価格 = CDec(lstTankahyoMeisai(int現在行).M014)
                            str集計単価 = CDec(lstTankahyoMeisai(int現在行).M014)
                        Else
                            str現在の価格 = CDec(skSD.PrmGet(H2_SP_Yobidashi.gdicT010(strDicNo), "C014", vbTab))
                            str集計単価 = CDec(skSD.PrmGet(H2_SP_Yobidashi.gdicT010(strDicNo), "C011", vbTab))
                        End If
                        str夜間割増後の単価計算式 = lstTankahyoMeisai(int現在行).M014
                        ' When C011 and C014 differ and the category does not start with "S", the
                        ' current price is rebuilt from the aggregate and the percentage 率掛額率. For
                        ' example, 1200 with 120 gives 1200 / 120 * 100 = 1000. A missing or
                        ' non-numeric rate counts as 100 and copies the aggregate, and a rate of 0
                        ' leaves C014 in place.
                        If Not str集計単価 = str現在の価格 AndAlso Not str単価区分.StartsWith("S") Then
                            '単価が乖離している場合、率掛額率があるならば、率掛額率による単価の換算をおこなう。
                            Dim 率掛額率 As String = skSD.PrmGet(skSD.PrmGet(H2_SP_Yobidashi.gdicT010(strDicNo), "M900", vbTab), "率掛額率")
                            Dim int率掛額率額 As Decimal
                            If IsNumeric(率掛額率) Then
                                int率掛額率額 = CDec(率掛額率)
                            Else
                                int率掛額率額 = 100
                            End If
                            If Not int率掛額率額 = 0 Then
                                If int率掛額率額 = 100 Then
                                    '100%ならそのまま
                                    str現在の価格 = str集計単価
                                Else
                                    str現在の価格 = str集計単価 / int率掛額率額 * 100
                                End If
                            End If
                        End If
                    Else
                        ' Hand-entered path: the row's own 単価 and C014 are used. The formula is
                        ' M014 when it is numeric, or else the M900 直接単価入力 figure when M014 is
                        ' blank.
                        str集計単価 = lstTankahyoMeisai(int現在行).単価
                        str現在の価格 = lstTankahyoMeisai(int現在行).C014

                        If IsNumeric((lstTankahyoMeisai(int現在行).M014)) Then
                            str夜間割増後の単価計算式 = lstTankahyoMeisai(int現在行).M014
                        Else
                            Dim str直接単価 = skSD.PrmGet(strSaveM900, "直接単価入力")
                            If IsNumeric(str直接単価) AndAlso String.IsNullOrWhiteSpace(lstTankahyoMeisai(int現在行).M014) Then
                                str夜間割増後の単価計算式 = str直接単価
                            Else
                                str夜間割増後の単価計算式 = lstTankahyoMeisai(int現在行).M014
                            End If
                        End If
                    End If

                    ' Starts from the row's spec text (M011). The loss-rate section may replace it
                    ' with the chosen rate.
                    Dim str補正規格 As String = lstTankahyoMeisai(int現在行).M011
                    ' Running total of surcharge amounts added across all matching correction
                    ' names for this row.
                    Dim dbl比較単価 As Decimal = 0

                    Dim arrHosei() As String = Split(strTagetHosei, ",")

                    For intSel As Integer = 0 To arrHosei.Length - 1
                        Dim str生ｺﾝ夜間割増 As String = arrHosei(intSel)

                        ' Rent, long-term rent, loss rate, pour-night, the presence item and the
                        ' amount items are skipped here because dedicated sections handle them.
                        ' Only names that contain the requested key go on.
                        If Not (String.IsNullOrEmpty(str生ｺﾝ夜間割増) Or str生ｺﾝ夜間割増 = "賃料補正" Or str生ｺﾝ夜間割増 = "賃料長期補正" Or str生ｺﾝ夜間割増 = "損率補正" Or
                            str生ｺﾝ夜間割増 = "生ｺﾝ打設量夜間割増" Or str生ｺﾝ夜間割増 = "生ｺﾝｸﾘｰﾄ割増の有無" Or str生ｺﾝ夜間割増.Contains("割増額")) AndAlso str生ｺﾝ夜間割増.Contains(str補正キー) Then
                            ' Removes the material prefixes so the name matches the M900 key. For
                            ' example, "生ｺﾝ夜間割増" becomes "夜間割増".
                            Dim str全角選択条件 As String = str生ｺﾝ夜間割増
                            str全角選択条件 = skSD.skReplace(str全角選択条件, "ｱｽﾌｧﾙﾄ", "")
                            str全角選択条件 = skSD.skReplace(str全角選択条件, "生ｺﾝ", "")
                            str全角選択条件 = skSD.skReplace(str全角選択条件, "砕石", "")
                            ' The surcharge is added when its M900 value contains あり or 有. The row
                            ' must also be computed-price, or already carry a formula, or be a
                            ' hand-entered price under the 広島市 orderer check.
                            If (skSD.PrmGet(strSaveM900, str全角選択条件).Contains("あり") OrElse skSD.PrmGet(strSaveM900, str全角選択条件).Contains("有")) AndAlso
                                (String.IsNullOrWhiteSpace(str単価式の単価) OrElse Not "見積単価　直接単価入力".Contains(str単価式の単価) OrElse Not String.IsNullOrWhiteSpace(str夜間割増後の単価計算式) OrElse ("見積単価　直接単価入力".Contains(str単価式の単価) AndAlso bln発注者判定)) Then

                                ' For these two masters the M900 value carries a code after "_".
                                ' When that code finds exactly one base price, its 比較単価 is stored
                                ' in dicHosei under the full correction name.
                                If dic設定("適用基準単価") = "川崎市" OrElse dic設定("発注者マスター名") = "尾道市" Then
                                    If Split(skSD.PrmGet(strSaveM900, str全角選択条件), "_").Count > 1 Then
                                        If Not String.IsNullOrWhiteSpace(Split(skSD.PrmGet(strSaveM900, str全角選択条件), "_")(1)) Then
                                            Dim str_new_hosei As String = Split(skSD.PrmGet(strSaveM900, str全角選択条件), "_")(1)
                                            If str生ｺﾝ夜間割増.Contains(str全角選択条件) Then
                                                If KisoKensaku(str_new_hosei, lstKisoTanka, strKensakuNo, dic設定).Count = 1 Then
                                                    dicHosei(str生ｺﾝ夜間割増) = KisoKensaku(str_new_hosei, lstKisoTanka, strKensakuNo, dic設定).First.比較単価
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Amounts add up across names, and the aggregate is always the
                                ' current price plus the running total. For example, 10000 with a
                                ' night amount of 2000 and a small-vehicle amount of 500 gives
                                ' 12500.
                                dbl比較単価 += dicHosei(strHoseiGroupCode + str全角選択条件)
                                str集計単価 = str現在の価格 + dbl比較単価

                                ' A zero amount is treated as unregistered unless the concrete
                                ' flag is 生ｺﾝ割増挿入. The user is told to type the price, and the
                                ' condition is set to "なし" in M900 and in the matching condition
                                ' rows.
                                If dicHosei(strHoseiGroupCode + str全角選択条件) = 0 And dic設定("生ｺﾝｸﾘｰﾄ割増自動設定機能使用フラグ").trim <> "生ｺﾝ割増挿入" Then
                                    MessageBox.Show(strHoseiGroupCode + str全角選択条件 + "の単価が未登録です。" + vbCrLf +
                                        " お手数ですが単価列をダブルクリックして、割増額を加算した額を直接入力してください。")

                                    '条件が未登録の場合は選択条件をなしに設定
                                    strSaveM900 = skSD.PrmSet(strSaveM900, str全角選択条件 + "=なし")
                                    For Each jm In lstJyokenMeisai
                                        If StrConv(LCase(jm.タイトル), VbStrConv.Wide).Trim = StrConv(LCase(strHoseiGroupCode + str全角選択条件), VbStrConv.Wide).Trim Then
                                            jm.選択条件 = "なし"
                                        End If
                                    Next
                                Else
                                    '金額が０で加算式が割増項目の行はスルー
                                    If Not (str現在の価格 = 0 AndAlso str全角選択条件.Contains("割増")) Then
                                        str夜間割増後の単価計算式 += " + " + dicHosei(strHoseiGroupCode + str全角選択条件).ToString
                                    End If
                                End If

                            Else
                                ' When the surcharge is not applied, condition rows whose title
                                ' contains the key and equals the group code plus name are reset
                                ' to "なし".
                                For Each jm In lstJyokenMeisai
                                    If StrConv(LCase(jm.タイトル), VbStrConv.Wide).Contains(StrConv(str補正キー, VbStrConv.Wide)) Then
                                        If StrConv(LCase(jm.タイトル), VbStrConv.Wide).Trim = StrConv(LCase(strHoseiGroupCode + str全角選択条件), VbStrConv.Wide).Trim Then
                                            jm.選択条件 = "なし"
                                        End If
                                    End If
                                Next
                            End If

                            ' Rent correction: "標準" keeps the price. "標準以外:1.3(30%)" multiplies by
                            ' 1.3, for example 10000 becomes 13000, and appends " * 1.3" only
                            ' once.
                            If skSD.PrmGet(strSaveM900, "賃料補正").Contains("賃料補正") Then
                                '賃料補正の時集計単価を求める
                                Select Case str補正値
                                    Case "標準:1", "標準"
                                        str集計単価 = str現在の価格
                                    Case "標準以外:1.3(30%)"
                                        str集計単価 = str現在の価格 * 1.3
                                        If Not str夜間割増後の単価計算式.Contains(" * 1.3") Then
                                            str夜間割増後の単価計算式 += " * 1.3"
                                        End If
                                End Select
                                ' A real-number rent value is read from "実数入力:x", with 1 as the
                                ' default. key_jissuu is the correction name without "賃料補正" and
                                ' keys the per-item learning flag.
                                If str補正値.Contains("実数入力") Then
                                    Dim key_jissuu = skSD.skReplace(str生ｺﾝ夜間割増, "賃料補正", "")
                                    Dim value_jissuu = "説明=" + key_jissuu + "賃料の補正を割合で入力します。例" + ChrW(&H3000) + "50%増しの時⇒1.5;最小値=0;最大値=3;最小値条件=>;最大値条件=≦;最小値条件メッセージ=最小値[0]より小さい値です。;最大値条件メッセージ=最大値[3]より大きい値です。;フォームタイトル=賃料補正率の入力;単位=倍"

                                    Dim value_str = skSD.skReplace(str補正値, "実数入力", "")
                                    value_str = skSD.skReplace(value_str, ":", "")
                                    Dim value_dec As Decimal = 1
                                    If IsNumeric(value_str) Then
                                        value_dec = CDec(value_str)
                                    End If
                                    Dim cal As CalculatorWindow = Nothing
                                    ' The dialog opens only when automatic posting is off,
                                    ' automatic mode is off or no value is given, and this item's
                                    ' learning flag is set. The flag is then stored as "False" so
                                    ' later rows are not asked again.
                                    If H2_SP_Yobidashi.gintautotan_自動計上 = 0 Then
                                        If H2_SP_Yobidashi.gintautotan = 0 OrElse (value_str IsNot Nothing AndAlso value_str.Trim = "") Then
                                            If H2_SP_Yobidashi.gdicGakusyu.ContainsKey(key_jissuu + "賃料補正_実数入力") AndAlso H2_SP_Yobidashi.gdicGakusyu(key_jissuu + "賃料補正_実数入力") Then
                                                If Not H2_SP_Yobidashi.gdicGakusyu.ContainsKey(key_jissuu + "賃料補正_実数入力") Then
                                                    H2_SP_Yobidashi.gdicGakusyu.Add(key_jissuu + "賃料補正_実数入力", "False")
                                                Else
                                                    H2_SP_Yobidashi.gdicGakusyu(key_jissuu + "賃料補正_実数入力") = "False"

                                                End If
                                                Dim jissuu_pm As String = value_dec.ToString
                                                cal = New CalculatorWindow(jissuu_pm, value_jissuu)
                                                cal.ShowDialog()
                                                ' A confirmed dialog supplies LastValue, and a
                                                ' cancelled one keeps the previous number.
                                                If cal.DialogResult Then
                                                    value_str = cal.LastValue
                                                Else
                                                    value_str = value_dec.ToString
                                                End If
                                            End If
                                        End If
                                    End If
                                    If cal IsNot Nothing Then
                                        cal.Dispose()
                                    End If
                                    cal = Nothing

                                    ' The aggregate becomes the current price times the factor,
                                    ' and the formula is replaced by " * factor" rather than
                                    ' appended. For example, 10000 with 1.5 gives 15000.
                                    If IsNumeric(value_str) Then

                                        str集計単価 = str現在の価格 * CDec(value_str)
                                        str夜間割増後の単価計算式 = " * " + value_str
                                    End If
                                    ' Normalises the value so the stored text and the condition
                                    ' rows show "実数入力:<factor>".
                                    str補正値 = "実数入力:" + value_str
                                End If

                                strSaveM900 = skSD.PrmSet(strSaveM900, "賃料補正=" + strTagetHosei + "_" + str補正値)
                                If gCalc Is Nothing Then
                                    gCalc = New H2_SP_Keisan()
                                End If

                                str端数処理 = ""
                                ' Uses the rent-specific rounding rule when one is configured. The
                                ' flag it sets stops the loss-rate section from switching to the
                                ' general rule.
                                If gCalc.GetYukoHasuSyori(dic設定, "賃料補正単価端数処理", str端数処理, int設定桁数_shusetsu, int有効数字) Then
                                    bln_new_nenkan_progress = True
                                Else
                                    str端数処理 = ""
                                End If

                            End If
                        End If

                    Next

                    ' Long-term rent: a purely numeric formula is tagged "固定" so the final step
                    ' does not prefix it with 明細単価. The tag is replaced by a space there.
                    If skSD.PrmGet(strSaveM900, "賃料長期補正").Contains("賃料長期補正") Then

                        If IsNumeric(str夜間割増後の単価計算式) Then
                            str夜間割増後の単価計算式 += "固定"
                        End If

                        'コードごと割引なし記述がある場合
                        str_old_疑似 = CStr(skD.ValueGet(dic設定, "賃料長期割引なしコード", ""))

                        ' Codes are compared after dropping their first three characters.
                        Dim Hope_cod = コード_先頭3バイト削除(strH2GroupCode)
                        If String.IsNullOrWhiteSpace(str_old_疑似) Then
                            Select Case str補正値
                                Case "あり"

                                    ' An empty list starts with one entry, and only for the values
                                    ' "あり" and "なし".
                                    str_old_疑似 = "あり" + strH2GroupCode
                                Case "なし"

                                    str_old_疑似 = "なし" + strH2GroupCode
                            End Select
                        ElseIf str_old_疑似.Contains(Hope_cod) Then
                            'csvに同じコードの記述があるか
                            Dim arr = Split(str_old_疑似, "[,]")
                            Dim lst_old = New List(Of String)
                            lst_old.Clear()
                            For Each itm In arr
                                '文字数が足りていればコード判定
                                If Not String.IsNullOrWhiteSpace(itm) AndAlso itm.Length >= 3 Then
                                    ' Each entry's code starts after its two-character あり/なし
                                    ' prefix.
                                    If コード_先頭3バイト削除(itm.Substring(2)) = Hope_cod Then
                                        Select Case str補正値
                                            Case "あり"
                                                lst_old.Add("あり" + strH2GroupCode)
                                            Case "なし"
                                                lst_old.Add("なし" + strH2GroupCode)
                                            Case Else
                                                Continue For
                                        End Select
                                    Else
                                        lst_old.Add(itm)
                                    End If
                                End If
                            Next
                            If lst_old.Count > 0 Then
                                str_old_疑似 = String.Join("[,]", lst_old)
                            Else
                                str_old_疑似 = ""
                            End If
                        Else
                            ' An unlisted code is appended as a new entry.
                            Select Case str補正値
                                Case "あり"
                                    str_old_疑似 = str_old_疑似 + "[,]" + "あり" + strH2GroupCode
                                Case "なし"
                                    str_old_疑似 = str_old_疑似 + "[,]" + "なし" + strH2GroupCode
                            End Select
                        End If

                        ' Stores the updated list back into the settings, so later calls for other
                        ' rows see it.
                        skD.ValueSet(dic設定, "賃料長期割引なしコード", str_old_疑似)

                        strSaveM900 = skSD.PrmSet(strSaveM900, "賃料長期補正=" + strTagetHosei + "_" + str補正値)
                    End If

                    '補正は損率補正か
                    If skSD.PrmGet(strSaveM900, "損率補正").Contains("損率補正") Then
                        If Not (dic設定.ContainsKey("損率")) Then
                            MessageBox.Show("損率が未登録です")
                        End If
                        ' The rate list has the form "name=rate;name=rate", built by the
                        ' recalculation branch or by other settings code.
                        Dim str一覧の補正率 = CStr(H2_SP_Yobidashi.gdic設定("損率"))
                        Dim str抽出の掛算値 As String = ""
                        Dim dec損料乗算値 As Decimal = 0

                        ' The multiplier comes from M900 first, and a global 損率乗算 setting
                        ' overrides it.
                        str抽出の掛算値 = skSD.PrmGet(strSaveM900, "損率乗算補正")
                        If (H2_SP_Yobidashi.gdic設定.ContainsKey("損率乗算")) Then
                            str抽出の掛算値 = CStr(H2_SP_Yobidashi.gdic設定("損率乗算"))
                        End If

                        ' "補正なし:1" keeps the current price and clears the multiplier.
                        If str補正値 = "補正なし:1" Then
                            str集計単価 = str現在の価格
                            str抽出の掛算値 = "0"
                            dec損料乗算値 = 0
                        Else

                            ' Only culvert-drain tables use a multiplier. A blank multiplier there
                            ' becomes "直接入力", meaning it must be entered, and a stored "実数入力:x" is
                            ' reduced to x.
                            If Not 暗渠排水管_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then
                                str抽出の掛算値 = "0"
                                dec損料乗算値 = 0
                            ElseIf String.IsNullOrWhiteSpace(str抽出の掛算値) Then
                                str抽出の掛算値 = "直接入力"
                            Else
                                str抽出の掛算値 = skSD.skReplace(str抽出の掛算値, "実数入力", "")
                                str抽出の掛算値 = skSD.skReplace(str抽出の掛算値, ":", "")
                            End If

                            Dim arrList = Split(str一覧の補正率, ";")


                            ' Each list entry is rebuilt into the UI label for comparison. For
                            ' example, "標準=1.1" becomes "標準:1.1(110%)" through CInt(1.1 * 100) =
                            ' 110. Only the first matching entry is used.
                            For Each itm In arrList
                                If Split(itm, "=").Count = 2 Then
                                    Dim 補正率_項目 = Split(itm, "=")(0) + ":"
                                    Dim 補正率 = Split(itm, "=")(1)
                                    If IsNumeric(補正率) Then
                                        If 補正率_項目 & 補正率 & "(" & CInt(CDbl(補正率) * 100) & "%)" = str補正値 Then
                                            ' The multiplier is used only under the
                                            ' Hiroshima-prefecture standard and on culvert tables.
                                            If H2_SP_Yobidashi.gdic設定("適用基準単価").contains("広島県") Then

                                                If Not 暗渠排水管_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then
                                                    dec損料乗算値 = 0

                                                ElseIf str抽出の掛算値 = "直接入力" Then
                                                    ' In automatic build mode no prompt is shown.
                                                    ' Instead a reason is added to the failure text,
                                                    ' separated by "[:]", and the multiplier stays 0.
                                                    If skD.ValueGet(dic設定, "自動積み上げ", "") = "する" Then
                                                        If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstr失敗理由) Then
                                                            H2_SP_Yobidashi.gstr失敗理由 &= "[:]"
                                                        End If
                                                        H2_SP_Yobidashi.gstr失敗理由 &= "[暗渠排水管]現場状況による材料損料率の率乗算:入力が必要"
                                                        dec損料乗算値 = 0
                                                    Else
                                                        dec損料乗算値 = Get損料乗算値入力(dec損料乗算値)
                                                    End If

                                                ElseIf IsNumeric(str抽出の掛算値) Then
                                                    dec損料乗算値 = CDec(str抽出の掛算値)
                                                Else
                                                    dec損料乗算値 = 0
                                                End If

                                            Else
                                                dec損料乗算値 = 0
                                            End If

                                            ' With no multiplier the price is current times rate,
                                            ' for example 10000 × 1.1 = 11000, and " * '1.1'" is
                                            ' appended once.
                                            If dec損料乗算値 = 0 Then
                                                str集計単価 = str現在の価格 * CDec(補正率)
                                                If Not str夜間割増後の単価計算式.Contains(" * " & "'" & 補正率 & "'") Then
                                                    str夜間割増後の単価計算式 += " * " & "'" & 補正率 & "'"

                                                End If
                                            Else
                                                ' With a multiplier of 0.05: 10000 × 1.1 × 1.05 =
                                                ' 11550, and the formula gets " * '1.1' * 1.05"
                                                ' because of the "0.0#" format.
                                                str集計単価 = (str現在の価格 * CDec(補正率)) * (1 + dec損料乗算値)
                                                If Not str夜間割増後の単価計算式.Contains(" * '" & 補正率 & "'") Then
                                                    str夜間割増後の単価計算式 += " * " & "'" & 補正率 & "'" & " * " & (1 + dec損料乗算値).ToString("0.0#")
                                                End If

                                            End If
                                            str補正規格 = 補正率
                                            Exit For
                                        End If

                                    End If

                                End If

                            Next
                            ' Uses the calculated-price rounding rule for this table unless a rent
                            ' rule was already set for the row.
                            If Not String.IsNullOrWhiteSpace(str夜間割増後の単価計算式) AndAlso Not dic設定 Is Nothing Then

                                If gCalc Is Nothing Then
                                    gCalc = New H2_SP_Keisan()
                                End If
                                If Not bln_new_nenkan_progress Then

                                    If Not gCalc.GetHasuSyoriFromPrameterCenter(dic設定, "計算単価端数処理", H2_SP_Yobidashi.gstr単価表コード, str端数処理, int設定桁数_shusetsu) Then
                                        str端数処理 = String.Empty
                                    End If
                                End If
                            End If
                        End If

                        ' Real-number loss rate: the value comes from "実数入力:x", with 0.2 as the
                        ' default. The dialog is always created but shown only under the same
                        ' learning-flag and automatic-mode conditions as rent, and it is disposed
                        ' either way.
                        If str補正値.Contains("実数入力") Then
                            Dim key_rate = "説明=損率の補正を割合で入力します。例" + ChrW(&H3000) + "50%の時⇒0.5;最小値=0;最大値=3;最小値条件=>;最大値条件=≦;最小値条件メッセージ=最小値[0]より小さい値です。;最大値条件メッセージ=最大値[1]より大きい値です。;フォームタイトル=損率補正率の入力;単位="

                            Dim value_str = skSD.skReplace(str補正値, "実数入力", "")
                            value_str = skSD.skReplace(value_str, ":", "")
                            Dim value_dec As Decimal = 0.2D

                            If IsNumeric(value_str) Then
                                value_dec = CDec(value_str)
                            End If
                            Dim jissuu_pm As String = CStr(value_dec)
                            Dim cal = New CalculatorWindow(jissuu_pm, key_rate)

                            If H2_SP_Yobidashi.gintautotan = 0 Or (value_str IsNot Nothing AndAlso value_str.Trim = "") Then
                                If H2_SP_Yobidashi.gdicGakusyu.ContainsKey("損率補正_実数入力") AndAlso H2_SP_Yobidashi.gdicGakusyu("損率補正_実数入力") Then
                                    If Not H2_SP_Yobidashi.gdicGakusyu.ContainsKey("損率補正_実数入力") Then
                                        H2_SP_Yobidashi.gdicGakusyu.Add("損率補正_実数入力", "False")
                                    Else
                                        H2_SP_Yobidashi.gdicGakusyu("損率補正_実数入力") = "False"

                                    End If

                                    cal.ShowDialog()
                                    If cal.DialogResult Then
                                        value_str = cal.LastValue
                                    Else
                                        value_str = CStr(value_dec)
                                    End If
                                End If

                            End If
                            cal.Dispose()
                            cal = Nothing
                            ' Decides the multiplier with the same rules as the list-matching
                            ' path, so both paths apply it the same way.
                            If H2_SP_Yobidashi.gdic設定("適用基準単価").contains("広島県") Then

                                If Not 暗渠排水管_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then
                                    dec損料乗算値 = 0
                                ElseIf str抽出の掛算値 = "直接入力" Then
                                    If skD.ValueGet(dic設定, "自動積み上げ", "") = "する" Then
                                        If Not String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstr失敗理由) Then
                                            H2_SP_Yobidashi.gstr失敗理由 &= "[:]"
                                        End If
                                        H2_SP_Yobidashi.gstr失敗理由 &= "[暗渠排水管]現場状況による材料損料率の率乗算:入力が必要"
                                        dec損料乗算値 = 0
                                    Else
                                        dec損料乗算値 = Get損料乗算値入力(dec損料乗算値)
                                    End If
                                ElseIf IsNumeric(str抽出の掛算値) Then
                                    dec損料乗算値 = CDec(str抽出の掛算値)
                                Else
                                    dec損料乗算値 = 0
                                End If

                            Else
                                dec損料乗算値 = 0
                            End If

                            ' A non-numeric value falls back to the default 0.2. The formula is
                            ' replaced with " * value", plus " * (1 + multiplier)" when a
                            ' multiplier exists.
                            If dec損料乗算値 = 0 Then
                                If Not IsNumeric(value_str) Then
                                    value_str = CStr(value_dec)
                                    str集計単価 = str現在の価格 * CDec(value_str)
                                Else
                                    str集計単価 = str現在の価格 * CDec(value_str)
                                End If

                                str夜間割増後の単価計算式 = " * " & value_str
                            Else
                                If IsNumeric(value_str) Then
                                    str集計単価 = (str現在の価格 * CDec(value_str)) * (1 + dec損料乗算値)
                                Else
                                    value_str = CStr(value_dec)
                                    str集計単価 = (str現在の価格 * CDec(value_str)) * (1 + dec損料乗算値)
                                End If

                                str夜間割増後の単価計算式 = If(" * " & value_str & " * " & (1 + dec損料乗算値).ToString("0.0#"), "")

                            End If
                            ' Stores the value in the same "実数入力:x" form in both the value and the
                            ' spec.
                            str補正値 = "実数入力:" + value_str
                            str補正規格 = "実数入力:" + value_str
                        End If

                        ' The spec becomes formula text, for example "明細規格 & ' 損率:1.1'". A
                        ' non-zero multiplier adds "& ' 損率乗算:0.05'".
                        If str補正規格 <> "" Then
                            If Not str補正規格.Contains("明細規格") Then
                                str補正規格 = "明細規格 & ' 損率:" + str補正規格 + "'"
                            Else
                                str補正規格 += "& '損率:" + str補正規格 + "'"
                            End If
                            If Not dec損料乗算値 = 0 Then
                                str補正規格 += "& ' 損率乗算:" + dec損料乗算値.ToString + "'"
                            End If

                        End If
                        strSaveM900 = skSD.PrmSet(strSaveM900, "損率補正=" + strTagetHosei + "_" + str補正値)
                        ' Culvert tables also keep the multiplier in M900 with the "0.0#" format,
                        ' so 0 is stored as "0.0".
                        If 暗渠排水管_判定(H2_SP_Yobidashi.gstr単価表コード, "") Then
                            strSaveM900 = skSD.PrmSet(strSaveM900, "損率乗算補正=" & dec損料乗算値.ToString("0.0#"))
                        End If
                    End If

                    '補正は施工量補正か
                    If skSD.PrmGet(strSaveM900, "施工量補正").Contains("施工量補正") Then
                        If str補正値.Contains("実数入力") Then
                            ' When the text before the first ":" is numeric, only the part from
                            ' the colon on is kept before the "実数入力" marker and colons are
                            ' removed.
                            If Not String.IsNullOrWhiteSpace(str補正値) AndAlso IsNumeric(Split(str補正値, ":")(0)) Then
                                str補正値 = str補正値.Substring(str補正値.IndexOf(":"))
                            End If

                            Dim key_rate = "説明=※（F）を実数値で入力します。;最小値=0;最大値=3;最小値条件=>;最大値条件=≦;最小値条件メッセージ=最小値[0]より小さい値です。;最大値条件メッセージ=最大値[3]より大きい値です。;フォームタイトル=施工量補正[1/F];単位="

                            Dim value_str = skSD.skReplace(str補正値, "実数入力", "")
                            value_str = skSD.skReplace(value_str, ":", "")
                            ' The factor dialog opens only while processing row index 0 and only
                            ' when no numeric value was supplied. The default is 1.
                            If int現在行 = 0 AndAlso Not IsNumeric(value_str) Then
                                Dim value_dec As Decimal = 1
                                If IsNumeric(value_str) Then
                                    value_dec = CDec(value_str)
                                End If
                                Dim jissuu_pm As String = CStr(value_dec)
                                Dim cal = New CalculatorWindow(jissuu_pm, key_rate)

                                If H2_SP_Yobidashi.gintautotan = 0 Or (value_str IsNot Nothing AndAlso value_str.Trim = "") Then
                                    cal.ShowDialog()
                                    If cal.DialogResult Then
                                        value_str = cal.LastValue
                                    Else
                                        value_str = CStr(value_dec)
                                    End If
                                End If
                                cal.Dispose()
                                cal = Nothing
                            End If
                            str補正値 = "実数入力:" + value_str
                        End If

                        strSaveM900 = skSD.PrmSet(strSaveM900, "施工量補正=" + "施工量補正_" + str補正値)
                    End If

                    '補正は鉄筋工補正か
                    If skSD.PrmGet(strSaveM900, "鉄筋工補正").Contains("鉄筋工補正") Then
                        ' Rebar correction multiplies by a fixed factor for each known label. For
                        ' example, 10000 × 1.375 = 13750 for night work under time limits, and the
                        ' factor is appended once. Any other label leaves the aggregate as it was.
                        Select Case str補正値
                            Case "標準:1.0"
                                str集計単価 = str現在の価格
                            Case "時間的制約を受ける場合:1.10"
                                str集計単価 = str現在の価格 * 1.1
                                If Not str夜間割増後の単価計算式.Contains(" * 1.10") Then
                                    str夜間割増後の単価計算式 += " * 1.10"
                                End If
                            Case "夜間作業の場合:1.25"
                                str集計単価 = str現在の価格 * 1.25
                                If Not str夜間割増後の単価計算式.Contains(" * 1.25") Then
                                    str夜間割増後の単価計算式 += " * 1.25"
                                End If
                            Case "夜間作業及び時間的制約を受ける場合:1.375"
                                str集計単価 = str現在の価格 * 1.375
                                If Not str夜間割増後の単価計算式.Contains(" * 1.375") Then
                                    str夜間割増後の単価計算式 += " * 1.375"
                                End If
                        End Select
                        strSaveM900 = skSD.PrmSet(strSaveM900, "鉄筋工補正=" + "鉄筋工補正_" + str補正値)
                    End If
                    ' Pour-night surcharge: "夜間割増なし" keeps the price. Any other value must be a
                    ' dicHosei key, and its amount is appended as "+ amount".
                    If String.IsNullOrWhiteSpace(skSD.PrmGet(strSaveM900, "生ｺﾝ打設量夜間割増")) = False And str補正キー.Contains("生ｺﾝ打設量夜間割増") Then
                        Dim str選択中の割増 = str補正値
                        Select Case str選択中の割増
                            Case "夜間割増なし"
                                '単価そのまま
                                str集計単価 = str現在の価格
                            Case Else
                                If Not dicHosei.ContainsKey(str補正値) Then
                                    MessageBox.Show("生ｺﾝ打設量夜間割増 の　条件リストが不正です。⇒" + str補正値)
                                Else
                                    str夜間割増後の単価計算式 += "+ " + CStr(dicHosei(str補正値))
                                End If
                        End Select

                        strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ打設量夜間割増=" + "生ｺﾝ打設量夜間割増_" + str補正値)
                    End If
                    If String.IsNullOrWhiteSpace(skSD.PrmGet(strSaveM900, "生ｺﾝ小型車割増額")) = False And str補正キー.Contains("生ｺﾝ小型車割増額") Then

                        ' The value has the form "label:amount". A non-zero numeric amount is
                        ' appended and stored only when the current price is non-zero, and every
                        ' other case clears the stored amount.
                        If Split(str補正値, ":").Count > 1 AndAlso IsNumeric(Split(str補正値, ":")(1)) AndAlso CDec(Split(str補正値, ":")(1)) <> 0 Then
                            If str現在の価格 = 0 Then
                                strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ小型車割増額=")
                            Else
                                str夜間割増後の単価計算式 += "+ " + Split(str補正値, ":")(1)
                                '計算単価箇所に追記する処理

                                strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ小型車割増額=" + Split(str補正値, ":")(1))
                            End If
                        Else
                            strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝ小型車割増額=")
                        End If
                    End If

                    If String.IsNullOrWhiteSpace(skSD.PrmGet(strSaveM900, "生ｺﾝその他割増額")) = False And str補正キー.Contains("生ｺﾝその他割増額") Then

                        ' Same rule as the small-vehicle amount, applied to the other
                        ' fresh-concrete surcharge amount.
                        If Split(str補正値, ":").Count > 1 AndAlso IsNumeric(Split(str補正値, ":")(1)) AndAlso CDec(Split(str補正値, ":")(1)) <> 0 Then
                            If str現在の価格 = 0 Then
                                strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝその他割増額=")
                            Else
                                str夜間割増後の単価計算式 += "+ " + Split(str補正値, ":")(1)
                                '計算単価箇所に追記する処理

                                strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝその他割増額=" + Split(str補正値, ":")(1))
                            End If
                        Else
                            strSaveM900 = skSD.PrmSet(strSaveM900, "生ｺﾝその他割増額=")
                        End If
                    End If

                    '適用条件詳細を再設定
                    For Each jm In lstJyokenMeisai
                        ' Condition rows whose title contains both the key and the division
                        ' receive the final value, which may have been forced or normalised above.
                        If Not String.IsNullOrWhiteSpace(strTagetHosei) AndAlso jm.タイトル.Contains(str補正キー) AndAlso jm.タイトル.Contains(str補正区分) Then
                            jm.選択条件 = str補正値
                        End If
                    Next

                    If strTagetHosei.Contains("施工量補正") = False Then

                        ' Ensures the spec text starts with 明細規格, for example "明細規格 1.1".
                        If Not str補正規格 = "" AndAlso Not str補正規格.Contains("明細規格") Then str補正規格 = "明細規格" & " " & str補正規格

                        If Not str夜間割増後の単価計算式 = "" Then
                            ' The formula is adjusted when the row is not a direct-input price,
                            ' when this is a long-term rent set to "なし", or when it is tagged 固定.
                            If Not skSD.PrmGet(strSaveM900, "spTanka") = "直接単価入力" OrElse Not (Not str補正キー.Trim = "賃料長期補正" Or Not str補正値 = "なし") OrElse str夜間割増後の単価計算式.Contains("固定") Then
                                ' 固定 loses its tag. A formula that CheckNyryokuTankaAndKeisansiki
                                ' accepts is kept as it is. Anything else without 明細単価 gets that
                                ' prefix, so " + 2000" becomes "明細単価  + 2000".
                                If str夜間割増後の単価計算式.Contains("固定") Then
                                    str夜間割増後の単価計算式 = skSD.skReplace(str夜間割増後の単価計算式, "固定", " ")
                                ElseIf CheckNyryokuTankaAndKeisansiki(str夜間割増後の単価計算式) Then
                                    str夜間割増後の単価計算式 = str夜間割増後の単価計算式
                                ElseIf Not str夜間割増後の単価計算式.Contains("明細単価") Then
                                    If str単価式の単価 = "見積単価" Then
                                        str夜間割増後の単価計算式 = "明細単価" & " " & str夜間割増後の単価計算式
                                    Else
                                        str夜間割増後の単価計算式 = "明細単価" & " " & str夜間割増後の単価計算式
                                    End If
                                End If
                            End If
                            ' With rounding rule R and 0 digits the formula becomes "R(formula,
                            ' 0)". With 3 significant digits it becomes "有効桁(formula, 3, 'R')".
                            If Not String.IsNullOrWhiteSpace(str端数処理) Then
                                If int有効数字 > 0 Then
                                    str夜間割増後の単価計算式 = String.Format("有効桁({2}, {1}, '{0}')", str端数処理, int有効数字, str夜間割増後の単価計算式)
                                Else
                                    str夜間割増後の単価計算式 = String.Format("{0}({2}, {1})", str端数処理, int設定桁数_shusetsu, str夜間割増後の単価計算式)
                                End If
                            End If
                        End If
                    End If
                    ' Hands the rebuilt M900, spec, formula and prices to the sub, which updates
                    ' the detail row at this index.
                    set自動割増等設定_T040_sub(lstTankahyoMeisai, str行, strSaveM900, str補正規格, str夜間割増後の単価計算式, str集計単価, str現在の価格, str現単価)
                End If
            Next

            Set自動割増等設定_T040 = True
        Catch ex As Exception
            ' Any exception is logged to the event log and the file log, reported to the user, and
            ' returns False. Rows finished before the failure keep their changes.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("set自動割増等設定に失敗しました")
            Set自動割増等設定_T040 = False
        End Try

    End Function
End Class
