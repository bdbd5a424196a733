' Works out figures for the unit-price table inside the partial H2_ViewModelClass. One routine
' forces a 1ヶ月未満 or 1ヶ月以上 phrase into a spec string, based on the M900 setting 賃料長期補正. A second
' settles the 見積単価 for one detail row from a learned value, the stored recalculation price or a
' calculator dialog. A third spreads a base amount over rows whose SPkubun contains Xr. Settings
' travel as key=value strings read and written with SkStringData.PrmGet and PrmSet, and detail
' records use tab separators. The price routine reads and updates the shared gdicGakusyu, so each
' accepted price changes what later calls for the same work code do.
Option Strict Off
Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkClassExtentions
Imports SkClasses.SkConstants
Imports SkClasses.SkStringManipulation
Imports SkClasses.SkWPFManipulation
Imports SkClasses.WPF
Imports SkClasses.WPF.SkDBTextBox
Imports SkClasses.WPF.SkDBDateTextBox
Imports SkClasses.WPF.SkYMTextBox
Imports SkClasses.WPF.SkYMDTextBox
Imports SkClasses.WPF.Calculator
Imports System.Windows.Forms


Partial Public Class H2_ViewModelClass

#Region "変数"

#End Region

#Region "コマンド"

#End Region

    '----------------------------------------------------------------------------------
    '
    ' Routine part for report
    '
    '----------------------------------------------------------------------------------
