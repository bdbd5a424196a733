' Computes printed item values for Kanagawa estimate templates and for standard detail columns.
' Each item function writes its text into the ByRef strAtai and returns True, or logs the
' exception to the event log and the file log and returns False. The Kanagawa rate-base functions
' call the direct-cost, common-temporary-cost, site-management, general-administration and scrap
' helpers one after another. They read each result back out of the same strAtai before the next
' call overwrites it, then sum the parts and pass the total to HasuSyori. The minimum-rate
' functions divide that base by the construction price from 経費_値の取得 and round to a whole
' percentage. The code and description functions derive one value from rec and one from rec_2 and
' pass both to 基準枠による分岐_文字.
Option Strict Off

Imports System.Data.SqlClient

Imports SkClasses
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath
Imports H2Classes.Model

Partial Public Class H2_Insatu_Kansu

    Implements IDisposable

#Region "クラス変数"

#End Region

#Region "[項目計算] 神奈川"

#Region "スクラップ等評価額__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「スクラップ等評価額__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_スクラップ等評価額_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040)) As Boolean
        ' The scrap amount comes from the expense store under the scrap key and goes through
        ' HasuSyori in "abs" mode with 0 as the digit argument. 工事価格_率算出対象_枠 subtracts this
        ' result, so its sign decides whether the deduction lowers the rate base.
        Try
            Dim decSum As Decimal
            decSum = 経費_値の取得("ｽｸﾗｯﾌﾟ積上")
            Dim sSM As New SkStringMath
            strAtai = sSM.HasuSyori("abs", 0, decSum)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "工事価格__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「工事価格__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_工事価格_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040)) As Boolean
        Try
            Dim decSum As Decimal

            ' The construction price is returned as plain Decimal.ToString text with no rounding
            ' step. The minimum-rate functions parse it back and use it as the denominator.
            decSum = 経費_値の取得("工事価格")
            strAtai = decSum.ToString
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "工事価格_率算出対象__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「工事価格_率算出対象__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_工事価格_率算出対象_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040), dec現場係数 As Decimal) As Boolean
        ' Every helper below writes into the shared strAtai, so each value must be converted
        ' before the next helper runs. CDec throws on non-numeric text, and that lands in the
        ' Catch and makes this function return False.
        Try
            項目計算_神奈川_直接工事費_掛け係数(strAtai, recTemplateKomokuProperty, lst, 1D)
            ' This civil variant uses the direct cost with a coefficient of 1, so the cost is not
            ' scaled.
            Dim dec直接工事費 As Decimal = CDec(strAtai)
            項目計算_神奈川_共通仮設費積上分_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec共通仮設費積上分 As Decimal = CDec(strAtai)
            項目計算_神奈川_共通仮設費率分_掛け係数(strAtai, recTemplateKomokuProperty, lst, 0.9D, "土木")
            Dim dec共通仮設費率分 As Decimal
            ' This part uses TryParse, so empty or non-numeric text from the rate-share helper
            ' counts as 0 instead of raising like the CDec lines.
            Decimal.TryParse(strAtai, dec共通仮設費率分)
            項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lst, dec現場係数, "土木")
            ' The site-management coefficient comes from the caller, and the category is fixed to
            ' "土木".
            Dim dec現場管理費 As Decimal = CDec(strAtai)
            項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lst, 0.3D)
            Dim dec一般管理費等 As Decimal = CDec(strAtai)
            項目計算_神奈川_スクラップ等評価額_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim decスクラップ As Decimal = CDec(strAtai)
            Dim sSM As New SkStringMath
            ' Worked example: 1,000,000 + 50,000 + 100,000 + 200,000 + 150,000 − 30,000 scrap =
            ' 1,470,000. That total is then truncated by HasuSyori at digit position −4.
            strAtai = sSM.HasuSyori("切り捨て", -4, dec直接工事費 + dec共通仮設費積上分 + dec共通仮設費率分 + dec現場管理費 + dec一般管理費等 - decスクラップ)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "工事価格_率算出対象_建築工事"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「工事価格_率算出対象_建築工事」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_工事価格_率算出対象_建築工事(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040), dec一般管理費等係数 As Decimal, dec直接工事費_掛け係数 As Decimal) As Boolean
        ' This building variant has no scrap deduction. The caller supplies the direct-cost and
        ' general-administration coefficients, while the rate-share coefficient is fixed at 0.7
        ' and site management at 0.8 with category "建築".
        Try
            項目計算_神奈川_直接工事費_掛け係数(strAtai, recTemplateKomokuProperty, lst, dec直接工事費_掛け係数)
            Dim dec直接工事費 As Decimal
            ' Every intermediate here uses TryParse, so unparseable text from any helper
            ' contributes 0 instead of failing the whole calculation.
            Decimal.TryParse(strAtai, dec直接工事費)
            項目計算_神奈川_共通仮設費積上分_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec共通仮設費積上分 As Decimal
            Decimal.TryParse(strAtai, dec共通仮設費積上分)
            項目計算_神奈川_共通仮設費率分_掛け係数(strAtai, recTemplateKomokuProperty, lst, 0.7D, "建築")
            Dim dec共通仮設費率分 As Decimal
            Decimal.TryParse(strAtai, dec共通仮設費率分)
            項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lst, 0.8D, "建築")
            Dim dec現場管理費 As Decimal
            Decimal.TryParse(strAtai, dec現場管理費)
            項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lst, dec一般管理費等係数)
            Dim dec一般管理費等 As Decimal
            Decimal.TryParse(strAtai, dec一般管理費等)
            Dim sSM As New SkStringMath
            ' The sum of the five parts is truncated the same way as the civil version, but
            ' nothing is subtracted.
            strAtai = sSM.HasuSyori("切り捨て", -4, dec直接工事費 + dec共通仮設費積上分 + dec共通仮設費率分 + dec現場管理費 + dec一般管理費等)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "工事価格_率算出対象_建築工事_H280701"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「工事価格_率算出対象_建築工事_H280701」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_工事価格_率算出対象_建築工事_H280701(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040)) As Boolean
        ' This variant fixes the coefficients at 0.98 for direct cost, 0.7 for rate share, 0.8 for
        ' site management and 0.55 for general administration. It gives the same result as calling
        ' 工事価格_率算出対象_建築工事 with (0.55, 0.98).
        Try
            項目計算_神奈川_直接工事費_掛け係数(strAtai, recTemplateKomokuProperty, lst, 0.98D)
            Dim dec直接工事費 As Decimal
            Decimal.TryParse(strAtai, dec直接工事費)
            項目計算_神奈川_共通仮設費積上分_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec共通仮設費積上分 As Decimal
            Decimal.TryParse(strAtai, dec共通仮設費積上分)
            項目計算_神奈川_共通仮設費率分_掛け係数(strAtai, recTemplateKomokuProperty, lst, 0.7D, "建築")
            Dim dec共通仮設費率分 As Decimal
            Decimal.TryParse(strAtai, dec共通仮設費率分)
            項目計算_神奈川_現場_枠(strAtai, recTemplateKomokuProperty, lst, 0.8D, "建築")
            Dim dec現場管理費 As Decimal
            Decimal.TryParse(strAtai, dec現場管理費)
            項目計算_神奈川_一般管理費等_枠(strAtai, recTemplateKomokuProperty, lst, 0.55D)
            Dim dec一般管理費等 As Decimal
            Decimal.TryParse(strAtai, dec一般管理費等)
            Dim sSM As New SkStringMath
            strAtai = sSM.HasuSyori("切り捨て", -4, dec直接工事費 + dec共通仮設費積上分 + dec共通仮設費率分 + dec現場管理費 + dec一般管理費等)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "最低率__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「最低率__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_最低率_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040), dec現場係数 As Decimal) As Boolean
        Dim sSM As New SkStringMath
        ' The minimum rate is the rate base divided by the construction price, capped at 90. A
        ' construction price of 0 raises DivideByZeroException, which is caught and returns False.
        Try
            項目計算_神奈川_工事価格_率算出対象_枠(strAtai, recTemplateKomokuProperty, lst, dec現場係数)
            Dim dec率算出対象 As Decimal = CDec(strAtai)
            項目計算_神奈川_工事価格_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec工事価格 As Decimal = CDec(strAtai)
            ' The cap applies only when the ratio is strictly above 0.9. A ratio of exactly 0.9
            ' goes to the Else branch and still gives 900 → 90 → "90".
            If dec率算出対象 / dec工事価格 > 0.9 Then
                strAtai = CStr(90)
            Else
                ' Worked example: 1,470,000 / 1,800,000 × 100 = 81.666…, × 10 = 816.66…, floor
                ' gives 816. Then / 10 = 81.6, and ceiling gives "82". The first decimal is
                ' truncated first, and the percentage is then rounded up to a whole number.
                Dim dec率 As Decimal = dec率算出対象 / dec工事価格 * 100
                dec率 = dec率 * 10
                dec率 = Math.Floor(dec率)
                ' A ratio below 0.1% floors to 0 here, and the item is then left blank rather than
                ' printed as 0. For example, a ratio of 0.0009 gives 0.09 × 10 = 0.9, which floors
                ' to 0.
                If dec率 = 0 Then
                    strAtai = ""
                Else
                    dec率 = dec率 / 10
                    dec率 = Math.Ceiling(dec率)
                    strAtai = CStr(dec率)
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "最低率_上限無し__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「最低率_上限無し__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_最低率_上限無し_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040), dec現場係数 As Decimal) As Boolean
        Dim sSM As New SkStringMath
        ' This uses the same rounding as 最低率_枠 but without the 90 cap. For example, a ratio of
        ' 0.95 gives 950 → 95 → "95".
        Try
            項目計算_神奈川_工事価格_率算出対象_枠(strAtai, recTemplateKomokuProperty, lst, dec現場係数)
            Dim dec率算出対象 As Decimal = CDec(strAtai)
            項目計算_神奈川_工事価格_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec工事価格 As Decimal = CDec(strAtai)
            Dim dec率 As Decimal = dec率算出対象 / dec工事価格 * 100
            dec率 = dec率 * 10
            dec率 = Math.Floor(dec率)
            If dec率 = 0 Then
                strAtai = ""
            Else
                dec率 = dec率 / 10
                dec率 = Math.Ceiling(dec率)
                strAtai = CStr(dec率)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "最低率_上限無し_建築工事"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「最低率_上限無し_建築工事」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_最低率_上限無し_建築工事(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040), dec一般管理費等係数 As Decimal, dec直接工事費_掛け係数 As Decimal) As Boolean
        Dim sSM As New SkStringMath
        ' The building rate base and the construction price are both read with TryParse. If the
        ' price text is unparseable it becomes 0, the division raises, and the Catch returns
        ' False.
        Try
            項目計算_神奈川_工事価格_率算出対象_建築工事(strAtai, recTemplateKomokuProperty, lst, dec一般管理費等係数, dec直接工事費_掛け係数)
            Dim dec率算出対象 As Decimal
            Decimal.TryParse(strAtai, dec率算出対象)
            項目計算_神奈川_工事価格_枠(strAtai, recTemplateKomokuProperty, lst)
            Dim dec工事価格 As Decimal
            Decimal.TryParse(strAtai, dec工事価格)
            ' The rounding steps match the other minimum-rate functions: floor at one decimal,
            ' return blank if that is 0, otherwise ceiling to a whole percent.
            Dim dec率 As Decimal = dec率算出対象 / dec工事価格 * 100
            dec率 = dec率 * 10
            dec率 = Math.Floor(dec率)
            If dec率 = 0 Then
                strAtai = ""
            Else
                dec率 = dec率 / 10
                dec率 = Math.Ceiling(dec率)
                strAtai = CStr(dec率)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "スクラップ文字__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「スクラップ文字__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_スクラップ文字_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040)) As Boolean
        Try
            ' Any non-zero scrap value, positive or negative, selects the "with scrap deduction"
            ' label (B).
            If 経費_値の取得("ｽｸﾗｯﾌﾟ積上") <> 0 Then
                strAtai = "Ｂ：スクラップ控除あり"
            Else
                strAtai = "Ａ：スクラップ控除なし"
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "最低制限算出式文字__枠"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「最低制限算出式文字__枠」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_最低制限算出式文字_枠(ByRef strAtai As String, recTemplateKomokuProperty As TemplateKomokuProperty, lst As List(Of Row_U000_U040)) As Boolean
        Try
            ' This uses the same scrap test as the scrap label, so the formula caption (A)/(B)
            ' always matches the label chosen above.
            If 経費_値の取得("ｽｸﾗｯﾌﾟ積上") <> 0 Then
                strAtai = "最低制限価格率（％）算出計算式(Ｂ)"
            Else
                strAtai = "最低制限価格率（％）算出計算式(Ａ)"
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "コード_県土整備局_名称"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「コード_県土整備局_名称」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_コード_県土整備局_名称(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        ' If a record's hierarchy count is null, its code stays empty. rec and rec_2 are resolved
        ' independently.
        Try
            Dim strCode1 As String = ""
            If rec.U000_L002_設計書階層カウントNo.HasValue Then
                ' String.Contains matches an 区分 of "B", "C", "BC", and also the empty string. A
                ' null 区分 throws ArgumentNullException, which falls to the Catch.
                If "BC".Contains(rec.U040_A006_区分) Then
                    Dim strUserID As String = ""
                    Dim strHensyu As String = ""
                    strUserID = rec.U040_A004_ユーザーID
                    strHensyu = M900から値の取り出し(rec, "ｺｰﾄﾞ_編集", "")
                    ' The order of precedence is: user ID starting with S or s, then the M900 edit
                    ' code starting with S or s, then a non-blank M900 U530 code, then the user ID
                    ' itself. For example, user ID "K1", edit code "X" and U530 "" give "K1".
                    If strUserID.StartsWith("S") Or strUserID.StartsWith("s") Then
                        strCode1 = strUserID
                    ElseIf strHensyu.StartsWith("S") Or strHensyu.StartsWith("s") Then
                        strCode1 = strHensyu
                    Else
                        Dim strU530 As String = M900から値の取り出し(rec, "ｺｰﾄﾞ_U530", "")
                        If String.IsNullOrWhiteSpace(strU530) Then
                            strCode1 = strUserID
                        Else
                            strCode1 = strU530
                        End If
                    End If
                Else
                    項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠(rec, rec_2, strValue, strCode1)
                End If
            End If
            ' The same rules are applied to the second record.
            Dim strCode2 As String = ""
            If rec_2.U000_L002_設計書階層カウントNo.HasValue Then
                If "BC".Contains(rec_2.U040_A006_区分) Then
                    Dim strUserID As String = ""
                    Dim strHensyu As String = ""
                    strUserID = rec_2.U040_A004_ユーザーID
                    strHensyu = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_編集", "")
                    If strUserID.StartsWith("S") Or strUserID.StartsWith("s") Then
                        strCode2 = strUserID
                    ElseIf strHensyu.StartsWith("S") Or strHensyu.StartsWith("s") Then
                        strCode2 = strHensyu
                    Else
                        Dim strU530 As String = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_U530", "")
                        If String.IsNullOrWhiteSpace(strU530) Then
                            strCode2 = strUserID
                        Else
                            strCode2 = strU530
                        End If
                    End If
                Else
                    項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠(rec, rec_2, strValue, strCode2)
                End If
            End If
            ' Both candidate codes go to 基準枠による分岐_文字, which produces the final printed text.
            strAtai = 基準枠による分岐_文字(strCode1, strCode2)
            Return True
        Catch ex As Exception
            ' On failure the incoming strValue is kept as the output, so the item is not blanked.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "コード_県土整備局_摘要"
    ''' <summary>
    ''' [項目計算] 神奈川
    ''' 「コード_県土整備局_摘要」の処理
    ''' </summary>
    Private Function 項目計算_神奈川_コード_県土整備局_摘要(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        ' Unlike the name function, the guard here is only a non-null 区分, and the hierarchy count
        ' is not checked.
        Try
            Dim strTekiyo1 As String = ""
            If rec.U040_A006_区分 IsNot Nothing Then
                If "BC".Contains(rec.U040_A006_区分) Then
                    Dim strUserID As String = ""
                    Dim strHensyu As String = ""
                    strUserID = rec.U040_A004_ユーザーID
                    strHensyu = M900から値の取り出し(rec, "ｺｰﾄﾞ_編集", "")
                    ' An S-prefixed user ID or edit code makes the description blank, because the
                    ' name function prints those codes itself. Otherwise the edit code becomes the
                    ' description. For example, user ID "K1" with edit code "ABC" gives "ABC".
                    If strUserID.StartsWith("S") Or strUserID.StartsWith("s") Or strHensyu.StartsWith("S") Or strHensyu.StartsWith("s") Then
                        strTekiyo1 = ""
                    Else
                        strTekiyo1 = strHensyu
                    End If
                Else
                    ' An 区分 outside "BC" has no description.
                    strTekiyo1 = ""
                End If
            End If
            ' The same rules are applied to the second record.
            Dim strTekiyo2 As String = ""
            If rec_2.U040_A006_区分 IsNot Nothing Then
                If "BC".Contains(rec_2.U040_A006_区分) Then
                    Dim strUserID As String = ""
                    Dim strHensyu As String = ""
                    strUserID = rec_2.U040_A004_ユーザーID
                    strHensyu = M900から値の取り出し(rec_2, "ｺｰﾄﾞ_編集", "")
                    If strUserID.StartsWith("S") Or strUserID.StartsWith("s") Or strHensyu.StartsWith("S") Or strHensyu.StartsWith("s") Then
                        strTekiyo2 = ""
                    Else
                        strTekiyo2 = strHensyu
                    End If
                Else
                    strTekiyo2 = ""
                End If
            End If
            ' Both descriptions are combined by the same selector used for the name.
            strAtai = 基準枠による分岐_文字(strTekiyo1, strTekiyo2)
            Return True
        Catch ex As Exception
            ' On failure the incoming strValue is kept as the output.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#End Region

#Region "[項目計算] 標準"

#Region "明細被集対象ab__枠"
    ''' <summary>
    ''' [項目計算] 標準
    ''' 「明細被集対象ab__枠」の処理
    ''' </summary>
    Private Function 項目計算_標準_明細被集対象ab_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strAtai As String) As Boolean
        Try
            ' The 諸雑費系列 value is read from M900 for both records before the output setting is
            ' checked.
            Dim strKeiretsu1 As String = M900から値の取り出し(rec, "諸雑費系列", "")
            Dim strKeiretsu2 As String = M900から値の取り出し(rec_2, "諸雑費系列", "")
            strAtai = 基準枠による分岐_文字(strKeiretsu1, strKeiretsu2)
            Dim strOutput As String
            ' A non-empty value in the constants dictionary takes precedence over the template
            ' definition read through PrmGet.
            If _dic定数.ContainsKey("op内訳表単価表_諸雑費対象行を出力する") AndAlso _dic定数("op内訳表単価表_諸雑費対象行を出力する") <> "" Then
                strOutput = CStr(_dic定数("op内訳表単価表_諸雑費対象行を出力する"))
            Else
                strOutput = skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費対象行を出力する")
            End If
            ' Only the exact text "False" blanks the value. "True", an empty string or any other
            ' text keeps it.
            If strOutput <> "True" AndAlso strOutput = "False" Then
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "明細被集対象ab__枠_官庁"
    ''' <summary>
    ''' [項目計算] 標準
    ''' 「明細被集対象ab__枠_官庁」の処理
    ''' </summary>
    Private Function 項目計算_標準_明細被集対象ab_枠_官庁(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strAtai As String) As Boolean
        Try
            ' This official-form variant derives the marker from the 被系/集計 bit flags instead of
            ' the M900 series value.
            Dim strHisyukei1 As String = get被集計Atai(rec)
            Dim strHisyukei2 As String = get被集計Atai(rec_2)
            strAtai = 基準枠による分岐_文字(strHisyukei1, strHisyukei2)
            Dim strOutput As String
            ' The output setting is resolved in the same order as in the ab version.
            If _dic定数.ContainsKey("op内訳表単価表_諸雑費対象行を出力する") AndAlso _dic定数("op内訳表単価表_諸雑費対象行を出力する") <> "" Then
                strOutput = CStr(_dic定数("op内訳表単価表_諸雑費対象行を出力する"))
            Else
                strOutput = skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費対象行を出力する")
            End If
            ' Only the exact text "False" blanks the value.
            If strOutput <> "True" AndAlso strOutput = "False" Then
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#Region "被集計の値"
    ''' <summary>
    ''' 被系・集計の値から表示文字を求める
    ''' </summary>
    Private Function get被集計Atai(rec As Row_U000_U040) As String
        ' Builds the marker text from bit flags. 被系 takes priority, and 集計 is consulted only when
        ' 被系 yields nothing.
        Try
            Dim strAtai As String = ""
            If rec.U040_I010_被系.HasValue Then
                ' The value is converted to a binary string, and its characters are read from the
                ' right. The last character is bit 0, which maps to "a", and so on up to bit 5,
                ' which maps to "f".
                Dim strBit As String = Convert.ToString(CInt(rec.U040_I010_被系.Value), 2)
                ' Each set bit among the low six appends its letter plus a space, except "f". For
                ' example, 被系 = 5 gives "101", which becomes "a c ". Bits above the sixth are
                ' ignored.
                If strBit.Length >= 1 AndAlso strBit.Substring(strBit.Length - 1, 1) = "1" Then
                    strAtai &= "a "
                End If
                If strBit.Length >= 2 AndAlso strBit.Substring(strBit.Length - 2, 1) = "1" Then
                    strAtai &= "b "
                End If
                If strBit.Length >= 3 AndAlso strBit.Substring(strBit.Length - 3, 1) = "1" Then
                    strAtai &= "c "
                End If
                If strBit.Length >= 4 AndAlso strBit.Substring(strBit.Length - 4, 1) = "1" Then
                    strAtai &= "d "
                End If
                If strBit.Length >= 5 AndAlso strBit.Substring(strBit.Length - 5, 1) = "1" Then
                    strAtai &= "e "
                End If
                If strBit.Length >= 6 AndAlso strBit.Substring(strBit.Length - 6, 1) = "1" Then
                    strAtai &= "f"
                End If
            End If
            ' This branch also applies when 被系 is null or has none of its low six bits set.
            If String.IsNullOrWhiteSpace(strAtai) Then
                If rec.U040_I011_集計.HasValue Then
                    Dim strBit As String = Convert.ToString(CInt(rec.U040_I011_集計.Value), 2)
                    ' Only the lowest set bit of 集計 is used, because each later check requires the
                    ' text to still be empty. For example, 集計 = 6 gives "110", which becomes "Σb".
                    If strBit.Length >= 1 AndAlso strBit.Substring(strBit.Length - 1, 1) = "1" Then
                        strAtai = "Σa"
                    End If
                    If String.IsNullOrWhiteSpace(strAtai) AndAlso strBit.Length >= 2 AndAlso strBit.Substring(strBit.Length - 2, 1) = "1" Then
                        strAtai = "Σb"
                    End If
                    If String.IsNullOrWhiteSpace(strAtai) AndAlso strBit.Length >= 3 AndAlso strBit.Substring(strBit.Length - 3, 1) = "1" Then
                        strAtai = "Σc"
                    End If
                    If String.IsNullOrWhiteSpace(strAtai) AndAlso strBit.Length >= 4 AndAlso strBit.Substring(strBit.Length - 4, 1) = "1" Then
                        strAtai = "Σd"
                    End If
                    If String.IsNullOrWhiteSpace(strAtai) AndAlso strBit.Length >= 5 AndAlso strBit.Substring(strBit.Length - 5, 1) = "1" Then
                        strAtai = "Σe"
                    End If
                    If String.IsNullOrWhiteSpace(strAtai) AndAlso strBit.Length >= 6 AndAlso strBit.Substring(strBit.Length - 6, 1) = "1" Then
                        strAtai = "Σf"
                    End If
                    If strAtai.Length > 0 Then
                        ' A coefficient of 0 adds "端処". For example, 集計 = 6 with a coefficient of
                        ' 0 gives "Σb端処".
                        If rec.U040_C020_係数 = 0 Then
                            strAtai &= "端処"
                        End If
                    End If
                End If
            End If
            Return strAtai
        Catch ex As Exception
            ' On error the result is an empty string rather than a failure flag.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function
#End Region

#Region "明細被集対象12__枠"
    ''' <summary>
    ''' [項目計算] 標準
    ''' 「明細被集対象12__枠」の処理
    ''' </summary>
    Private Function 項目計算_標準_明細被集対象12_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strAtai As String) As Boolean
        Try
            ' This reuses the ab series text from M900. If that call fails, the item is blanked
            ' but this function still returns True.
            If 項目計算_標準_明細被集対象ab_枠(rec, rec_2, recTemplateProperty, strAtai) Then
                If strAtai <> "" Then
                    ' A Σ marker gets "_係数_" inserted after its first two characters. For example,
                    ' "Σb端処" becomes "Σb_係数_端処" and then "Σ[2]_係数_端処".
                    If strAtai.StartsWith("Σ") Then
                        strAtai = strAtai.Substring(0, 2) & "_係数_" & strAtai.Substring(2)
                    End If
                    ' The replacements run in order, and the inserted brackets and digits contain
                    ' no a–f. Earlier substitutions are therefore never replaced again, but any
                    ' a–f elsewhere in the text is also converted.
                    strAtai = strAtai.Replace("a", "[1]")
                    strAtai = strAtai.Replace("b", "[2]")
                    strAtai = strAtai.Replace("c", "[3]")
                    strAtai = strAtai.Replace("d", "[4]")
                    strAtai = strAtai.Replace("e", "[5]")
                    strAtai = strAtai.Replace("f", "[6]")
                End If
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
#End Region

#End Region

End Class
