Option Explicit On

Imports jp.co.ixtevia.h2.common
Imports jp.co.ixtevia.h2.common.Excel
Imports jp.co.ixtevia.h2.control

Imports jp.co.ixtevia.h2.common.H2CommonModel

Imports H2.Kihon
Imports H2.Kihon.CommonConst

Imports H2.H2_Innsatu_U000


Imports jp.co.ixtevia.h2.spreadsheet.SpreadOperator


Imports GrapeCity.Documents.Text

Imports H2Classes.Model
Imports H2.Innsatu.H2_Insatu

Partial Public Class H2_Insatu_Kansu

#Region "Common20220331"
    ''' <summary>
    ''' 標準_表題算定数量_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 201910
    ''' </remarks>
    Private Function 項目計算_標準_表題算定数量_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        ' Frame selection comes from 印刷変数_枠(): the value 1 reads rec, and any other value reads
        ' rec_2, not only 2. Both records are dereferenced directly, so a Nothing record throws
        ' here and the catch takes over.
        Try
            If 印刷変数_枠() = 1 Then '枠１
                ' The summary-table quantity wins unless it is Nothing or zero, and then the title
                ' quantity C013 is used instead. For example, C050 = 0 with C013 = 12.5 gives
                ' "12.5" before formatting, while C050 = 3 gives "3" whatever C013 holds.
                If rec.U040_C050_総括表用数量 Is Nothing OrElse rec.U040_C050_総括表用数量 = 0 Then
                    strAtai = rec.U040_C013_表題数量_経費明細_最低制限価格_調整率
                Else
                    strAtai = rec.U040_C050_総括表用数量
                End If
            Else
                ' Frame 2 applies the identical fallback to rec_2 alone, so each frame decides
                ' independently which of its two quantity fields is printed.
                If rec_2.U040_C050_総括表用数量 Is Nothing OrElse rec_2.U040_C050_総括表用数量 = 0 Then
                    strAtai = rec_2.U040_C013_表題数量_経費明細_最低制限価格_調整率
                Else
                    strAtai = rec_2.U040_C050_総括表用数量
                End If
            End If
            ' A name that starts with 表題 and also contains 桁指定 selects the 表題数量_桁指定 decimal rule.
            ' Every other name uses the 数量 rule, including a blank or Nothing one and a 表題 name
            ' without 桁指定. Formatting runs even when the chosen field held Nothing.
            If String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) = False AndAlso RecTemplateKomokuProperty.項目名.StartsWith("表題") AndAlso RecTemplateKomokuProperty.項目名.Contains("桁指定") Then
                strAtai = 数値項目_小数桁合わせ("表題数量_桁指定", strAtai, RecTemplateKomokuProperty)
            Else
                strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            ' Any failure, including one raised inside 数値項目_小数桁合わせ, puts the caller's strValue
            ' back into strAtai, logs the message as a warning to both the event log and the file
            ' log, and returns False. The same catch shape repeats in every function of this file.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_表題資料ページ_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 201910
    ''' </remarks>
    Private Function 項目計算_標準_表題資料ページ_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Both frames are looked up with the same "B" argument before any frame is chosen. str1
        ' and str2 start as "" and are handed to get資料ページ for that lookup.
        Try
            Dim str1 As String = ""
            get資料ページ(rec, "B", str1)
            Dim str2 As String = ""
            get資料ページ(rec_2, "B", str2)
            ' 基準枠による分岐_文字 reduces the two page strings to the one printed value, so this function
            ' itself never reads 印刷変数_枠().
            strAtai = 基準枠による分岐_文字(str1, str2)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_表題歩掛年月_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 202107
    ''' </remarks>
    Private Function 項目計算_標準_表題歩掛年月_枠(rec As Row_U000_U040, rec2 As Row_U000_U040, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        ' The title work-rate month reuses the detail-row function with the same arguments. Its
        ' Boolean result is discarded, so this returns True whenever that call does not throw,
        ' even if it reported False.
        Try
            項目計算_標準_明細歩掛年月_枠(rec, rec2, strValue, strAtai, RecTemplateKomokuProperty)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region
#Region "Common20220307"
    ''' <summary>
    ''' 標準_表題SP機械構成比_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_表題SP機械構成比_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' The M900 key picks which ratio is read, SPKr for this one. The three functions below
            ' repeat this flow with SPRr, SPZr and SPSr, and an empty third argument is passed for
            ' both frames.
            Dim str1 As String = M900から値の取り出し(rec, "SPKr", "")
            Dim str2 As String = M900から値の取り出し(rec_2, "SPKr", "")
            strAtai = 基準枠による分岐_文字(str1, str2)
            Dim CSM As New SkClasses.Common.SkStringMath.SkStringMath
            ' Numeric text is formatted and gains "%". Non-numeric text, including "", only gains
            ' the sign, so an empty ratio prints as "%".
            If IsNumeric(strAtai) Then
                If gblnIH版 = False Then
                    ' strAtai = 0 converts the text to a number for the comparison, so "0", "0.00"
                    ' and "100.0" all match. The CDec and CBool pair turns the Boolean back into
                    ' the same truth value. A match uses the {0:N0} pattern and returns early,
                    ' skipping the two-decimal path.
                    If CBool(CDec(strAtai = 0)) OrElse CBool(CDec(strAtai = 100)) Then
                        strAtai = CSM.StrSuti("{0:N0}", strAtai) & "%"
                        Return True
                    End If
                End If
                ' Reached by every number except exact 0 or 100 when gblnIH版 is False, and by
                ' every number when it is True. All of these take the {0:N2} pattern.
                strAtai = CSM.StrSuti("{0:N2}", strAtai) & "%"
            Else
                strAtai = strAtai & "%"
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 標準_表題SP労務構成比_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_表題SP労務構成比_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Same flow and formatting as the machine ratio above, reading the M900 key SPRr for both
        ' frames.
        Try
            Dim str1 As String = M900から値の取り出し(rec, "SPRr", "")
            Dim str2 As String = M900から値の取り出し(rec_2, "SPRr", "")
            strAtai = 基準枠による分岐_文字(str1, str2)
            Dim CSM As New SkClasses.Common.SkStringMath.SkStringMath
            If IsNumeric(strAtai) Then
                If gblnIH版 = False Then
                    If CBool(CDec(strAtai = 0)) OrElse CBool(CDec(strAtai = 100)) Then
                        strAtai = CSM.StrSuti("{0:N0}", strAtai) & "%"
                        Return True
                    End If
                End If
                strAtai = CSM.StrSuti("{0:N2}", strAtai) & "%"
            Else
                strAtai = strAtai & "%"
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 標準_表題SP材料構成比_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_表題SP材料構成比_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Same flow and formatting as the machine ratio, reading the M900 key SPZr for both
        ' frames.
        Try
            Dim str1 As String = M900から値の取り出し(rec, "SPZr", "")
            Dim str2 As String = M900から値の取り出し(rec_2, "SPZr", "")
            strAtai = 基準枠による分岐_文字(str1, str2)
            Dim CSM As New SkClasses.Common.SkStringMath.SkStringMath
            If IsNumeric(strAtai) Then
                If gblnIH版 = False Then
                    If CBool(CDec(strAtai = 0)) OrElse CBool(CDec(strAtai = 100)) Then
                        strAtai = CSM.StrSuti("{0:N0}", strAtai) & "%"
                        Return True
                    End If
                End If
                strAtai = CSM.StrSuti("{0:N2}", strAtai) & "%"
            Else
                strAtai = strAtai & "%"
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_表題SP市場単価構成比_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_表題SP市場単価構成比_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Same flow and formatting as the machine ratio, reading the M900 key SPSr for both
        ' frames.
        Try
            Dim str1 As String = M900から値の取り出し(rec, "SPSr", "")
            Dim str2 As String = M900から値の取り出し(rec_2, "SPSr", "")
            strAtai = 基準枠による分岐_文字(str1, str2)

            Dim CSM As New SkClasses.Common.SkStringMath.SkStringMath
            If IsNumeric(strAtai) Then
                If gblnIH版 = False Then
                    If CBool(CDec(strAtai = 0)) OrElse CBool(CDec(strAtai = 100)) Then
                        strAtai = CSM.StrSuti("{0:N0}", strAtai) & "%"
                        Return True
                    End If
                End If
                strAtai = CSM.StrSuti("{0:N2}", strAtai) & "%"
            Else
                strAtai = strAtai & "%"
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 標準_表題SP標準単価_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_表題SP標準単価_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        ' The standard unit price is read under the M900 key SPT for both frames and reduced to
        ' one string before any formatting.
        Try
            Dim str1 As String = M900から値の取り出し(rec, "SPT", "")
            Dim str2 As String = M900から値の取り出し(rec_2, "SPT", "")
            strAtai = 基準枠による分岐_文字(str1, str2)
            ' Title items are formatted by the 表題合計 rule and skip the manual padding below. Other
            ' items are reshaped only when numeric. Every outcome, numeric or not, is
            ' right-trimmed and ends with "円".
            If String.IsNullOrWhiteSpace(RecTemplateKomokuProperty.項目名) = False AndAlso RecTemplateKomokuProperty.項目名.StartsWith("表題") Then
                strAtai = 数値項目_小数桁合わせ("表題合計", strAtai, RecTemplateKomokuProperty)
            ElseIf IsNumeric(strAtai) Then
                Dim DecData As Decimal = CDec(strAtai)
                ' The integer part is written with thousands separators. keta counts its digits
                ' without them, because CInt reads "1,234" back as 1234, whose text has length 4.
                ' A zero integer part counts as 0 digits. An integer part beyond the Integer range
                ' makes CInt throw, and the catch restores strValue.
                Dim ZeroBeforeData As String = Format(Math.Floor(DecData), "#,##0")
                Dim keta As Integer = 0
                If ZeroBeforeData = "0" Then
                    keta = 0
                Else
                    keta = CInt(ZeroBeforeData).ToString.Length
                End If
                ' The fraction is turned into text such as "0.5", and Substring(2) cuts off the
                ' leading "0." to leave "5". A zero fraction renders as "0" and is turned into "".
                Dim ZeroAfterData As String = (DecData - Math.Floor(DecData)).ToString
                If ZeroAfterData = "0" Then
                    ZeroAfterData = ""
                Else
                    ZeroAfterData = ZeroAfterData.Substring(2)
                End If

                ' Integer digits plus fraction digits are padded with zeros to five. For example,
                ' "12" gives "12.000", "1234" gives "1,234.0", "1234.5" gives "1,234.5" and "0.25"
                ' gives "0.25000". A whole number of five or more digits prints with no point,
                ' e.g. "12345" gives "12,345". A longer mix of digits keeps all of them with no
                ' padding.
                If keta > 4 AndAlso String.IsNullOrWhiteSpace(ZeroAfterData) Then
                    strAtai = ZeroBeforeData
                ElseIf 5 - keta - ZeroAfterData.Length < 0 Then
                    strAtai = ZeroBeforeData & "." & ZeroAfterData
                Else
                    strAtai = ZeroBeforeData & "." & ZeroAfterData & StrDup(5 - keta - ZeroAfterData.Length, "0"c)
                End If

            End If
            ' RTrim removes trailing spaces only, and runs for title, numeric and non-numeric
            ' values alike. Each of the examples above then ends in "円", e.g. "12.000円".
            strAtai = RTrim(strAtai) & "円"
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_内訳_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' UPD 20220204
    ''' UPD 20221021
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' A hierarchy depth below 1 prints nothing and skips both helper calls. At depth 1 or
            ' more, the code comes from 明細コード_枠 with the letter string "A".
            If 印刷変数_階層の深さ() < 1 Then
                strAtai = ""
            Else
                '明細コードを返す
                明細コード_枠("A", rec, rec_2, strValue, strAtai)
                Dim str As String = ""
                項目計算_標準_明細名称_枠(rec, rec_2, strValue, str)
                ' The detail name is fetched into str only for this check. When it is exactly 支給材,
                ' the code just produced is replaced by the fixed text 直接工事費に含めない. The Boolean
                ' results of both helper calls are ignored, so only an exception reaches the
                ' catch.
                If str = "支給材" Then
                    strAtai = "直接工事費に含めない"
                End If
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 標準_コード_標単_特単_機械_枠:
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_コード_標単_特単_機械_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' This wrapper and the five after it differ only in the letter string handed to 明細コード_枠:
        ' "BCJ" here, then "ABCJ", "AC", "BJ", "BCDEHIJ" and "ABCDEHIJ". None of them checks the
        ' helper's Boolean, so each returns True unless the helper throws.
        Try
            '明細コードを返す
            明細コード_枠("BCJ", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_内訳_標単_特単_機械_枠:
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_コード_内訳_標単_特単_機械_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' The letter string here is the previous one with A added in front.
        Try
            '明細コードを返す
            明細コード_枠("ABCJ", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_内訳_特単_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_コード_内訳_特単_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Only A and C are passed here.
        Try
            '明細コードを返す
            明細コード_枠("AC", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_標単_機械_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 20191224
    ''' </remarks>
    Private Function 項目計算_標準_コード_標単_機械_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Only B and J are passed here.
        Try
            '明細コードを返す
            明細コード_枠("BJ", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_標単_特単_標基_特基_機械_損料_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 20240315
    ''' </remarks>
    Private Function 項目計算_標準_コード_標単_特単_標基_特基_機械_損料_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            '明細コードを返す
            明細コード_枠("BCDEHIJ", rec, rec_2, strValue, strAtai)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 標準_コード_内訳_標単_特単_標基_特基_機械_損料_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 20240315
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳_標単_特単_標基_特基_機械_損料_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' The previous letter string with A added in front.
        Try
            '明細コードを返す
            明細コード_枠("ABCDEHIJ", rec, rec_2, strValue, strAtai)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 202104
    ''' UPD 20220131
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_標基オリジナル_特基付替_損料オリジナル_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim s1 As String = ""
            Dim s2 As String = ""

            If rec.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "ACE".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case "BJDHI".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case Else
                        s1 = ""
                End Select
            End If
            ' rec_2 goes through the same test independently, so one frame can yield a code while
            ' the other yields "".
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "ACE".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case "BJDHI".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case Else
                        s2 = ""
                End Select
            End If
            ' After the frame choice, every occurrence of 直接工事費 is removed from the text, so a
            ' code that reads only 直接工事費 prints as "".
            strAtai = 基準枠による分岐_文字(s1, s2).Replace("直接工事費", "")
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 標準_コード_内訳付替_標単オリジナル_特単付替_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' UPD 20220131
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳付替_標単オリジナル_特単付替_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim s1 As String = ""
            Dim s2 As String = ""

            If rec.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "AC".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case "BJ".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case Else
                        s1 = ""
                End Select
            End If
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "AC".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case "BJ".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case Else
                        s2 = ""
                End Select
            End If
            strAtai = 基準枠による分岐_文字(s1, s2).Replace("直接工事費", "")
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 標準_コード_内訳オリジナル_標単オリジナル_特単オリジナル_標基付替_特基付替_損料付替_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' UPD 20220131
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳オリジナル_標単オリジナル_特単オリジナル_標基付替_特基付替_損料付替_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim s1 As String = ""
            Dim s2 As String = ""

            ' Here A, B and C, or D, E, H and I, give a code. J falls to Case Else, and so does
            ' any other letter outside both sets.
            If rec.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "ABC".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case "DEHI".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case Else
                        s1 = ""
                End Select
            End If
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "ABC".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case "DEHI".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case Else
                        s2 = ""
                End Select
            End If
            strAtai = 基準枠による分岐_文字(s1, s2).Replace("直接工事費", "")
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_内訳オリジナル_標単オリジナル_特単無_標基付替_特基付替_損料付替_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' UPD 20220131
    ''' </remarks>
    Private Function 項目計算_標準_コード_内訳オリジナル_標単オリジナル_特単無_標基付替_特基付替_損料付替_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim s1 As String = ""
            Dim s2 As String = ""

            ' Unlike the function above, C is left out of the first set, so rows with 区分 C print
            ' "" along with J.
            If rec.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "AB".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case "DEHI".Contains(rec.U040_A006_区分)
                        s1 = getコード(rec, "")
                    Case Else
                        s1 = ""
                End Select
            End If
            If rec_2.U040_A000_カウントID IsNot Nothing Then
                Select Case True
                    Case "AB".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case "DEHI".Contains(rec_2.U040_A006_区分)
                        s2 = getコード(rec_2, "")
                    Case Else
                        s2 = ""
                End Select
            End If
            strAtai = 基準枠による分岐_文字(s1, s2).Replace("直接工事費", "")
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 標準_コード_特単付替_枠
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 20220131
    ''' </remarks>
    Private Function 項目計算_標準_コード_特単付替_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' f is fixed at True, so the test below reduces to whether s3 is contained in "C".
        Dim f As Boolean = True
        Try
            ' Each frame's 区分 is passed through DBフィールドから値の取り出し, and 基準枠による分岐_文字 reduces the two
            ' results to one before the test.
            Dim s1 As String = DBフィールドから値の取り出し(rec, rec.U040_A006_区分)
            Dim s2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A006_区分)
            Dim s3 As String = 基準枠による分岐_文字(s1, s2)
            ' s3 of "C" qualifies. Because this is a substring test, an empty s3 also qualifies.
            ' Those cases get the code from 明細コード_枠 with an empty letter string, and any other s3
            ' prints "". A Nothing s3 throws into the catch.
            If f = "C".Contains(s3) Then
                明細コード_枠("", rec, rec_2, strValue, strAtai)
            Else
                strAtai = ""
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function
#End Region
End Class
