Option Explicit On

Imports System.Windows
Imports SkClasses.Common

Partial Public Class H2_SP_Keisan

    ''' <summary>
    ''' 変数計算処理
    ''' </summary>
    ''' <param name="dicCode"></param>
    ''' <param name="dicKoseiKijyun"></param>
    ''' <param name="dicKoseiHosei"></param>
    ''' <param name="dicAtaiKijyun"></param>
    ''' <param name="dicAtaiTiku"></param>
    ''' <param name="lstTankahyoMeisai"></param>
    ''' <param name="lstTankahyoHyodai"></param>
    ''' <param name="lstJyokenMeisai"></param>
    ''' <param name="dic設定"></param>
    ''' <returns></returns>
    ''' <remarks>第一引数：dicコード
    '''           第二引数：dic係数基準値
    '''           第三引数：dic係数補正(return)
    '''           第四引数：dic値基準値
    '''           第五引数：dic値地区値
    '''           第六引数：list単価表明細
    '''           第七引数：list単価表表題
    '''           第八引数：list条件明細
    '''           第九引数：dic設定</remarks>
    Private Function HensuKeisan_Cal(
                    ByVal dicCode As Dictionary(Of String, String),
                    ByVal dicKoseiKijyun As Dictionary(Of String, Decimal),
                    ByRef dicKoseiHosei As Dictionary(Of String, String),
                    ByVal dicAtaiKijyun As Dictionary(Of String, Decimal),
                    ByVal dicAtaiTiku As Dictionary(Of String, Decimal),
                    ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                    ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                    ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                    ByVal lstKisotanka As List(Of KisoTanka),
                    ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                    ByVal strHacyusya As String,
                    ByVal dic設定 As Dictionary(Of String, Object)
    ) As Boolean

        ' Works in stages. It reads correction values from the condition rows and fills the
        ' per-item and per-component entries of dicKoseiHosei. It then sums the components into
        ' the package total, subtracts the supplied-goods total and hands the result to
        ' HensuKeisan_Cal_Sub. Any exception is logged and shown, and the method returns False,
        ' which HensuKeisan passes on to its caller as its own False result.
        Try

            Dim sk As New SkStringMath.SkStringMath()
            ' _dic supplies the ValueGet and dicCopy helpers used below. The name Dictionary here
            ' resolves to the SkClasses.Common type, not the generic collection.
            Dim _dic As New Dictionary
            Dim clsViewModel As New H2_ViewModelClass
            ' blnPipe is reset at the start of each loop pass. It is set only in the gblnEH公土研 /
            ' 東京都 branch. When set, it stops the base price being scaled and switches HoseiT to
            ' the formula that divides by the ratio of the two entered quantities.
            Dim blnPipe As Boolean = False
            ' The default of 1 keeps the correction neutral when no 施工量補正 row exists. The value is
            ' stored as text in dicKoseiHosei and read back later, where a stored 0 is also
            ' treated as 1.
            Dim sekouryoHosei As Decimal = 1
            Dim hasuSyori As String = ""
            Dim rounding As String = ""

            '施工量補正値
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                If meisai.タイトル = "施工量補正" Then
                    ' The 選択条件 text is split at ':' and its second part is taken, so "施工量補正:1.2"
                    ' gives 1.2. A row whose second part is not numeric does not end the scan.
                    ' Only the first row with a numeric value is used.
                    If Split(meisai.選択条件, ":").Count > 1 Then
                        If IsNumeric(Split(meisai.選択条件, ":")(1)) Then
                            sekouryoHosei = CDec(Split(meisai.選択条件, ":")(1))
                            Exit For
                        End If
                    End If
                End If
            Next

            ' dicKoseiHosei is ByRef and may already hold this key from an earlier call. Updating
            ' in place avoids the exception Add would throw on a duplicate. Each correction stored
            ' below follows the same pattern.
            If dicKoseiHosei.ContainsKey("施工量補正") Then
                dicKoseiHosei("施工量補正") = sekouryoHosei.ToString
            Else
                dicKoseiHosei.Add("施工量補正", sekouryoHosei.ToString)
            End If

            '締固め密度
            Dim 締固め密度値 As String = ""
            ' On each row the plain name 締固め密度 is tried first, then 変数_締固め密度. The first non-blank
            ' result on any row wins. When nothing matches, an empty string is stored, so the
            ' later lookups of 締固め密度補正 still find the key.
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                If Replace(meisai.選択条件, "＿", "_") IsNot Nothing Then
                    締固め密度値 = get_選択項目パラメータ("締固め密度", meisai.選択条件)
                    If String.IsNullOrWhiteSpace(締固め密度値) = False Then
                        Exit For
                    End If

                    締固め密度値 = get_選択項目パラメータ("変数_締固め密度", meisai.選択条件)
                    If String.IsNullOrWhiteSpace(締固め密度値) = False Then
                        Exit For
                    End If
                End If
            Next

            If dicKoseiHosei.ContainsKey("締固め密度補正") Then
                dicKoseiHosei("締固め密度補正") = 締固め密度値
            Else
                dicKoseiHosei.Add("締固め密度補正", 締固め密度値)
            End If

            '厚み補正
            Dim 厚み補正値 As String = ""
            ' Uses the same search as for 締固め密度: the plain name 厚み補正 first, then the 変数_ form,
            ' with the first non-blank row winning. An empty string is stored when no row matches.
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                If Replace(meisai.選択条件, "＿", "_") IsNot Nothing Then
                    厚み補正値 = get_選択項目パラメータ("厚み補正", meisai.選択条件)
                    If String.IsNullOrWhiteSpace(厚み補正値) = False Then
                        Exit For
                    End If

                    厚み補正値 = get_選択項目パラメータ("変数_厚み補正", meisai.選択条件)
                    If String.IsNullOrWhiteSpace(厚み補正値) = False Then
                        Exit For
                    End If
                End If
            Next

            If dicKoseiHosei.ContainsKey("厚み補正") Then
                dicKoseiHosei("厚み補正") = 厚み補正値
            Else
                dicKoseiHosei.Add("厚み補正", 厚み補正値)
            End If

            '散布量補正
            Dim 散布量補正値 As String = ""
            ' Unlike the two searches above, only the plain name 散布量補正 is tried, with no 変数_
            ' fallback. The value is used later only when it is numeric.
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                散布量補正値 = get_選択項目パラメータ("散布量補正", meisai.選択条件)
                If String.IsNullOrWhiteSpace(散布量補正値) = False Then
                    Exit For
                End If
            Next

            If dicKoseiHosei.ContainsKey("散布量補正") Then
                dicKoseiHosei("散布量補正") = 散布量補正値
            Else
                dicKoseiHosei.Add("散布量補正", 散布量補正値)
            End If

            ''単価係数(20201005)
            Dim 単価係数値 As String = ""
            ' This loop has no Exit For, so a later matching row overwrites the entries an earlier
            ' one wrote. A value counts only when 選択条件 has a second "[,]" field. That field is
            ' compared with each dicCode entry's SPKijyun_Code after コード_先頭3バイト削除, and the first
            ' equal entry supplies the item key.
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                単価係数値 = get_選択項目パラメータ("単価係数", meisai.選択条件)
                If String.IsNullOrWhiteSpace(単価係数値) = False Then
                    If Split(meisai.選択条件, "[,]").Count > 1 Then

                        Dim 見出しキー = ""
                        For Each kvp_code As KeyValuePair(Of String, String) In dicCode
                            Dim code_M900 As String = skData.PrmGet(kvp_code.Value, "M900", vbTab)

                            If clsViewModel.コード_先頭3バイト削除(skData.PrmGet(code_M900, "SPKijyun_Code")) = Split(meisai.選択条件, "[,]")(1) Then
                                見出しキー = kvp_code.Key
                                Exit For
                            End If
                        Next

                        If String.IsNullOrWhiteSpace(見出しキー) = False Then
                            ' A value with "_" is split into the 単価係数 part and the 基準単価係数 part.
                            ' Each part is stored as "key=value", so "1.1_0.9" matched to item Z1
                            ' gives "Z1=1.1" and "Z1=0.9". The per-item loop reads them back with
                            ' PrmGet using the two-character key. A blank part is skipped.
                            If 単価係数値.Contains("_") Then
                                Dim 単価係数arr() As String
                                単価係数arr = 単価係数値.Split("_"c)
                                If String.IsNullOrWhiteSpace(単価係数arr(0)) = False Then
                                    If dicKoseiHosei.ContainsKey("単価係数") Then
                                        dicKoseiHosei("単価係数") = 見出しキー & "=" & 単価係数arr(0)
                                    Else
                                        dicKoseiHosei.Add("単価係数", 見出しキー & "=" & 単価係数arr(0))
                                    End If
                                End If

                                If String.IsNullOrWhiteSpace(単価係数arr(1)) = False Then
                                    If dicKoseiHosei.ContainsKey("基準単価係数") Then
                                        dicKoseiHosei("基準単価係数") = 見出しキー & "=" & 単価係数arr(1)
                                    Else
                                        dicKoseiHosei.Add("基準単価係数", 見出しキー & "=" & 単価係数arr(1))
                                    End If
                                End If
                                Erase 単価係数arr
                            Else
                                If dicKoseiHosei.ContainsKey("単価係数") Then
                                    dicKoseiHosei("単価係数") = 見出しキー & "=" & 単価係数値
                                Else
                                    dicKoseiHosei.Add("単価係数", 見出しキー & "=" & 単価係数値)
                                End If
                            End If
                        End If

                    End If

                End If
            Next

            ''乳剤補正
            Dim 乳剤補正値 As String = ""
            For Each meisai As Jyoken_Meisai In lstJyokenMeisai
                乳剤補正値 = get_選択項目パラメータ("乳剤補正", meisai.選択条件)
                If String.IsNullOrWhiteSpace(乳剤補正値) = False Then
                    Exit For
                End If
            Next

            If dicKoseiHosei.ContainsKey("乳剤補正") Then
                dicKoseiHosei("乳剤補正") = 乳剤補正値
            Else
                dicKoseiHosei.Add("乳剤補正", 乳剤補正値)
            End If

            ' The whole 選択条件 of the first 1日未満補正 row is kept. The per-item loop compares it with
            ' "機械費、労務費のみ" and "材料費のみ" to decide which components keep their local price.
            Dim _工種 As String = ""
            For Each 条件 As Jyoken_Meisai In lstJyokenMeisai
                If 条件.タイトル = "１日未満補正" Then
                    _工種 = 条件.選択条件
                    Exit For
                End If
            Next

            If dicKoseiHosei.ContainsKey("１日未満補正") Then
                dicKoseiHosei("１日未満補正") = _工種
            Else
                dicKoseiHosei.Add("１日未満補正", _工種)
            End If

            ' The first "[,]" field is searched for the marker "[全明細補正". The text after the marker
            ' is trimmed and cut at the first "]". For "[全明細補正 1.05]", the remainder "1.05]" gives
            ' "1.05". The loop stops at the first row with the marker. A missing "]", or one right
            ' after the marker, leaves the value empty.
            Dim 全明細補正属性値 As String = ""
            For Each ob As Jyoken_Meisai In lstJyokenMeisai
                If Split(ob.選択条件, "[,]")(0).Contains("[全明細補正") Then
                    Dim wkS As String = Split(ob.選択条件, "[,]")(0).Substring(Split(ob.選択条件, "[,]")(0).IndexOf("[全明細補正") + "[全明細補正".Length).Trim
                    Dim keta As Integer = wkS.IndexOf("]")
                    If keta > 0 Then
                        wkS = wkS.Substring(0, wkS.IndexOf("]"))
                        全明細補正属性値 = wkS
                    End If
                    Exit For
                End If
            Next

            If dicKoseiHosei.ContainsKey("全明細補正") Then
                dicKoseiHosei("全明細補正") = 全明細補正属性値
            Else
                dicKoseiHosei.Add("全明細補正", 全明細補正属性値)
            End If

            ' Cleared here so that the helper called next fills dicShiki_Hosei_Moji from an empty
            ' state.
            dicShiki_Hosei_Moji.Clear()

            Dim dic数量補正_ICT As New Dictionary(Of String, Decimal) ' 2020/12/16　条件一覧の施工量補正値をICT施工の時に各単価にセット
            ' The helper named ICT活用 runs for every value except "情報化施工", and HensuKeisan_Cal_各種
            ' runs only for that value. Both receive dic数量補正_ICT. Entries named like "R1係数" are
            ' read from it below as quantity factors.
            If gstrＩＣＴ活用文字列 <> "情報化施工" Then
                Call HensuKeisan_Cal_ICT活用(dicCode, dic数量補正_ICT, dicShiki_Hosei_Moji, lstJyokenMeisai, lstKisotanka, dicAtaiKijyun, dicAtaiTiku, dicKoseiKijyun, dic設定)
            Else
                Call HensuKeisan_Cal_各種(dicCode, dic数量補正_ICT, dicShiki_Hosei_Moji, lstJyokenMeisai, lstKisotanka, dicAtaiKijyun, dicAtaiTiku, dic設定)
            End If

            ' Keys come from dicKoseiKijyun as HensuKeisan builds it. The component totals Kr, Rr,
            ' Zr and Sr take the first branch. Item ratios such as K1r or Z3r, and P, take the
            ' second branch. Each total reads the item values written earlier in this same loop,
            ' so it depends on K1r to K3r being enumerated before Kr, which matches the order in
            ' which HensuKeisan adds them.
            For Each kvp As KeyValuePair(Of String, Decimal) In dicKoseiKijyun
                Dim kiso As Decimal = kvp.Value
                Dim HoseiT As String = "0"
                Dim Tanka As Decimal = 0
                blnPipe = False
                ' The brackets make the test an exact key match. "[K1r]" is not found in the list,
                ' while "[Kr]" is.
                If InStr("[Rr][Kr][Zr][Sr]", "[" & kvp.Key & "]") > 0 Then

                    '係数基準値   材料数量,機械数量,労務数量,諸雑費
                    Dim kijun As Decimal = dicKoseiKijyun(kvp.Key)
                    ' Left(kvp.Key, 1) is the component letter, so "Rr" reads R1r to R4r. A
                    ' missing ratio counts as 0. K and S have only three item ratios in
                    ' HensuKeisan, so their fourth ratio defaults to 0.
                    Dim Kijunr1 As Decimal = If(dicKoseiKijyun.ContainsKey(Left(kvp.Key, 1) & "1r"), dicKoseiKijyun(Left(kvp.Key, 1) & "1r"), 0D)
                    Dim Kijunr2 As Decimal = If(dicKoseiKijyun.ContainsKey(Left(kvp.Key, 1) & "2r"), dicKoseiKijyun(Left(kvp.Key, 1) & "2r"), 0D)
                    Dim Kijunr3 As Decimal = If(dicKoseiKijyun.ContainsKey(Left(kvp.Key, 1) & "3r"), dicKoseiKijyun(Left(kvp.Key, 1) & "3r"), 0D)
                    Dim Kijunr4 As Decimal = If(dicKoseiKijyun.ContainsKey(Left(kvp.Key, 1) & "4r"), dicKoseiKijyun(Left(kvp.Key, 1) & "4r"), 0D)

                    ' These are the per-item amounts stored earlier in this loop under
                    ' two-character keys such as "R1". An item with no stored amount counts as
                    ' "0".
                    Dim Hosei1 As String = If(dicKoseiHosei.ContainsKey(Left(kvp.Key, 1) & "1"), dicKoseiHosei(Left(kvp.Key, 1) & "1"), "0")
                    Dim Hosei2 As String = If(dicKoseiHosei.ContainsKey(Left(kvp.Key, 1) & "2"), dicKoseiHosei(Left(kvp.Key, 1) & "2"), "0")
                    Dim Hosei3 As String = If(dicKoseiHosei.ContainsKey(Left(kvp.Key, 1) & "3"), dicKoseiHosei(Left(kvp.Key, 1) & "3"), "0")
                    Dim Hosei4 As String = If(dicKoseiHosei.ContainsKey(Left(kvp.Key, 1) & "4"), dicKoseiHosei(Left(kvp.Key, 1) & "4"), "0")

                    If kvp.Key = "K" Or kvp.Key = "S" Then
                        Kijunr4 = 0
                        Hosei4 = "0"
                    End If

                    ' Each factor stays 1 unless the helper put an entry such as "Z2係数" in
                    ' dic数量補正_ICT. The factor multiplies that item's amount before the total is
                    ' formed.
                    Dim dec数量補正1 As Decimal = 1
                    Dim dec数量補正2 As Decimal = 1
                    Dim dec数量補正3 As Decimal = 1
                    Dim dec数量補正4 As Decimal = 1
                    If dic数量補正_ICT.ContainsKey(kvp.Key & "1係数") Then
                        dec数量補正1 = dic数量補正_ICT(kvp.Key & "1係数")
                    End If
                    If dic数量補正_ICT.ContainsKey(kvp.Key & "2係数") Then
                        dec数量補正2 = dic数量補正_ICT(kvp.Key & "2係数")
                    End If
                    If dic数量補正_ICT.ContainsKey(kvp.Key & "3係数") Then
                        dec数量補正3 = dic数量補正_ICT(kvp.Key & "3係数")
                    End If
                    If dic数量補正_ICT.ContainsKey(kvp.Key & "4係数") Then
                        dec数量補正4 = dic数量補正_ICT(kvp.Key & "4係数")
                    End If

                    '保正無IF
                    If (Kijunr1 + Kijunr2 + Kijunr3 + Kijunr4) = 0 Then
                        dicKoseiHosei.Add(Left(kvp.Key, 1), CStr(0))
                    Else
                        Dim dupkeiso As String = "0"
                        ''端数処理切替措置
                        If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数5位止め6位四捨五入" Then
                            Hosei1 = sk.HasuSyori("四捨五入", 5, CDec(Hosei1) * dec数量補正1).ToString
                            Hosei2 = sk.HasuSyori("四捨五入", 5, CDec(Hosei2) * dec数量補正2).ToString
                            Hosei3 = sk.HasuSyori("四捨五入", 5, CDec(Hosei3) * dec数量補正3).ToString
                            Hosei4 = sk.HasuSyori("四捨五入", 5, CDec(Hosei4) * dec数量補正4).ToString

                            ' dupkeiso scales the sum of the item ratios up to the component
                            ' ratio. With Rr=30 and R1r..R4r summing to 25, dupkeiso is 1.2, and
                            ' the R total becomes (R1+R2+R3+R4)*1.2.
                            dupkeiso = sk.HasuSyori("四捨五入", 5, kijun / (Kijunr1 + Kijunr2 + Kijunr3 + Kijunr4)).ToString

                        ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数6位止め7位切り上げ" Then
                            '小数6位止め7位切り上げ（神奈川県）
                            Hosei1 = sk.HasuSyori("切り上げ", 6, CDec(Hosei1) * dec数量補正1).ToString
                            Hosei2 = sk.HasuSyori("切り上げ", 6, CDec(Hosei2) * dec数量補正2).ToString
                            Hosei3 = sk.HasuSyori("切り上げ", 6, CDec(Hosei3) * dec数量補正3).ToString
                            Hosei4 = sk.HasuSyori("切り上げ", 6, CDec(Hosei4) * dec数量補正4).ToString

                            dupkeiso = sk.HasuSyori("切り上げ", 6, kijun / (Kijunr1 + Kijunr2 + Kijunr3 + Kijunr4)).ToString

                        ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                            ' In the 川崎市 mode the arithmetic is done on strings with 31 digits
                            ' through the SkStringMath helpers. Products are rounded with JIS四捨五入
                            ' to 30 places, and the scale factor is truncated to 30 places.
                            Hosei1 = sk.cal_端数処理("JIS四捨五入", sk.cal_乗算(Hosei1, dec数量補正1.ToString, 31), 30).ToString
                            Hosei2 = sk.cal_端数処理("JIS四捨五入", sk.cal_乗算(Hosei2, dec数量補正2.ToString, 31), 30).ToString
                            Hosei3 = sk.cal_端数処理("JIS四捨五入", sk.cal_乗算(Hosei3, dec数量補正3.ToString, 31), 30).ToString
                            Hosei4 = sk.cal_端数処理("JIS四捨五入", sk.cal_乗算(Hosei4, dec数量補正4.ToString, 31), 30).ToString

                            dupkeiso = sk.cal_端数処理("切り捨て", sk.cal_除算(kijun.ToString, (Kijunr1 + Kijunr2 + Kijunr3 + Kijunr4).ToString, 31), 30)

                        Else

                            Hosei1 = (CDec(Hosei1) * dec数量補正1).ToString
                            Hosei2 = (CDec(Hosei2) * dec数量補正2).ToString
                            Hosei3 = (CDec(Hosei3) * dec数量補正3).ToString
                            Hosei4 = (CDec(Hosei4) * dec数量補正4).ToString

                            dupkeiso = (kijun / (Kijunr1 + Kijunr2 + Kijunr3 + Kijunr4)).ToString

                            ' Only in the 広島市 setting, and only on this plain path, is the scale
                            ' factor rounded to 5 places with cal_端数処理 in its empty-mode form.
                            If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                                dupkeiso = sk.cal_端数処理("", dupkeiso, 5)
                            End If

                        End If

                        ' The component total is the sum of the four item amounts times dupkeiso.
                        ' In 川崎市 mode it is computed on strings and rounded to 30 places.
                        ' Elsewhere it is computed in Decimal.
                        If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                            Dim Hoseikin1 As String = sk.cal_足算(Hosei1, Hosei2, 31)
                            Dim Hoseikin2 As String = sk.cal_足算(Hosei3, Hosei4, 31)
                            Dim Hoseikin As String = sk.cal_足算(Hoseikin1, Hoseikin2, 31)

                            Dim kinketu As String = sk.cal_乗算(Hoseikin, dupkeiso, 31)
                            dicKoseiHosei.Add(Left(kvp.Key, 1), sk.cal_端数処理("", kinketu, 30))
                        Else

                            Dim dupkin As Decimal = (CDec(Hosei1) + CDec(Hosei2) + CDec(Hosei3) + CDec(Hosei4)) * CDec(dupkeiso)
                            If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                                'なにも処理しない
                            End If
                            dicKoseiHosei.Add(Left(kvp.Key, 1), dupkin.ToString)

                        End If

                        ' The indexer assignment adds the key when it is missing. So items that
                        ' defaulted to "0", such as K4 and S4, gain entries here, and existing
                        ' amounts are replaced by their rounded, quantity-scaled values.
                        dicKoseiHosei(Left(kvp.Key, 1) & "1") = Hosei1
                        dicKoseiHosei(Left(kvp.Key, 1) & "2") = Hosei2
                        dicKoseiHosei(Left(kvp.Key, 1) & "3") = Hosei3
                        dicKoseiHosei(Left(kvp.Key, 1) & "4") = Hosei4

                    End If

                Else
                    ' The first two characters select the item, so "Z1r" gives "Z1". These match
                    ' the dicCode keys that HensuKeisan used for dicAtaiKijyun and dicAtaiTiku. P
                    ' gives "P", which takes this branch only if dicAtaiKijyun holds "P".
                    Dim lC As String = Mid(kvp.Key, 1, 2)

                    If dicAtaiKijyun.ContainsKey(lC) Then
                        Tanka = dicAtaiKijyun(lC)
                        '価値地区値
                        Dim pTiku As Decimal = 0
                        If dicAtaiTiku.ContainsKey(lC) Then
                            pTiku = dicAtaiTiku(lC)

                            ' The 1日未満補正 choice zeroes the local price of components it excludes.
                            ' "機械費、労務費のみ" keeps only K and R items, and "材料費のみ" keeps only Z
                            ' items. Any other text leaves pTiku as it is.
                            If _工種 <> "全ての費用" Then
                                Select Case _工種
                                    Case "機械費、労務費のみ"
                                        If kvp.Key.StartsWith("K") = False AndAlso kvp.Key.StartsWith("R") = False Then
                                            pTiku = 0
                                        End If
                                    Case "材料費のみ"
                                        If kvp.Key.StartsWith("Z") = False Then
                                            pTiku = 0
                                        End If
                                End Select
                            End If

                            '20200324 add start
                        Else

                            ' With no local price, the item stops the whole calculation. Under
                            ' 自動積み上げ "する", the reason is appended to gstr失敗理由, separated by "[:]",
                            ' and no dialog is shown. Otherwise a message box explains it. Both
                            ' paths return False. The 自動積み上げ indexer throws if the key is absent,
                            ' and the Catch block then returns False.
                            If dic設定("自動積み上げ") = "する" Then
                                If String.IsNullOrWhiteSpace(gstr失敗理由) = False Then
                                    gstr失敗理由 &= "[:]"
                                End If
                                ' The reason text is taken from the 読込ERR parameter of the
                                ' Master検索 setting when that is not blank. Otherwise a fixed
                                ' message is used.
                                If String.IsNullOrWhiteSpace(skData.PrmGet(CStr(_dic.ValueGet(dic設定, "Master検索", "")), "読込ERR")) = False Then
                                    gstr失敗理由 &= skData.PrmGet(CStr(_dic.ValueGet(dic設定, "Master検索", "")), "読込ERR")
                                Else
                                    gstr失敗理由 &= "基礎単価データが存在しないか、学習情報により存在しないデータが参照された可能性があります。"
                                End If
                                Return False
                            Else

                                If String.IsNullOrWhiteSpace(skData.PrmGet(CStr(_dic.ValueGet(dic設定, "Master検索", "")), "読込ERR")) = False Then
                                    MessageBox.Show("基準データに対応する地区単価が登録されていません。" & vbCrLf & skData.PrmGet(CStr(_dic.ValueGet(dic設定, "Master検索", "")), "読込ERR") & vbCrLf & "単価適用年月日が対象外の期間になっている可能性もあります。")
                                Else
                                    MessageBox.Show("基礎単価データが存在しないか、学習情報により存在しないデータが参照された可能性があります。")
                                End If

                                Return False
                            End If
                        End If
                        '20200324 add end

                        Dim CalcRoundingFront As Decimal = 0 '端数前の価値地区値
                        ' These read quantities stored under keys such as "Z1実数入力値" and
                        ' "Z1実数入力値_基準", when an earlier step put them in dicKoseiHosei. Without
                        ' them both default to 1. CalcRoundingFront scales the local price and
                        ' CalcRoundingFrontBasic scales the base price.
                        If dicKoseiHosei.ContainsKey(Mid(kvp.Key, 1, 2) & "実数入力値") Then
                            CalcRoundingFront = CDec(dicKoseiHosei(Mid(kvp.Key, 1, 2) & "実数入力値"))
                        Else
                            CalcRoundingFront = 1
                        End If

                        Dim CalcRoundingFrontBasic As Decimal = 0 '端数前の基準単価
                        '2021/06/21 基準単価の補正値を取得
                        If dicKoseiHosei.ContainsKey(Mid(kvp.Key, 1, 2) & "実数入力値_基準") Then
                            CalcRoundingFrontBasic = CDec(dicKoseiHosei(Mid(kvp.Key, 1, 2) & "実数入力値_基準"))
                        Else
                            CalcRoundingFrontBasic = 1
                        End If

                        ' While BaseK stays 1, the quantity branch below is used. A matched
                        ' compaction or base-course row sets BaseK to 1000, or divides it by the
                        ' loss factor, and that switches both prices to the per-thousand formula
                        ' with Harf.
                        Dim Harf As Decimal = 1 '締固め比率
                        Dim BaseK As Decimal = 1 '基準サイズ

                        If dic設定.ContainsKey("締固め後密度") Then
                            Dim tmpSekitomi As New H2_SP_Data '20201202
                            ' 締固め後密度 must hold a Dictionary(Of String, String), from value label
                            ' to density, for this conversion to succeed.
                            ' dicCode(kvp.Key.Substring(0, 2)) throws if that item key is not in
                            ' dicCode.
                            Dim dicSekitomi As Dictionary(Of String, String) = dic設定("締固め後密度") '20201202

                            Dim sekitomiKEY As String = clsViewModel.コード_先頭3バイト削除(skData.PrmGet(dicCode(kvp.Key.Substring(0, 2)), "SPKijyun_Code")) '20201202
                            Dim moto締固め値 As String = ""
                            For Each row As Jyoken_Meisai In lstJyokenMeisai
                                ' Only condition rows with more than five "[,]" fields and the
                                ' fixed compaction code as their second field count. The text
                                ' before "[_]" in the first field becomes the label with "×"
                                ' turned into a space, so "40×60[_]..." gives "40 60". That label
                                ' is looked up in dicSekitomi.
                                If Split(row.選択条件, "[,]").Count > 5 Then
                                    If sekitomiKEY = "B0K00000-CB000000-02" AndAlso "B0K00000-CB000000-02" = Split(row.選択条件, "[,]")(1) Then
                                        '締め固め項目がある場合路盤材をセット
                                        moto締固め値 = Split(Split(row.選択条件, "[,]")(0), "[_]")(0)
                                        '「×」を半角スペースに置き換える
                                        moto締固め値 = Replace(moto締固め値, "×", " ")
                                        moto締固め値 = moto締固め値.Trim

                                        If gstr単価表コード.Contains("410330") = True Then
                                            '小平市新設単価（410330）は基準値がm3
                                            BaseK = 1

                                        Else
                                            BaseK = 1000
                                        End If

                                        Exit For
                                    End If
                                End If
                            Next

                            '20210908 締固め後密度がデフォルト値と異なる場合のみ計算を行うよう修正
                            If String.IsNullOrWhiteSpace(moto締固め値) = False AndAlso gdic設定("適用基準単価").contains("広島県") = True AndAlso GetBukaNen(dic設定) >= 20190401 Then
                                '2023/12/06 単価表NOが判定基準値と異なります。「締固め密度が0.00のため計算上は必要ない処理」だとは思いますが処理の改善が必要
                                Harf = 1
                                dic設定("締固め後密度_値") = ""

                            ElseIf String.IsNullOrWhiteSpace(moto締固め値) = False AndAlso dicSekitomi.ContainsKey(moto締固め値) Then
                                '20201202
                                Harf = CDec(dicSekitomi(moto締固め値))
                                dic設定("締固め後密度_値") = Format(Harf, "#.00")
                            End If

                        Else
                            '20240119
                            '広島県は平成31年4月1日以降単価表
                            'Master参照
                            If gdic設定("適用基準単価").contains("広島県") = True AndAlso GetBukaNen(dic設定) >= 20190401 AndAlso clsViewModel.舗装締固め密度_判定(gstr単価表コード) Then
                                ' Without a 締固め後密度 setting, only the listed 広島県 tables can change
                                ' here. They set BaseK and clear 締固め後密度_値 but leave Harf at 1.
                                Dim sekouSekitomi_moto As String = clsViewModel.コード_先頭3バイト削除(skData.PrmGet(dicCode(kvp.Key.Substring(0, 2)), "SPKijyun_Code"))

                                For Each row As Jyoken_Meisai In lstJyokenMeisai
                                    If Split(row.選択条件, "[,]").Count > 5 Then
                                        If sekouSekitomi_moto = "B0K00000-CB000000-02" AndAlso "B0K00000-CB000000-02" = Split(row.選択条件, "[,]")(1) Then
                                            '締め固め項目がある場合路盤材をセット
                                            Dim moto締固め値 As String = Split(Split(row.選択条件, "[,]")(0), "[_]")(0)
                                            '「×」を半角スペースに置き換える
                                            moto締固め値 = Replace(moto締固め値, "×", " ")
                                            moto締固め値 = moto締固め値.Trim

                                            If gstr単価表コード.Contains("410330") = True Then
                                                '小平市新設単価（410330）は基準値がm3
                                                BaseK = 1

                                            Else
                                                BaseK = 1000
                                            End If

                                            dic設定("締固め後密度_値") = "" '2022/06/22(空文字にしないと雛型なしに影響有)

                                            Exit For
                                        End If
                                    End If
                                Next

                            End If
                            '/Master参照
                        End If

                        '20201123
                        Dim RollingLoses As Decimal = 1
                        ' The loss rate becomes a factor, so 0.2 gives 1.2. When a matching
                        ' base-course row exists, BaseK becomes 1000/1.2, which is about 833.33.
                        ' Dividing by that BaseK gives the same result as multiplying by 1.2 and
                        ' dividing by 1000. This block runs after the compaction block, so its
                        ' BaseK wins when both match.
                        If dic設定.ContainsKey("路盤材ロス率") AndAlso IsNumeric(dic設定("路盤材ロス率")) Then
                            Dim tmpRoban As New H2_SP_Data
                            '20201208
                            RollingLoses = 1 + CDec(dic設定("路盤材ロス率"))

                            Dim lossKEY As String = ""
                            ' The code to compare is taken from the first 単価表明細 row whose SPkubun
                            ' equals the item key, not from dicCode. It is empty when no row
                            ' matches.
                            For Each row As Tankahyou_Meisai In lstTankahyoMeisai
                                If skData.PrmGet(row.M900, "SPkubun") = kvp.Key.Substring(0, 2) Then
                                    lossKEY = skData.PrmGet(row.M900, "SPKijyun_Code")
                                    lossKEY = clsViewModel.コード_先頭3バイト削除(lossKEY)
                                    Exit For
                                End If
                            Next

                            Dim moto路盤値 As String = ""
                            For Each row As Jyoken_Meisai In lstJyokenMeisai
                                If Split(row.選択条件, "[,]").Count > 5 Then
                                    If lossKEY = "B0K00000-CB000000-03" AndAlso "B0K00000-CB000000-03" = Split(row.選択条件, "[,]")(1) Then
                                        '締め固め項目がある場合路盤材をセット
                                        moto路盤値 = Split(Split(row.選択条件, "[,]")(0), "[_]")(0)
                                        '「×」を半角スペースに置き換える
                                        moto路盤値 = Replace(moto路盤値, "×", " ")
                                        moto路盤値 = moto路盤値.Trim
                                        BaseK = 1000 / RollingLoses
                                        Exit For
                                    End If
                                End If
                            Next

                            '20210908 路盤材ロス率がデフォルト値と異なる場合のみ計算を行うよう修正
                            If String.IsNullOrWhiteSpace(moto路盤値) = False AndAlso gdic設定("適用基準単価").contains("広島県") = True AndAlso GetBukaNen(dic設定) >= 20190401 Then
                                '2023/12/06 単価表NOが判定基準値と異なります。「路盤材ロス率が0.00のため計算上は必要ない処理」だとは思いますが処理の改善が必要
                                BaseK = 1000

                                dic設定("路盤材ロス率_値") = "" '2022/06/22(空文字にしないと雛型なしに影響有)
                            ElseIf String.IsNullOrWhiteSpace(moto路盤値) = False Then
                                '20210908 地区単価基準の時は雛型なしの編集を行う
                                dic設定("路盤材ロス率_値") = Format(RollingLoses - 1, "0.00")
                            End If
                        Else
                            '下層路盤(運搬)ロス率
                            '広島県は平成31年4月1日以降単価表
                            'Master参照
                            If gdic設定("適用基準単価").contains("広島県") = True AndAlso GetBukaNen(dic設定) >= 20190401 AndAlso clsViewModel.下層路盤_判定(gstr単価表コード) Then
                                ' Without a loss-rate setting, only 広島県 tables that pass 下層路盤_判定
                                ' can change. A matching row sets BaseK to 1000 with no loss
                                ' factor.
                                Dim lossKEY As String = clsViewModel.コード_先頭3バイト削除(skData.PrmGet(dicCode(kvp.Key.Substring(0, 2)), "SPKijyun_Code"))

                                For Each row As Jyoken_Meisai In lstJyokenMeisai
                                    If Split(row.選択条件, "[,]").Count > 5 Then
                                        If lossKEY = "B0K00000-CB000000-03" AndAlso "B0K00000-CB000000-03" = Split(row.選択条件, "[,]")(1) Then
                                            dic設定("路盤材ロス率_値") = "" '2022/06/22(空文字にしないと雛型なしに影響有)
                                            BaseK = 1000

                                            Exit For
                                        End If
                                    End If
                                Next

                            End If
                            '/Master参照
                        End If

                        ' A local price of exactly -1 skips all scaling and rounding below and is
                        ' stored as it is.
                        If pTiku <> -1 Then
                            '地区単価を基準単価で割る index 1起算
                            If BaseK = 1 Then
                                '条件明細1番めがコンクリートロスか指定確認
                                If lstJyokenMeisai.Count > 0 Then
                                    If kvp.Key.StartsWith("Z1") Then
                                        ' Only item Z1 of a table that passes 歩車道境界ブロック_判定 on the
                                        ' second condition row gets the regional rules below.
                                        ' Every other item, in the BaseK=1 case, just multiplies
                                        ' by CalcRoundingFront. The Count > 1 test comes first, so
                                        ' index 1 is read only when that row exists.
                                        If lstJyokenMeisai.Count > 1 AndAlso clsViewModel.歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai(1).選択条件) Then

                                            If gdic設定("適用基準単価").contains("広島県") = True Then
                                                '広島県
                                                If GetBukaNen(dic設定) < 20181001 Then
                                                    If CalcRoundingFront <> 0 Then
                                                        If Split(lstJyokenMeisai(1).選択条件, "[,]").Count > 4 Then
                                                            Dim tanka_Mst As IEnumerable(Of KisoTanka) = clsViewModel.KisoKensaku(Split(lstJyokenMeisai(1).選択条件, "[,]")(4), lstKisotanka, "", dic設定)
                                                            If tanka_Mst.Count = 1 AndAlso tanka_Mst.First.コード.StartsWith("Z") Then
                                                                pTiku = pTiku / CalcRoundingFront
                                                            Else
                                                                pTiku = sk.HasuSyori("四捨五入", 2, pTiku / CalcRoundingFront)
                                                            End If
                                                        Else
                                                            pTiku = sk.HasuSyori("四捨五入", 2, pTiku / CalcRoundingFront) '0.01単位
                                                        End If
                                                    End If
                                                Else
                                                    If Split(lstJyokenMeisai(1).選択条件, "[,]").Count > 4 Then
                                                        Dim tanka_Mst As IEnumerable(Of KisoTanka) = clsViewModel.KisoKensaku(Split(lstJyokenMeisai(1).選択条件, "[,]")(4), lstKisotanka, "", dic設定)
                                                        If tanka_Mst.Count = 1 AndAlso tanka_Mst.First.コード.StartsWith("Z") Then
                                                            pTiku = pTiku * CalcRoundingFront / 100
                                                        Else
                                                            pTiku = sk.HasuSyori("切り捨て", 0, pTiku * CalcRoundingFront / 100) '0.01単位
                                                        End If
                                                    Else
                                                        pTiku = sk.HasuSyori("切り捨て", 0, pTiku * CalcRoundingFront / 100) '0.01単位
                                                    End If
                                                End If

                                            ElseIf dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                                                '川崎市
                                                pTiku = pTiku * CalcRoundingFront

                                            ElseIf gdic設定("適用基準単価") = "横浜市" Then
                                                '横浜市
                                                pTiku = sk.HasuSyori("四捨五入", 2, pTiku * CalcRoundingFront)
                                            ElseIf gblnEH公土研 Then
                                                '機能者講習EXCELの時

                                                ' 2018/02/05 
                                                ''【不具合項目No.②-061】
                                                '東京都案件では個あたりの長さ計算をせず積みあげる為、ヘッダー「Z1_直接入力単価」の記述をカットする

                                                If dicKoseiHosei.ContainsKey("Z1_直接入力単価") Then
                                                    dicKoseiHosei("Z1_直接入力単価") = CStr(pTiku)
                                                Else
                                                    dicKoseiHosei.Add("Z1_直接入力単価", CStr(pTiku))
                                                End If

                                                ' 2018/02/05 /
                                                '2021/11/18 土木工事標準単価表(令和4年度適用)の基準単価を計算する(公共土木工事施工パッケージ適用基準の管理に合わせる)
                                                '施工パッケージでは小数第三位で計算し小数第二位で施工パッケージ明細に出す
                                                If gstr条件_発注者 = "東京都" Then
                                                    If lstJyokenMeisai.Count > 3 AndAlso
                                                           lstJyokenMeisai(2) IsNot Nothing AndAlso
                                                           lstJyokenMeisai(2).タイトル IsNot Nothing AndAlso
                                                           lstJyokenMeisai(2).タイトル.Contains("個当り長さ") = True Then
                                                        blnPipe = True
                                                    Else
                                                        pTiku = pTiku * CalcRoundingFront
                                                    End If

                                                Else
                                                    pTiku = pTiku * CalcRoundingFront
                                                End If
                                            ElseIf gdic設定("適用基準単価") = "神奈川県" AndAlso
                                                GetBukaNen(dic設定) >= 20190401 Then
                                                ' For 神奈川県 at or past the threshold, the price is
                                                ' rounded at 2 places unless the fifth field
                                                ' resolves to exactly one "Z" record. The fallback
                                                ' branch below truncates to an integer under the
                                                ' same exception.
                                                If Split(lstJyokenMeisai(1).選択条件, "[,]").Count > 4 Then
                                                    Dim tanka_Mst As IEnumerable(Of KisoTanka) = clsViewModel.KisoKensaku(Split(lstJyokenMeisai(1).選択条件, "[,]")(4), lstKisotanka, "", dic設定)

                                                    If tanka_Mst.Count = 1 AndAlso tanka_Mst.First.コード.StartsWith("Z") Then
                                                        pTiku = pTiku * CalcRoundingFront
                                                    Else
                                                        pTiku = sk.HasuSyori("四捨五入", 2, pTiku * CalcRoundingFront)
                                                    End If
                                                Else
                                                    pTiku = sk.HasuSyori("四捨五入", 2, pTiku * CalcRoundingFront)
                                                End If
                                            Else
                                                If Split(lstJyokenMeisai(1).選択条件, "[,]").Count > 4 Then
                                                    Dim tanka_Mst As IEnumerable(Of KisoTanka) = clsViewModel.KisoKensaku(Split(lstJyokenMeisai(1).選択条件, "[,]")(4), lstKisotanka, "", dic設定)
                                                    If tanka_Mst.Count = 1 AndAlso tanka_Mst.First.コード.StartsWith("Z") Then
                                                        pTiku = pTiku * CalcRoundingFront
                                                    Else
                                                        pTiku = sk.HasuSyori("切り捨て", 0, pTiku * CalcRoundingFront)
                                                    End If
                                                Else
                                                    pTiku = sk.HasuSyori("切り捨て", 0, pTiku * CalcRoundingFront) '整数位
                                                End If
                                            End If

                                        ElseIf clsViewModel.鉄筋コンクリート台付管_判定(gstr単価表コード, "") = True Then
                                            ' For 鉄筋コンクリート台付管 tables, the reciprocal of the
                                            ' quantity is rounded first by the 実数入力換算端数処理
                                            ' parameter, then multiplied in and truncated. With a
                                            ' quantity of 4, the factor is 0.25, so 1000 becomes
                                            ' 250. A quantity of 0 leaves pTiku unchanged.
                                            If CalcRoundingFront <> 0 Then
                                                Dim dKAZAN_SEKO_RYO_UNIT As Decimal = 0
                                                dKAZAN_SEKO_RYO_UNIT = CalHasuSyoriFromParameterCenter(dic設定, "実数入力換算端数処理", gstr単価表コード, 1 / CalcRoundingFront)

                                                pTiku = sk.HasuSyori("切り捨て", 0, pTiku * dKAZAN_SEKO_RYO_UNIT)
                                            End If
                                        Else
                                            pTiku = pTiku * CalcRoundingFront
                                        End If
                                    Else
                                        pTiku = pTiku * CalcRoundingFront
                                    End If
                                Else
                                    pTiku = pTiku * CalcRoundingFront
                                End If
                            Else

                                ' Per-thousand form. For example, pTiku 3000 with quantity 1,
                                ' BaseK 1000 and Harf 2.35 gives 7.05 before rounding. Before the
                                ' older threshold the result is truncated at 2 places. Later, the
                                ' label from GetHasusyoriForRobanzai picks the rounding, and
                                ' unknown labels truncate to an integer.
                                pTiku = (pTiku * CalcRoundingFront / BaseK) * Harf

                                If dic設定.ContainsKey("路盤材端数処理") = True AndAlso
                                    String.IsNullOrWhiteSpace(dic設定("路盤材端数処理")) = False Then
                                    rounding = dic設定("路盤材端数処理")
                                Else
                                    rounding = ""
                                End If

                                If GetBukaNen(dic設定) < 20181001 Then
                                    pTiku = sk.HasuSyori("切り捨て", 2, pTiku)
                                Else
                                    Select Case GetHasusyoriForRobanzai(rounding, "", GetBukaNen(dic設定))
                                        Case "小数第3位切り捨て", "小数第３位切り捨て", "小数3位切り捨て", "小数３位切り捨て", "広島県農林"
                                            pTiku = sk.HasuSyori("切り捨て", 2, pTiku)
                                        Case "小数第1位四捨五入", "小数1位四捨五入"
                                            pTiku = sk.HasuSyori("四捨五入", 0, pTiku)
                                        Case "小数第1位切り捨て", "小数1位切り捨て"
                                            pTiku = sk.HasuSyori("切り捨て", 0, pTiku)
                                        Case Else
                                            pTiku = sk.HasuSyori("切り捨て", 0, pTiku)
                                    End Select
                                End If
                            End If
                        End If

                        '基準単価の端数処理
                        If BaseK = 1 Then
                            ' In the BaseK=1 case the base price is multiplied by its entered
                            ' quantity. The only exception is when blnPipe is set with a nonzero
                            ' quantity, because that case applies the quantity ratio inside
                            ' HoseiT.
                            If CalcRoundingFrontBasic = 0 OrElse blnPipe = False Then
                                Tanka = Tanka * CalcRoundingFrontBasic
                            End If
                        Else
                            ' Applies the same per-thousand scaling to the base price. Its
                            ' rounding comes from 路盤材基準単価端数処理 when that is set. An unset value
                            ' uses date bands that alternate between 2 places and integer. An
                            ' unrecognised label is logged to the file log and then falls back to
                            ' the same date bands.
                            Tanka = (Tanka * CalcRoundingFrontBasic / BaseK) * Harf

                            If dic設定.ContainsKey("路盤材基準単価端数処理") AndAlso
                                String.IsNullOrWhiteSpace(CStr(dic設定("路盤材基準単価端数処理"))) = False Then
                                hasuSyori = GetHasusyoriForRobanzai(CStr(dic設定("路盤材基準単価端数処理")), "", GetBukaNen(dic設定))
                            Else
                                hasuSyori = String.Empty
                            End If

                            If String.IsNullOrEmpty(hasuSyori) Then
                                Select Case GetBukaNen(dic設定)
                                    Case Is < 20181001
                                        Tanka = sk.HasuSyori("切り捨て", 2, Tanka)
                                    Case Is < 20190401
                                        Tanka = sk.HasuSyori("切り捨て", 0, Tanka)
                                    Case Is < 20200401
                                        Tanka = sk.HasuSyori("切り捨て", 2, Tanka)
                                    Case Else
                                        Tanka = sk.HasuSyori("切り捨て", 0, Tanka)
                                End Select
                            Else
                                Select Case hasuSyori
                                    Case "小数第3位切り捨て", "小数第３位切り捨て", "小数3位切り捨て", "小数３位切り捨て"
                                        Tanka = sk.HasuSyori("切り捨て", 2, Tanka)
                                    Case "小数第3位四捨五入", "小数第３位四捨五入", "小数3位四捨五入", "小数３位四捨五入"
                                        Tanka = sk.HasuSyori("四捨五入", 2, Tanka)
                                    Case "小数第1位四捨五入", "小数1位四捨五入"
                                        Tanka = sk.HasuSyori("四捨五入", 0, Tanka)
                                    Case "小数第1位切り捨て", "小数1位切り捨て"
                                        Tanka = sk.HasuSyori("切り捨て", 0, Tanka)
                                    Case Else
                                        If myFilelog IsNot Nothing Then
                                            myFilelog.Append("未対応の路盤材基準単価端数処理:" & hasuSyori, EventLogEntryType.Warning, 1)
                                        End If
                                        Select Case GetBukaNen(dic設定)
                                            Case Is < 20181001
                                                Tanka = sk.HasuSyori("切り捨て", 2, Tanka)
                                            Case Is < 20190401
                                                Tanka = sk.HasuSyori("切り捨て", 0, Tanka)
                                            Case Is < 20200401
                                                Tanka = sk.HasuSyori("切り捨て", 2, Tanka)
                                            Case Else
                                                Tanka = sk.HasuSyori("切り捨て", 0, Tanka)
                                        End Select
                                End Select
                            End If
                        End If

                        ' A base price of 0 makes the item amount "0". This also keeps the formula
                        ' below from dividing by Tanka.
                        If Tanka = 0 Then
                            HoseiT = "0"
                        Else
                            Dim dupGencode As String = ""
                            ' dupGencode is the item's SPKijyun_Code, or empty when dicCode lacks
                            ' the item. Each 判定 method gets it with the table code and the item
                            ' key, and a correction applies only when the returned text contains
                            ' that correction's name.
                            If dicCode.ContainsKey(kvp.Key.Substring(0, 2)) Then
                                dupGencode = skData.PrmGet(skData.PrmGet(dicCode(kvp.Key.Substring(0, 2)), "M900", vbTab), "SPKijyun_Code")
                            End If

                            '施工量補正
                            Dim dup施工量補正 As Decimal = 1
                            If clsViewModel.Hosei施工量補正_hantei(gstr単価表コード, dupGencode, kvp.Key, dic設定).Contains("施工量補正") Then
                                ' A stored 施工量補正 of 0 is replaced by 1 so that dividing by it
                                ' cannot fail. The value used is also recorded per item under a
                                ' key such as "Z1_施工量補正".
                                dup施工量補正 = CDec(dicKoseiHosei("施工量補正"))
                                If dup施工量補正 = 0 Then
                                    dup施工量補正 = 1
                                End If

                                If dicKoseiHosei.ContainsKey(kvp.Key & "_施工量補正") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_施工量補正") = dup施工量補正.ToString
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_施工量補正", dup施工量補正.ToString)
                                End If
                            End If

                            '締固め密度補正
                            Dim dup締固め密度 As Decimal = 1
                            ' The flag settings are read with the indexer, so 締固め密度補正自動設定機能使用フラグ
                            ' and the other flags below must exist in dic設定. The compaction factor
                            ' changes from 1 only when 締固め密度補正計算 returns numeric text.
                            If clsViewModel.Hosei締固め密度補正_判定_hantei(gstr単価表コード, dupGencode, kvp.Key, CStr(dic設定("締固め密度補正自動設定機能使用フラグ"))).Contains("締固め密度補正") Then

                                If dicKoseiHosei.ContainsKey(kvp.Key & "_締固め密度補正") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_締固め密度補正") = dicKoseiHosei("締固め密度補正")
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_締固め密度補正", dicKoseiHosei("締固め密度補正"))
                                End If

                                Dim dupStr As String = dicKoseiHosei("締固め密度補正")
                                Dim retStr As String = clsViewModel.締固め密度補正計算(dupStr, 0, 0) '2011/11/11
                                If IsNumeric(retStr) = True Then
                                    dup締固め密度 = CDec(retStr)
                                End If
                            End If

                            '厚み補正
                            Dim dup厚み補正 As Decimal = 1
                            If clsViewModel.Hosei厚み補正_判定_hantei(gstr単価表コード, dupGencode, kvp.Key, CStr(dic設定("厚み補正自動設定機能使用フラグ"))).Contains("厚み補正") Then
                                If dicKoseiHosei.ContainsKey(kvp.Key & "_厚み補正") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_厚み補正") = dicKoseiHosei("厚み補正")
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_厚み補正", dicKoseiHosei("厚み補正"))
                                End If

                                Dim dupStr As String = dicKoseiHosei("厚み補正")
                                Dim retStr As String = clsViewModel.厚み補正計算(dupStr, 0, 0) '2011/11/11
                                If IsNumeric(retStr) = True Then
                                    dup厚み補正 = CDec(retStr)
                                End If
                            End If

                            '2019/01/07 【仕様変更】 H2012課題No.022
                            '瀝青材散布量補正
                            Dim dup瀝青材散布量補正 As Decimal = 1
                            ' The spread correction is used only when the stored value is numeric.
                            ' A blank value from the earlier search leaves the factor at 1.
                            If clsViewModel.Hosei散布量補正_判定_hantei(gstr単価表コード, dupGencode, kvp.Key, CStr(dic設定("瀝青材散布量補正自動設定機能使用フラグ"))).Contains("散布量補正") Then
                                If IsNumeric(dicKoseiHosei("散布量補正")) = True Then
                                    dup瀝青材散布量補正 = CDec(dicKoseiHosei("散布量補正"))
                                    If dicKoseiHosei.ContainsKey(kvp.Key & "_散布量補正") Then
                                        dicKoseiHosei(kvp.Key.Substring(0, 2) & "_散布量補正") = dup瀝青材散布量補正.ToString
                                    Else
                                        dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_散布量補正", dup瀝青材散布量補正.ToString)
                                    End If
                                End If
                            End If

                            '単価係数
                            Dim tankaKEISU As Decimal = 1
                            Dim KEISU_kiso As Decimal = 1
                            '2020/10/13
                            If dicKoseiHosei.ContainsKey("単価係数") AndAlso IsNumeric(skData.PrmGet(dicKoseiHosei("単価係数"), kvp.Key.Substring(0, 2))) = True Then
                                tankaKEISU = CDec(skData.PrmGet(dicKoseiHosei("単価係数"), kvp.Key.Substring(0, 2)))
                                If dicKoseiHosei.ContainsKey(kvp.Key & "_単価係数") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_単価係数") = tankaKEISU.ToString
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_単価係数", tankaKEISU.ToString)
                                End If
                            End If

                            '基準単価係数
                            If dicKoseiHosei.ContainsKey("基準単価係数") AndAlso IsNumeric(skData.PrmGet(dicKoseiHosei("基準単価係数"), kvp.Key.Substring(0, 2))) = True Then
                                KEISU_kiso = CDec(skData.PrmGet(dicKoseiHosei("基準単価係数"), kvp.Key.Substring(0, 2)))

                                If dicKoseiHosei.ContainsKey(kvp.Key & "_基準単価係数") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_基準単価係数") = KEISU_kiso.ToString
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_基準単価係数", KEISU_kiso.ToString)
                                End If
                            End If

                            '乳剤補正
                            Dim dup乳剤補正 As Decimal = 1

                            If clsViewModel.Hosei乳剤補正_判定_hantei(gstr単価表コード, dupGencode, kvp.Key, CStr(dic設定("瀝青材乳剤補正自動設定機能使用フラグ"))).Contains("乳剤補正") Then
                                If IsNumeric(dicKoseiHosei("乳剤補正")) = True Then
                                    dup乳剤補正 = CDec(dicKoseiHosei("乳剤補正"))
                                    If dicKoseiHosei.ContainsKey(kvp.Key & "_乳剤補正") Then
                                        dicKoseiHosei(kvp.Key.Substring(0, 2) & "_乳剤補正") = dup乳剤補正.ToString
                                    Else
                                        dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_乳剤補正", dup乳剤補正.ToString)
                                    End If
                                End If
                            End If

                            '2019/04/19
                            '全明細補正
                            Dim dic全明細補正 As Decimal = 1
                            ' When a 全明細補正 marker value was found, it is converted with CDec. Text
                            ' that is not numeric throws, and the Catch block returns False.
                            If String.IsNullOrWhiteSpace(全明細補正属性値) = False Then
                                dic全明細補正 = CDec(dicKoseiHosei("全明細補正"))
                                If dicKoseiHosei.ContainsKey(kvp.Key & "_全明細補正") Then
                                    dicKoseiHosei(kvp.Key.Substring(0, 2) & "_全明細補正") = dic全明細補正.ToString
                                Else
                                    dicKoseiHosei.Add(kvp.Key.Substring(0, 2) & "_全明細補正", dic全明細補正.ToString)
                                End If
                            End If

                            '20201006
                            If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                                '単価表明細　１．数量(分子)
                                Dim SU_bunsi As String = sk.cal_除算(kiso.ToString, "100", 31)

                                '単価表明細　１．数量(分母)
                                Dim SU_bunbo As String = sk.cal_除算(pTiku.ToString, Tanka.ToString, 31)

                                ' The 川崎市 form applies only the ratio, the price quotient and the
                                ' reciprocal of the stored 施工量補正. Each is rounded to 30 places.
                                ' The other corrections are not included here.
                                Dim SU_sekouryoHOSEI As String = sk.cal_除算("1", dicKoseiHosei("施工量補正"), 31)

                                SU_bunsi = sk.cal_端数処理("", SU_bunsi, 30)
                                SU_bunbo = sk.cal_端数処理("", SU_bunbo, 30)
                                SU_sekouryoHOSEI = sk.cal_端数処理("", SU_sekouryoHOSEI, 30)

                                HoseiT = sk.cal_乗算(SU_bunsi, SU_bunbo, 31)
                                HoseiT = sk.cal_乗算(HoseiT, SU_sekouryoHOSEI, 31)
                                HoseiT = sk.cal_端数処理("", HoseiT, 30)

                            Else
                                If blnPipe = True AndAlso CalcRoundingFrontBasic <> 0 AndAlso CalcRoundingFront <> 0 Then
                                    '施工パッケージ出力時、補正数量が出力された場合、再度、掛け算の必要な条件は、
                                    '全て選択条件出力設定がなされていて補正数量を掛けない状態である
                                    HoseiT = CStr(
                                            kiso / 100 * pTiku / Tanka * 1 / dup施工量補正 * dup締固め密度 * dup厚み補正 * dup瀝青材散布量補正 * dup乳剤補正 * dic全明細補正 * (tankaKEISU / KEISU_kiso) * (CalcRoundingFrontBasic / CalcRoundingFront)
                                            )
                                Else
                                    ' For example, an item ratio of 20 with pTiku 11000, Tanka
                                    ' 10000 and every correction at 1 gives 20/100*1.1 = 0.22.
                                    ' That is the item's share of the standard price at local
                                    ' prices.
                                    HoseiT = CStr(
                                            kiso / 100 * pTiku / Tanka * 1 / dup施工量補正 * dup締固め密度 * dup厚み補正 * dup瀝青材散布量補正 * dup乳剤補正 * dic全明細補正 * (tankaKEISU / KEISU_kiso)
                                            )
                                End If
                            End If

                            'hasusyori add 2014/10/29
                            If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "広島市" Then
                                ' Only in the 広島市 setting is the item amount rounded to 5 places
                                ' with cal_端数処理.
                                HoseiT = sk.cal_端数処理("", HoseiT, 5)
                            End If

                            'hasusyori add 2014/10/29 End

                        End If


                        ' These three Add calls throw if the keys already exist, so dicKoseiHosei
                        ' must not already hold "Z1T", "Z1T_2" or "Z1" for the item.
                        Call dicKoseiHosei.Add(Mid(kvp.Key, 1, 2) & "T", Tanka.ToString) '単価
                        Call dicKoseiHosei.Add(Mid(kvp.Key, 1, 2) & "T_2", pTiku.ToString) '地区単価
                        Call dicKoseiHosei.Add(Mid(kvp.Key, 1, 2), HoseiT) '金額

                    Else
                        '見つからなかったときの仮の処理
                        Call dicKoseiHosei.Add(Mid(kvp.Key, 1, 2), CStr(0))
                    End If
                End If
            Next kvp ' 係数補正のディクショナリ 

            ' ***端数処理 ***

            'kiso・補正は公式通りの端数処理をすれば、表示値と同じものに丸まる
            'tanka・基準tankaは統一していると四捨五入しても切り捨てしても、理論上大差なし


            'H25.3 追加『施工パッケージ計算書と単価表の端数処理が違う』対応
            '表示数値にあわせた積上げを行う

            'kiso（補正は公式通りの端数処理をすると表示とあう）

            Dim KPAKI As String = dicKoseiHosei("K")
            ' These read the component totals written in the first branch of the loop. Each exists
            ' because dicKoseiKijyun, as HensuKeisan builds it, always contains Kr, Rr, Zr and Sr.
            Dim RPAKI As String = dicKoseiHosei("R")

            Dim ZPAKI As String = dicKoseiHosei("Z")
            Dim SPAKI As String = dicKoseiHosei("S")

            Dim Kiso_Kr As Decimal = dicKoseiKijyun("Kr")
            Dim Kiso_Rr As Decimal = dicKoseiKijyun("Rr")

            Dim Kiso_Zr As Decimal = dicKoseiKijyun("Zr")
            Dim Kiso_Sr As Decimal = dicKoseiKijyun("Sr")

            ' P is the standard price from the first condition's Standard_price, or 0 when that
            ' value was not numeric.
            Dim Kiso_P As Decimal = dicKoseiKijyun("P")

            'tanka（基準tankaは統一していると四捨五入しても切り捨てしても、理論上大差なし）
            'tanka（基準tantaは統一した判定を追加）

            Dim TankaZ As Decimal = 0
            If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数5位止め6位四捨五入" Then
                ' TankaZ is the share not covered by the four components. With Kr 20, Rr 30, Zr 40
                ' and Sr 5, it is (100-95)/100 = 0.05.
                TankaZ = sk.HasuSyori("四捨五入", 5, (100 - Kiso_Kr - Kiso_Rr - Kiso_Zr - Kiso_Sr) / 100)
            ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数6位止め7位切り上げ" Then
                TankaZ = sk.HasuSyori("切り上げ", 6, (100 - Kiso_Kr - Kiso_Rr - Kiso_Zr - Kiso_Sr) / 100)
            Else
                TankaZ = (100 - Kiso_Kr - Kiso_Rr - Kiso_Zr - Kiso_Sr) / 100
            End If

            Dim Kotei1 As String = ""
            If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                Dim Ksum = sk.cal_足算(KPAKI, RPAKI, 31)
                Dim ZSsum = sk.cal_足算(ZPAKI, SPAKI, 31)
                Dim sumTotal = sk.cal_足算(Ksum, ZSsum, 31)
                Dim sumTanka = sk.cal_足算(sumTotal, TankaZ.ToString, 31)

                Kotei1 = sk.cal_乗算(Kiso_P.ToString, sumTanka, 31)
            Else
                ' Kotei1 is P times the sum of the four component totals plus TankaZ. With P 10000
                ' and totals 0.2, 0.3, 0.4 and 0.05 plus 0.05, it is 10000.
                Kotei1 = (Kiso_P * (CDec(KPAKI) + CDec(RPAKI) + CDec(ZPAKI) + CDec(SPAKI) + TankaZ)).ToString
            End If

            'hasusyori add 2014/10/29
            If dic設定.ContainsKey("施工パッケージ計算ブロック端数処理") AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市_簡易" Then

                Dim dupkiso As Decimal = Kiso_P

                Dim dupsum As Decimal = CDec(KPAKI) + CDec(RPAKI) + CDec(ZPAKI) + CDec(SPAKI) + TankaZ

                ' Int floors its argument. The sum is floored at 10 decimal places, and the
                ' product with P is floored at 6. This check does not require 最終計算, so it replaces
                ' any Kotei1 computed above whenever the setting is "川崎市_簡易".
                Kotei1 = (Int(dupkiso * Int(dupsum * 10000000000D) / 10000000000D * 1000000) / 1000000).ToString

            End If
            'hasusyori add 2014/10/29 ここまで

            dicKoseiHosei.Add("P_2_端数処理前", Kotei1)

            Dim dup支給品S As String = "0"

            ' dicCode is iterated through a copy because the loop assigns dicCode entries. For
            ' each 単価表明細 row, a numeric 施工パッケージ明細金額 restores 単価 from 比較単価. The matching dicCode
            ' entry then has its 施工パッケージ明細金額 emptied, so the next pass writes fresh values.
            Dim _dicT400 As New Dictionary(Of String, String)
            _dic.dicCopy(_dicT400, dicCode)
            For Each row As Tankahyou_Meisai In lstTankahyoMeisai
                Dim KEY = skData.PrmGet(row.M900, "SPkubun")

                If IsNumeric(skData.PrmGet(row.M900, "施工パッケージ明細金額")) = True Then
                    row.単価 = row.比較単価
                End If

                For Each row_code As KeyValuePair(Of String, String) In _dicT400
                    Dim code_M900 As String = skData.PrmGet(row_code.Value, "M900", vbTab)
                    If KEY = skData.PrmGet(code_M900, "SPKubun") Then
                        code_M900 = skData.PrmSet(code_M900, "施工パッケージ明細金額=")
                        dicCode(row_code.Key) = skData.PrmSet(row_code.Value, "M900=" & code_M900, vbTab)
                        Exit For
                    End If
                Next
            Next

            ' A row is recalculated only when its SPkubun is a key in dicAtaiKijyun, its
            ' 施工パッケージ明細集計 contains "する", and its SPT_2 is numeric and nonzero.
            For Each meisai As Tankahyou_Meisai In lstTankahyoMeisai
                Dim tanka費kubun As String = skData.PrmGet(meisai.M900, "SPkubun")
                If dicAtaiKijyun.ContainsKey(tanka費kubun) Then
                    If skData.PrmGet(meisai.M900, "施工パッケージ明細集計").Contains("する") = True Then
                        If IsNumeric(skData.PrmGet(meisai.M900, "SPT_2")) = True AndAlso CDec(skData.PrmGet(meisai.M900, "SPT_2")) <> 0 Then 'add 2014/03/15 仕様変更

                            Dim kiso As Decimal = dicAtaiKijyun(tanka費kubun)

                            '単価表金額の集計をする
                            Dim 当初地区価格 As Decimal = 0
                            If IsNumeric(skData.PrmGet(meisai.M900, "SPT_2")) = True Then 'add 2014/06/24
                                当初地区価格 = CDec(skData.PrmGet(meisai.M900, "SPT_2"))
                            Else
                                当初地区価格 = dicAtaiTiku(tanka費kubun)
                            End If

                            ' 補正基準 is the item's ratio, for example "Z1r". The indexer throws if
                            ' dicKoseiKijyun lacks it.
                            Dim 補正基準 As Decimal = dicKoseiKijyun(tanka費kubun & "r")
                            Dim tmp策定単価 As Decimal = 1
                            Dim 補正地区価格 As String = skData.PrmGet(meisai.M900, "SPT_2") 'add 2014/03/15 '施工パッケージ明細単価
                            Dim 比較用単価 As Decimal = meisai.単価

                            Dim hosei単価 As String, 土木施工単価_自動積上げ_新単価_hasusyori_return As String

                            ' The comparison price comes, in order of preference, from the 見積単価 or
                            ' 直接単価入力 entry when spTanka names it and it is numeric. Under
                            ' gblnEH公土研 it comes from C014元 or C014. Otherwise it comes from C014,
                            ' always through Cal_M014.
                            If skData.PrmGet(meisai.M900, "spTanka") = "見積単価" AndAlso IsNumeric(skData.PrmGet(meisai.M900, "見積単価")) = True Then
                                比較用単価 = Cal_M014("", CDec(skData.PrmGet(meisai.M900, "見積単価")), meisai.M900, dic設定, meisai.A001)

                            ElseIf skData.PrmGet(meisai.M900, "spTanka") = "直接単価入力" AndAlso IsNumeric(skData.PrmGet(meisai.M900, "直接単価入力")) = True Then
                                比較用単価 = Cal_M014(skData.PrmGet(meisai.M900, "直接単価入力"), meisai.C014, meisai.M900, dic設定, meisai.A001)

                            ElseIf gblnEH公土研 Then
                                'EXCEL用地区単価のM014処理
                                If skData.PrmGet(meisai.M900, "SPKijyun_Code").StartsWith("B") Then '資材単価以外は地区単価

                                    Dim dupC014moy As String = skData.PrmGet(meisai.M900, "C014元")
                                    Dim dupC014 As Decimal = -1

                                    If meisai.A001.StartsWith("B") Then
                                        'メタル
                                        If Decimal.TryParse(dupC014moy, dupC014) = True Then
                                            'EXCELの中の地区単価を元へ 資材単価以外は地区単価 元0は掛け算無し
                                            比較用単価 = Cal_M014("", dupC014, meisai.M900, dic設定, meisai.A001)
                                        Else
                                            比較用単価 = Cal_M014("", meisai.C014, meisai.M900, dic設定, meisai.A001)
                                        End If
                                    Else
                                        'エクセル
                                        If Decimal.TryParse(dupC014moy, dupC014) = True Then
                                            'EXCELの中の地区単価を元へ 資材単価以外は地区単価 元0は掛け算無し
                                            比較用単価 = Cal_M014("", dupC014, meisai.M900, dic設定, meisai.A001)
                                        Else
                                            If IsNumeric(meisai.M014) = True AndAlso meisai.C014 = 0 Then 'EXCEL運賃はM014
                                                比較用単価 = Cal_M014(meisai.M014, meisai.C014, meisai.M900, dic設定, meisai.A001)
                                            Else
                                                比較用単価 = Cal_M014("", meisai.C014, meisai.M900, dic設定, meisai.A001)
                                            End If

                                        End If

                                    End If

                                Else
                                    '資材単価
                                    '単価表明細　千円単価の計算
                                    比較用単価 = Cal_M014("", meisai.C014, meisai.M900, dic設定, meisai.A001)
                                End If

                            Else '運賃M014対応
                                比較用単価 = Cal_M014("", meisai.C014, meisai.M900, dic設定, meisai.A001)
                            End If

                            If IsNumeric(補正地区価格) = True And 比較用単価 <> 0 Then
                                ' tmp策定単価 compares the detail price with the comparison price. It
                                ' stays 1 when the comparison price is 0, and it is forced to 1
                                ' for 歩車道境界ブロック and 鉄筋コンクリート台付管 tables.
                                tmp策定単価 = CDec(補正地区価格) / 比較用単価

                                '施工パッケージでは歩掛比率でなく整数の割当になるためセット
                                If clsViewModel.歩車道境界ブロック_判定(gstr単価表コード, lstJyokenMeisai) OrElse clsViewModel.鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                                    tmp策定単価 = 1
                                End If
                            End If

                            ' The new amount is P × ratio/100 × (当初地区価格/kiso) / tmp策定単価. With P
                            ' 10000, Z1r 40, 当初地区価格 5000, kiso 4000 and tmp策定単価 1.25, it is
                            ' 10000*0.4*1.25/1.25 = 5000.
                            If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                                土木施工単価_自動積上げ_新単価_hasusyori_return = sk.cal_乗算(Kiso_P.ToString, sk.cal_乗算((補正基準 / 100).ToString, sk.cal_除算((当初地区価格 / tmp策定単価).ToString, kiso.ToString, 31), 31), 31)
                            ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数5位止め6位四捨五入" Then
                                土木施工単価_自動積上げ_新単価_hasusyori_return = CStr(sk.HasuSyori("四捨五入", 5, (補正基準 / 100) * (当初地区価格 / kiso) / tmp策定単価))
                                土木施工単価_自動積上げ_新単価_hasusyori_return = (Kiso_P * CDec(土木施工単価_自動積上げ_新単価_hasusyori_return)).ToString

                            ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "小数6位止め7位切り上げ" Then
                                土木施工単価_自動積上げ_新単価_hasusyori_return = CStr(sk.HasuSyori("切り上げ", 6, (補正基準 / 100) * (当初地区価格 / kiso) / tmp策定単価))
                                土木施工単価_自動積上げ_新単価_hasusyori_return = (Kiso_P * CDec(土木施工単価_自動積上げ_新単価_hasusyori_return)).ToString
                            Else
                                土木施工単価_自動積上げ_新単価_hasusyori_return = (Kiso_P * (補正基準 / 100) * (当初地区価格 / kiso) / tmp策定単価).ToString
                            End If

                            hosei単価 = "0"

                            ' Appending "." ensures IndexOf(".") below counts the integer digits
                            ' even for whole numbers.
                            If Not 土木施工単価_自動積上げ_新単価_hasusyori_return.Contains(".") Then
                                土木施工単価_自動積上げ_新単価_hasusyori_return &= "."
                            End If

                            '20200902 神奈川県対応 start
                            '支給品計算方法関する機能使用フラグ = 神奈川県仕様
                            If IsNumeric(土木施工単価_自動積上げ_新単価_hasusyori_return) = True AndAlso CDec(土木施工単価_自動積上げ_新単価_hasusyori_return) <> 0 _
                                AndAlso dic設定("支給品計算方法関する機能使用フラグ") = "神奈川県仕様" Then
                                '最後に計算した施工パッケージ明細単価を支給品として計上する
                                hosei単価 = sk.Santeitani_Keisan(1, CDec(土木施工単価_自動積上げ_新単価_hasusyori_return), gdicKeisan("keisan_4"), gdicKeisan("keisan_5"), gdicKeisan("keisan_6"), gdicKeisan("keisan_26"), gdicKeisan("keisan_27"), gdicKeisan("keisan_28")).ToString
                                '数量の端数処理
                                hosei単価 = sk.HasuSyori("切り捨て", 2, CDec(hosei単価)).ToString  '切り捨て(詳細版下と違う）
                            Else

                                ' The number of decimal places kept shrinks as the amount grows.
                                ' "5000." has four integer digits and keeps 0 places, "123.456"
                                ' keeps 1, and "45.678" keeps 2. All use cal_端数処理 in its
                                ' empty-mode form.
                                If 土木施工単価_自動積上げ_新単価_hasusyori_return.IndexOf(".") >= 4 Then
                                    hosei単価 = sk.cal_端数処理("", 土木施工単価_自動積上げ_新単価_hasusyori_return, 0)
                                ElseIf 土木施工単価_自動積上げ_新単価_hasusyori_return.IndexOf(".") = 3 Then
                                    hosei単価 = sk.cal_端数処理("", 土木施工単価_自動積上げ_新単価_hasusyori_return, 1)
                                Else
                                    hosei単価 = sk.cal_端数処理("", 土木施工単価_自動積上げ_新単価_hasusyori_return, 2)
                                End If
                            End If

                            ' The rounded amount is written to the row's M900, to dicCode for the
                            ' item, and to the first gdicT040 entry with the same SPKubun.
                            ' gdicT040 is iterated through a copy. The dicCode indexer throws if
                            ' the item key is missing.
                            meisai.M900 = skData.PrmSet(meisai.M900, "施工パッケージ明細金額=" & hosei単価)

                            dicCode(tanka費kubun) = skData.PrmSet(dicCode(tanka費kubun), "施工パッケージ明細金額=" & hosei単価)

                            Dim _dicTanka As New Dictionary(Of String, String)
                            Dim wk_SPkubun As String = tanka費kubun
                            _dic.dicCopy(_dicTanka, gdicT040)

                            For Each row As KeyValuePair(Of String, String) In _dicTanka
                                Dim code_M900 As String = skData.PrmGet(row.Value, "M900", vbTab)

                                If wk_SPkubun = skData.PrmGet(code_M900, "SPKubun") Then
                                    'T040にも追記
                                    code_M900 = skData.PrmSet(code_M900, "施工パッケージ明細金額=" & hosei単価)
                                    gdicT040(row.Key) = skData.PrmSet(row.Value, "M900=" & code_M900, vbTab)
                                    Exit For
                                End If
                            Next

                            ' Rows whose 明細ユーザー集計区分 contains "支給" add to the supplied-goods total.
                            ' Under 神奈川県仕様 the rounded hosei単価 is added. Under 川崎市 the unrounded
                            ' amount is added as a string, and elsewhere it is added as a Decimal.
                            If gstr支給品費設定.Contains("支給品費") Then
                                If skData.PrmGet(meisai.M900, "明細ユーザー集計区分").Contains("支給") Then
                                    'add 2019/12/09
                                    If dic設定("支給品計算方法関する機能使用フラグ") = "神奈川県仕様" Then
                                        dup支給品S = (CDec(dup支給品S) + CDec(hosei単価)).ToString
                                        '/add 2019/12/09

                                    ElseIf (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                                        dup支給品S = sk.cal_足算(dup支給品S, 土木施工単価_自動積上げ_新単価_hasusyori_return, 31)
                                    Else
                                        dup支給品S = (CDec(dup支給品S) + CDec(土木施工単価_自動積上げ_新単価_hasusyori_return)).ToString
                                    End If


                                End If
                            End If
                        End If
                    End If
                End If
            Next

            '支給品の端数処理
            If IsNumeric(dup支給品S) = True AndAlso gstr支給品費設定.Contains("支給品費") AndAlso CDec(dup支給品S) > 0 AndAlso dic設定("支給品計算方法関する機能使用フラグ") <> "神奈川県仕様" Then
                ' Outside 神奈川県仕様, a positive supplied-goods total is subtracted from Kotei1 before
                ' the unit rounding. Under 神奈川県仕様, the total is truncated to an integer and
                ' subtracted from Kotei2 afterwards. The two conditions exclude each other, so the
                ' _合計 key is added at most once.
                If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                    Kotei1 = sk.cal_減算(Kotei1, dup支給品S, 31)
                Else
                    Kotei1 = (CDec(Kotei1) - CDbl(dup支給品S)).ToString
                End If

                dicKoseiHosei.Add("施工パッケージ明細金額_合計", dup支給品S)
            End If

            Dim Kotei2 As Decimal
            ' Kotei2 is the final package amount. 川崎市 rounds it to an integer with cal_端数処理. Every
            ' other setting passes it through Santeitani_Keisan with the keisan_4 to keisan_6 and
            ' keisan_26 to keisan_28 entries of gdicKeisan.
            If (dic設定("最終計算") = "True" AndAlso dic設定.ContainsKey("施工パッケージ計算ブロック端数処理")) AndAlso dic設定("施工パッケージ計算ブロック端数処理") = "川崎市" Then
                Kotei2 = CDec(sk.cal_端数処理("", Kotei1, 0))
            Else
                Kotei2 = sk.Santeitani_Keisan(1, CDec(Kotei1), gdicKeisan("keisan_4"), gdicKeisan("keisan_5"), gdicKeisan("keisan_6"), gdicKeisan("keisan_26"), gdicKeisan("keisan_27"), gdicKeisan("keisan_28"))
            End If

            If IsNumeric(dup支給品S) = True AndAlso gstr支給品費設定.Contains("支給品費") AndAlso CDec(dup支給品S) > 0 AndAlso dic設定("支給品計算方法関する機能使用フラグ") = "神奈川県仕様" Then
                dup支給品S = CStr(sk.HasuSyori("切り捨て", 0, CDec(dup支給品S)))
                Kotei2 = Kotei2 - CDbl(dup支給品S)
                dicKoseiHosei.Add("施工パッケージ明細金額_合計", dup支給品S)
            End If

            If IsNumeric(dup支給品S) = True AndAlso gstr支給品費設定.Contains("支給品費") AndAlso CDec(dup支給品S) > 0 Then
                ' When any supplied goods were deducted, the remaining amount is rounded up to an
                ' integer.
                Kotei2 = CDec(sk.cal_端数処理("切り上げ", Kotei2.ToString, 0))
            End If

            ' Runs only after every item, component and total entry has been written to
            ' dicKoseiHosei, and receives the final amount together with the component totals and
            ' ratios.
            Call HensuKeisan_Cal_Sub(Kotei2, dicKoseiKijyun, dicKoseiHosei, Kiso_P, KPAKI, RPAKI, ZPAKI, SPAKI, Kiso_Kr, Kiso_Rr, Kiso_Zr, Kiso_Sr)

            Return True

        Catch ex As Exception
            ' The error is written to both the event log and the file log as a warning before the
            ' message box. The False result makes HensuKeisan return False as well.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Call MessageBox.Show("HensuKeisan_Cal に失敗しました。" & ex.Message)
            Return False
        End Try

    End Function

End Class