#Region "単価表作成"

    ''' <summary>
    ''' 規格に賃料長期補正（1ヶ月未満／1ヶ月以上）の設定を反映する
    ''' </summary>
    Public Function 規格編集_賃料長期補正(ByVal strkikaku As String, ByVal strM900 As String) As String
        Try
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            ' When the 賃料長期補正 setting is blank or missing, nothing changes: the spec comes back as
            ' given, or as "" if it is Nothing.
            If Not String.IsNullOrWhiteSpace(sk.PrmGet(strM900, "賃料長期補正")) Then
                '単価表作成の条件設定を読み込む
                Dim sk1 As String = sk.PrmGet(strM900, "賃料長期補正")
                Dim skitems() As String = Split(sk1, ",")
                ' Only the second comma field is compared, so "x,賃料長期補正_なし" selects the なし branch;
                ' a value with no comma is compared whole, and any other value leaves the spec
                ' untouched.
                If skitems.Count > 1 Then sk1 = skitems(1)
                ' なし forces the short-term wording: "A_1ヶ月以上" becomes "A_1ヶ月未満", and "A" with
                ' neither phrase becomes "A_1ヶ月未満".
                If sk1 = "賃料長期補正_なし" Then
                    If strkikaku.Contains("1ヶ月以上") Then
                        strkikaku = sk.skReplace(strkikaku, "1ヶ月以上", "1ヶ月未満")
                    Else
                        If Not strkikaku.Contains("1ヶ月未満") Then
                            strkikaku = strkikaku & "_" & "1ヶ月未満"
                        End If
                    End If
                ElseIf sk1 = "賃料長期補正_あり" Then
                    ' あり mirrors the なし case toward 1ヶ月以上, and at most one phrase is ever
                    ' appended.
                    If strkikaku.Contains("1ヶ月未満") Then
                        strkikaku = sk.skReplace(strkikaku, "1ヶ月未満", "1ヶ月以上")
                    Else
                        If Not strkikaku.Contains("1ヶ月以上") Then
                            strkikaku = strkikaku & "_" & "1ヶ月以上"
                        End If
                    End If
                End If
            End If
            If IsNothing(strkikaku) Then
                Return ""
            Else
                Return strkikaku
            End If
        Catch ex As Exception
            ' On any exception the message goes to both logs and the caller receives an empty spec
            ' string.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    '''     見積単価 電卓入力
    ''' </summary>
    ''' <param name="strCode">コード</param>
    ''' <param name="decTanka">見積単価</param>
    ''' <param name="strrecKey">明細キー</param>
    ''' <param name="strRecValue">単価表行明細</param>
    ''' <param name="dicMitumoritnkaOrg">見積単価元記録</param>
    ''' <returns>成否</returns>
    Private Function 見積単価_電卓入力(
        ByVal strCode As String,
        strCodeValue As String,
        ByRef decTanka As Decimal,
        ByRef decC011 As Decimal?,
        ByVal strrecKey As String,
        ByVal strRecValue As String,
        ByRef dicMitumoritnkaOrg As Dictionary(Of String, Decimal),
        ByRef bolFlag As Boolean,
        ByRef intSaikeisanF As Integer,
        ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
        ByRef strM900 As String,
        ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        ' The price comes from the first source that applies. That is a learned price in
        ' gdicGakusyu; then, in 再計算 mode, the row's stored T040 price or a dialog; otherwise a
        ' dialog, unless a learning flag or a gdict424 row blocks it. bolFlag reports whether a
        ' price was accepted and keeps the caller's value on paths that assign nothing. The return
        ' value only says whether an exception occurred.
        Try
            Dim ci_k As Globalization.CultureInfo
            ci_k = New System.Globalization.CultureInfo("ja-JP", False)
            ' A 歩掛年月 containing 令 or 平 is read as a Japanese-era date, so the culture gets the
            ' Japanese calendar; otherwise it gets the Gregorian one.
            If gdic設定("歩掛年月").ToString.Contains("令") OrElse gdic設定("歩掛年月").ToString.Contains("平") Then
                ci_k.DateTimeFormat.Calendar = New Globalization.JapaneseCalendar
            Else
                ci_k.DateTimeFormat.Calendar = New Globalization.GregorianCalendar
            End If

            Dim sk As New SkClasses.Common.SkStringMath.SkStringData
            Dim sm As New SkClasses.Common.SkStringMath.SkStringMath

            Dim strOrigCode As String = sk.PrmGet(strM900, "SPKijyun_DCode")
            Dim strKoujiCode As String = sk.PrmGet(strM900, "SPKijyun_Code")
            ' Each code is replaced by the matching KisoTanka's A001 only when KisoKensaku finds
            ' exactly one match; zero or several matches keep the code read from M900.
            Dim k0 As IEnumerable(Of KisoTanka) = KisoKensaku(strKoujiCode, glstKisotanka, "", dic設定)
            If Not IsNothing(k0) Then
                If k0.Count() = 1 Then
                    strKoujiCode = k0.First().A001
                End If
            End If
            k0 = KisoKensaku(strOrigCode, glstKisotanka, "", dic設定)
            If Not IsNothing(k0) Then
                If k0.Count() = 1 Then
                    strOrigCode = k0.First().A001
                End If
            End If

            ' Items accepted by 歩車道境界ブロックなど判定 are priced per 個, whatever unit the code record
            ' holds.
            Dim sw As Boolean = 歩車道境界ブロックなど判定(コード_先頭3バイト削除(strCode))
            Dim strTani As String = ""
            If sw = True Then
                strTani = "個"
            Else
                strTani = sk.PrmGet(strCodeValue, "単位", vbTab)
            End If
            ' The dialog limits input to the range and the two decimals given here, and shows the
            ' name, spec and 円/unit taken from the code record.
            Dim sk01 As String =
                "最小値=-9999999999;最大値=9999999999;最小値条件=>;最大値条件=≦;" &
                "最小値条件メッセージ=最小値[-9,999,999,999]より小さい値です。;" &
                "最大値条件メッセージ=最大値[9,999,999,999]より大きい値です。;" &
                "小数点桁数=2;フォームタイトル=見積単価入力;" &
                "説明=名称：" & sk.PrmGet(strCodeValue, "名称", vbTab) & vbCrLf &
                "規格:" & sk.PrmGet(strCodeValue, "規格", vbTab) & ";単位=円/" & strTani
            Dim sw_CalculatorWindow As New CalculatorWindow("0", sk01)

            ' A learned price for this code wins unless it is "-1"; a non-numeric learned value
            ' becomes 0 but still counts as accepted.
            If gdicGakusyu.ContainsKey(sk.PrmGet(strCodeValue, "コード", vbTab)) AndAlso
                    Trim(sk.PrmGet(gdicGakusyu(sk.PrmGet(strCodeValue, "コード", vbTab)).Trim, "見積単価")) <> "-1" Then
                If IsNumeric(sk.PrmGet(gdicGakusyu(sk.PrmGet(strCodeValue, "コード", vbTab)).Trim, "見積単価")) Then
                    decTanka = CDec(sk.PrmGet(gdicGakusyu(sk.PrmGet(strCodeValue, "コード", vbTab)).Trim, "見積単価"))
                Else
                    decTanka = 0D
                End If
                bolFlag = True
            ElseIf gstrMode = "再計算" Then
                ' In recalculation the price already stored for this row key is reused without a
                ' dialog, and decC011 hands it back to the caller.
                decC011 = Get明細単価FromT040(strrecKey, gdicT040)
                If decC011.HasValue Then
                    decTanka = decC011.Value
                    bolFlag = True
                    Dim srec1 As String
                    srec1 = sk.KeywordHenkanToKey(sk.PrmGet(strRecValue, "名称", vbTab))
                    ' Reused prices for 軽油 rows are reported by appending a line such as
                    ' "R_5:軽油の見積単価を120円に置換えました。" to gstrSaiKeisanMitumoriTanka, one line per row.
                    If srec1.Contains("軽油") Then
                        If String.IsNullOrWhiteSpace(gstrSaiKeisanMitumoriTanka) Then
                            gstrSaiKeisanMitumoriTanka = String.Format("{2}:{1}の見積単価を{0}円に置換えました。", decC011, srec1, strrecKey)
                        Else
                            gstrSaiKeisanMitumoriTanka = gstrSaiKeisanMitumoriTanka & vbCrLf & String.Format("{2}:{1}の見積単価を{0}円に置換えました。", decC011, srec1, strrecKey)
                        End If
                    End If
                Else
                    ' With no stored price, the dialog is skipped when EH公土研 automatic build-up is
                    ' on, which leaves the row unpriced.
                    If gblnEH公土研 AndAlso dic設定("自動積み上げ") = "する" Then
                        bolFlag = False
                    Else
                        '単価直接入力
                        sw_CalculatorWindow.ShowDialog()
                        ' bolFlag takes the dialog result, so cancelling leaves decTanka and
                        ' intSaikeisanF unchanged.
                        bolFlag = sw_CalculatorWindow.DialogResult.Value
                    End If
                    If bolFlag Then
                        decTanka = CDec(sw_CalculatorWindow.LastValue)
                        intSaikeisanF = 1
                    End If
                End If
            Else
                '個別学習実行で 見積単価が入っていれば計算
                If strKoujiCode.Length > 3 AndAlso gdicGakusyu.ContainsKey(strKoujiCode & "_見積単価") AndAlso
                        gdicGakusyu.Item(strKoujiCode & "_見積単価") = "False" Then
                Else
                    ' Nothing is done in this branch when the work code is longer than 3
                    ' characters and gdicGakusyu marks it with _見積単価=False (set after each
                    ' accepted price below), _直接単価入力, _階層表示, _全登録単価表示 or _コード指定; decTanka and
                    ' bolFlag then stay as passed in.
                    If strKoujiCode.Length > 3 AndAlso gdicGakusyu.ContainsKey(strKoujiCode & "_直接単価入力") AndAlso
                            gdicGakusyu.Item(strKoujiCode & "_直接単価入力") = "True" Then
                    Else
                        If strKoujiCode.Length > 3 AndAlso gdicGakusyu.ContainsKey(strKoujiCode & "_階層表示") AndAlso
                                gdicGakusyu.Item(strKoujiCode & "_階層表示") = "True" Then
                        Else
                            If strKoujiCode.Length > 3 AndAlso gdicGakusyu.ContainsKey(strKoujiCode & "_全登録単価表示") AndAlso
                                    gdicGakusyu.Item(strKoujiCode & "_全登録単価表示") = "True" Then     '全登録単価表示
                            Else
                                If strKoujiCode.Length > 3 AndAlso gdicGakusyu.ContainsKey(strKoujiCode & "_コード指定") AndAlso
                                        gdicGakusyu.Item(strKoujiCode & "_コード指定") = "True" Then     'コード指定
                                Else
                                    Dim intF As Integer = 0
                                    ' A price is asked for only if no gdict424 record has an A011
                                    ' equal to this code.
                                    For Each recKeyT040 As KeyValuePair(Of String, String) In gdict424
                                        If sk.PrmGet(recKeyT040.Value, "A011", vbTab) = strCode Then
                                            intF = 1
                                            Exit For
                                        End If
                                    Next
                                    If intF = 0 Then
                                        Dim strinDan As String = ""
                                        strinDan = sk.PrmGet(strM900, "施工パッケージ明細集計")
                                        ' When 施工パッケージ明細集計 contains する, direct entry is refused
                                        ' with a message, and the row is then handled like a
                                        ' cancelled dialog.
                                        If strinDan.Contains("する") = True Then
                                            System.Windows.MessageBox.Show("支給品費などが設定されているので、単価入力ができません。支給品費などの設定を解除して再度入力してください。")
                                            bolFlag = False
                                        Else
                                            '単価直接入力
                                            sw_CalculatorWindow.ShowDialog()
                                            bolFlag = sw_CalculatorWindow.DialogResult.Value
                                        End If
                                        If bolFlag Then
                                            decTanka = CDec(sw_CalculatorWindow.LastValue)
                                            intSaikeisanF = 1
                                        Else
                                            ' A caller passing decTanka = -1 gets 0 accepted when
                                            ' the dialog is cancelled or refused: -1 goes in, and
                                            ' 0 comes out with bolFlag True and intSaikeisanF 1.
                                            If decTanka = -1 Then
                                                decTanka = 0
                                                intSaikeisanF = 1
                                                bolFlag = True
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' The window is disposed on every path that raises no exception, whether or not it was
            ' shown.
            sw_CalculatorWindow.Dispose()
            sw_CalculatorWindow = Nothing
            If bolFlag Then
                ' The price is recorded under the row key before the keisan_7 processing at the
                ' end. So dicMitumoritnkaOrg and gdicGakusyu hold the entered value, while
                ' decTanka returns the processed one.
                If dicMitumoritnkaOrg.ContainsKey(strrecKey) Then
                    dicMitumoritnkaOrg(strrecKey) = decTanka
                Else
                    dicMitumoritnkaOrg.Add(strrecKey, decTanka)
                End If
                If sw Then
                    If IsDate(dic設定("歩掛年月")) Then
                        Dim dt As Date
                        dt = Date.Parse(CStr(gdic設定("歩掛年月")), ci_k)
                    End If
                End If
                ' Storing the price and setting _見積単価 to False makes a later call for the same
                ' work code (longer than 3 characters) skip the dialog in the final branch;
                ' removing _直接単価入力 clears that blocking flag.
                If gdicGakusyu.ContainsKey(strKoujiCode) Then
                    gdicGakusyu(strKoujiCode) = "見積単価=" & decTanka
                Else
                    gdicGakusyu.Add(strKoujiCode, "見積単価=" & decTanka)
                End If
                If gdicGakusyu.ContainsKey(strKoujiCode & "_見積単価") Then
                    gdicGakusyu(strKoujiCode & "_見積単価") = "False"
                Else
                    gdicGakusyu.Add(strKoujiCode & "_見積単価", "False")
                End If
                If gdicGakusyu.ContainsKey(strKoujiCode & "_直接単価入力") Then
                    gdicGakusyu.Remove(strKoujiCode & "_直接単価入力")
                End If
                ' M900 is rewritten so the row names 見積単価 as its price source with 直接単価入力 cleared,
                ' and the caller gets the new string through ByRef strM900.
                strM900 = sk.PrmSet(strM900, "見積単価=" & decTanka)
                strM900 = sk.PrmSet(strM900, "直接単価入力=")
                strM900 = sk.PrmSet(strM900, "spTanka=見積単価")
                decTanka = sm.TankaHsusyori_Keisan(gdicKeisan("keisan_7"), decTanka, "", 0, "", "", "", "", "", "", "", "")
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 諸雑費行_按分数量計算_単純に計算
    ''' </summary>
    ''' <param name="dicT040">明細入力</param>
    ''' <param name="lstTankahyou_Meisai">単価表明細</param>
    ''' <param name="dic設定">設定情報</param>
    ''' <returns>成否</returns>
    Private Function 諸雑費行_按分数量計算_単純に計算(
        dicKoseiHosei As Dictionary(Of String, String),
        ByRef dicT040 As Dictionary(Of String, String),
        ByRef lstTankahyou_Meisai As List(Of Tankahyou_Meisai),
        ByVal dic設定 As Dictionary(Of String, Object)) As Boolean
        ' Rows whose SPkubun contains Xr get a share of dicKoseiHosei("P_2"). Rate rows take P_2 ×
        ' their rate / 100, and an XXr row takes whatever is left after all amounts seen so far.
        ' Example: P_2 = 1000, a plain row of 金額 300, an Xr row at rate 10 gets 100, then an XXr
        ' row gets 1000 − 400 = 600.
        Try
            Dim dic1 As New SkClasses.Common.Dictionary
            Dim sk As New SkClasses.Common.SkStringMath.SkStringData

            'T040の合計を計算
            Dim decKoujiSeikyuGokei As Decimal = 0D
            ' The SPr_2 values of rows not marked Xr are summed first, and if they total exactly
            ' 100 the method returns True without changing anything.
            For Each ikey As KeyValuePair(Of String, String) In dicT040
                Dim strM900 As String = sk.PrmGet(ikey.Value, "M900", vbTab)
                Dim strM900kubun As String = sk.PrmGet(strM900, "SPkubun")
                If Not strM900kubun.Contains("Xr") Then

                    decKoujiSeikyuGokei = decKoujiSeikyuGokei + CDec(sk.PrmGet(strM900, "SPr_2"))
                End If

            Next
            If decKoujiSeikyuGokei = 100 Then Return True

            'T040の明細を1項目づつ計算して、単価表明細に登録
            Dim strPreKey As String = ""
            Dim intIndex As Integer = 0
            Dim dicT040Work As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' The loop walks a copy, so entries of dicT040 can be rewritten while it iterates.
            For Each ikey As KeyValuePair(Of String, String) In dicT040
                dicT040Work.Add(ikey.Key, ikey.Value)
            Next


            Dim strPreK As String = ""
            Dim deckansiki As Decimal = CDec(dicKoseiHosei("P_2"))
            Dim sokei As Decimal = 0
            For Each ikey As KeyValuePair(Of String, String) In dicT040Work
                strPreKey = ikey.Key
                ' Keys take the form prefix_number with a 1-based number, so "T_3" maps to index 2
                ' in lstTankahyou_Meisai.
                intIndex = CInt(Split(ikey.Key, "_")(1)) - 1 '単価表明細のインデックスカウント
                Dim strM900 As String = sk.PrmGet(dicT040(strPreKey), "M900", vbTab)
                Dim strA006 As String = sk.PrmGet(ikey.Value, "A006", vbTab)
                If LCase(strA006) = LCase("D") Then
                    Dim koujigenka As String = "keisan_" & Trim(Str(10 + Int(sk.PrmGet(ikey.Value, "I020", vbTab))))
                    Dim zarai As String = "keisan_" & Trim(Str(19 + Int(sk.PrmGet(ikey.Value, "I020", vbTab))))
                    Dim sw As Integer = 0
                ElseIf LCase(strA006) = LCase("H") OrElse LCase(strA006) = LCase("B") Then
                    Dim sw As Integer = 0
                ElseIf LCase(strA006) = LCase("J") Then
                    Dim sw As Integer = 0
                End If
                Dim strM900kubun As String = sk.PrmGet(strM900, "SPkubun")
                ' The first character of SPkubun is tracked, and the base is reset to P_2 on the
                ' first row and whenever that character changes; the running total sokei is never
                ' reset.
                If strPreK.Length > 0 Then
                    If Not strPreK.Substring(0, 1) = strM900kubun.Substring(0, 1) Then
                        deckansiki = CDec(dicKoseiHosei("P_2"))
                        strPreK = strM900kubun
                    End If
                Else
                    deckansiki = CDec(dicKoseiHosei("P_2"))
                    strPreK = strM900kubun
                End If
                If strM900kubun.Contains("Xr") Then
                    Dim keyouhi As Decimal = CDec(deckansiki * CDbl(dicKoseiHosei(strM900kubun)) / 100)
                    ' An XXr row's remainder is not added to sokei, so a later XXr row would
                    ' receive the same remainder.
                    If strM900kubun.Contains("XXr") Then
                        Dim strKey As String = ikey.Key
                        keyouhi = deckansiki - sokei
                    Else
                        sokei = sokei + keyouhi
                    End If
                    ' An allocated row becomes quantity 1, with unit price and amount both equal
                    ' to its share, in both the T040 record and the matching table row, and its
                    ' M014 is cleared.
                    dicT040(strPreKey) = sk.PrmSet(dicT040(strPreKey), "C010=1", vbTab)
                    dicT040(strPreKey) = sk.PrmSet(dicT040(strPreKey), "C011=" & keyouhi, vbTab)        'C011単価
                    dicT040(strPreKey) = sk.PrmSet(dicT040(strPreKey), "C012=" & keyouhi, vbTab)        'C012金額
                    dicT040(strPreKey) = sk.PrmSet(dicT040(strPreKey), "M014=", vbTab)        '小数点以下
                    lstTankahyou_Meisai(intIndex).数量 = 1
                    lstTankahyou_Meisai(intIndex).単価 = keyouhi
                    lstTankahyou_Meisai(intIndex).金額 = keyouhi
                    lstTankahyou_Meisai(intIndex).M014 = ""
                Else
                    ' Each non-Xr row adds its table amount to sokei, which the next XXr row
                    ' subtracts from the base.
                    sokei = sokei + lstTankahyou_Meisai(intIndex).金額
                End If

            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

#End Region


End Class
