' Computes the printable text of detail-row template items from a pair of Row_U000_U040 records,
' rec and rec_2. Each function writes its text into the ByRef strAtai and returns True, or returns
' False on an exception, which most of them log as a warning to both myEventlog and myFilelog.
' Some read keyed values through M900から値の取り出し and format them as percentages or amounts. Others
' pick one of the two records' values with 基準枠による分岐_文字 or 基準枠による分岐_数値. The two functions at the
' end scan either _dsSekkeisyo (T000/T040) or _dsSagyo (U000/U040), chosen by
' Global_Variable.Sekkeisyo_Data, for sibling rows that share the same 積算No and parent No, and
' test one bit of I010_被系 at a position taken from the last digit of I011_集計.
Option Explicit On

Imports H2Classes.Model
Imports H2Classes.Win.SKPDFViewer

Imports FarPoint.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Imports System.Diagnostics
Imports H2.Innsatu.H2_Insatu
Partial Public Class H2_Insatu_Kansu
    Implements IDisposable

    'ログ作成

    '共通クラス

    Private Function 項目計算_標準_明細資料ページ_標単_標基_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        ' Delegates to 明細資料ページ_枠 with the "BD" kind, which fills strAtai itself.
        Try
            明細資料ページ_枠("BD", rec, rec_2, strValue, strAtai)
            Return True
        Catch ex As Exception
            ' Unlike the other functions here, a failure replaces strAtai with the incoming
            ' strValue, so the cell still shows the template's original text.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP構成名_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' The SPkubun value is read from rec only, and "" is the default when it is missing.
            strAtai = M900から値の取り出し(rec, "SPkubun", "")
            ' A suffix is added only for codes of two or more characters whose first letter is K,
            ' R, Z or S. For example "K1" becomes "K1:機械". Single-character codes and other
            ' letters pass through unchanged.
            If strAtai.Length >= 2 Then
                Select Case strAtai.Substring(0, 1)
                    Case "K"
                        strAtai = strAtai & ":機械"
                    Case "R"
                        strAtai = strAtai & ":労務"
                    Case "Z"
                        strAtai = strAtai & ":材料"
                    Case "S"
                        strAtai = strAtai & ":市場単価"
                End Select
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP構成比_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' The basis ratio SPr goes on the first line and the district ratio SPr_2 on an
            ' optional second line.
            Dim strKijyun As String = M900から値の取り出し(rec, "SPr", "")
            If IsNumeric(strKijyun) Then
                ' Numeric text is normalised to two decimals, so "12.5" becomes "12.50".
                ' Non-numeric text is kept as read.
                strKijyun = Format(CDec(strKijyun), "#,##0.00")
            End If
            If Trim(strKijyun) <> "" Then
                ' Left-padding and then Right(…, 7) right-aligns the value in a 7-character field.
                ' "12.50" gives " 12.50%". A longer value such as "1,234.56%" keeps only its
                ' rightmost 7 characters.
                strAtai = Right("      " & strKijyun & "%", 7)
            End If
            Dim strChiku As String = M900から値の取り出し(rec, "SPr_2", "")
            If IsNumeric(strChiku) Then
                strChiku = Format(CDec(strChiku), "#,##0.00")
            End If
            ' If the basis line was blank, strAtai keeps its incoming value and the district line
            ' is still appended after a line break, marked with "(地区)".
            If strChiku <> "" Then
                strAtai = strAtai & vbCrLf & Right("      " & strChiku & "%", 7) & "(地区)"
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP構成比_基準のみ_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strKijyun As String = M900から値の取り出し(rec, "SPr", "")
            If IsNumeric(strKijyun) Then
                ' With gblnIH版 set, every numeric value gets two decimals. Otherwise only 0 and
                ' 100 are reformatted, to "0" and "100", and other numbers keep their stored text.
                If gblnIH版 Then
                    strKijyun = Format(CDec(strKijyun), "#,##0.00")
                ElseIf CDec(strKijyun) = 0D OrElse CDec(strKijyun) = 100D Then
                    ' For example, "100.00" becomes "100", which pads to "   100%".
                    strKijyun = Format(CDec(strKijyun), "#,##0")
                End If
            End If
            If Trim(strKijyun) <> "" Then
                strAtai = Right("      " & strKijyun & "%", 7)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP構成比_地区のみ_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strChiku As String = M900から値の取り出し(rec, "SPr_2", "")
            If IsNumeric(strChiku) Then
                If gblnIH版 Then
                    ' The IH variant always shows three decimals. The other format drops trailing
                    ' zeros, so "2.500" becomes "2.5" and "3.000" becomes "3".
                    strChiku = Format(CDec(strChiku), "#,##0.000")
                Else
                    strChiku = Format(CDec(strChiku), "#,##0.###")
                End If
            End If
            If strChiku <> "" Then
                ' The result is appended after a line break to whatever strAtai already holds,
                ' right-aligned in an 8-character field. With an empty strAtai, the text begins
                ' with the line break.
                strAtai = strAtai & vbCrLf & Right("       " & strChiku & "%", 8)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP地区単価_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            strAtai = M900から値の取り出し(rec, "SPT_2", "")
            ' Only numeric district unit prices are passed to 数値項目_小数桁合わせ, using the "金額" rule and
            ' the template item's properties. Other text is printed as stored.
            If IsNumeric(strAtai) Then
                strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP基準単価_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            strAtai = M900から値の取り出し(rec, "SPT", "")
            ' This applies the same amount formatting as the district price, but to the basis unit
            ' price SPT.
            If IsNumeric(strAtai) Then
                strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP基準名称_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' The name is printed as read, with no formatting. Failures here return False without
            ' writing to either log.
            strAtai = M900から値の取り出し(rec, "SPKijyun_Meisyo", "")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細SP基準規格_枠(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            ' The specification text is printed as read from SPKikaku.
            strAtai = M900から値の取り出し(rec, "SPKikaku", "")
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細階層行(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String, bln表題 As Boolean) As Boolean
        Try
            ' Heading rows never show a line number.
            If bln表題 Then
                strAtai = ""
                Return True
            End If

            Dim strYobi1 As String = ""
            If rec.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1 = rec.U040_M032_M_予備1
            End If
            Dim strYobi1_2 As String = ""
            If rec_2.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1_2 = rec_2.U040_M032_M_予備1
            End If
            ' 予備1 is taken from both records, with Nothing treated as "". When the chosen text
            ' contains "A011=その他", the row prints blank.
            If 基準枠による分岐_文字(strYobi1, strYobi1_2).Contains("A011=その他") Then
                strAtai = ""
                Return True
            End If

            Dim strGyo As String = ""
            ' A missing line number becomes "" for that side before the two values are reconciled.
            If rec.U000_L003_設計書階層行.HasValue Then
                strGyo = CStr(rec.U000_L003_設計書階層行.Value)
            End If
            Dim strGyo_2 As String = ""
            If rec_2.U000_L003_設計書階層行.HasValue Then
                strGyo_2 = CStr(rec_2.U000_L003_設計書階層行.Value)
            End If
            strAtai = 基準枠による分岐_文字(strGyo, strGyo_2)
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細経費有り無し(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strYobi1 As String = ""
            If rec.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1 = rec.U040_M032_M_予備1
            End If
            Dim strYobi1_2 As String = ""
            If rec_2.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1_2 = rec_2.U040_M032_M_予備1
            End If
            ' The same "A011=その他" rule as the line-number item blanks this cell.
            If 基準枠による分岐_文字(strYobi1, strYobi1_2).Contains("A011=その他") Then
                strAtai = ""
                Return True
            End If

            Dim intSekisanNo As Integer
            Dim intSekisanNo1 As Integer = 0
            If rec.U000_L001_設計書階層積算No.HasValue Then
                intSekisanNo1 = rec.U000_L001_設計書階層積算No.Value
            End If
            Dim intSekisanNo2 As Integer = 0
            If rec_2.U000_L001_設計書階層積算No.HasValue Then
                intSekisanNo2 = rec_2.U000_L001_設計書階層積算No.Value
            End If
            ' The 積算No used for the search comes from 基準枠による分岐_数値 called with False, and a missing
            ' value on either side counts as 0.
            intSekisanNo = CInt(基準枠による分岐_数値(CStr(intSekisanNo1), CStr(intSekisanNo2), rec, rec_2, False))

            Dim intKeta As Integer = 0
            ' The design-document dataset and the work dataset are searched with identical logic,
            ' so a change to one branch has to be mirrored in the other.
            If Global_Variable.Sekkeisyo_Data Then
                For Each rowT000 As DataSet_Sekkeisyo.T000Row In _dsSekkeisyo.T000
                    If rowT000.L001_設計書階層積算No = intSekisanNo Then
                        ' Siblings are matched against the parent No of rec, not rec_2.
                        If rowT000.L004_設計書階層親No = rec.U000_L004_設計書階層親No Then
                            For Each rowT040 As DataSet_Sekkeisyo.T040Row In _dsSekkeisyo.T040
                                ' As in the work-data branch below, the outer loop stops at the
                                ' first matching sibling, which decides intKeta.
                                If rowT040.L001_積算No = intSekisanNo AndAlso rowT000.L002_設計書階層カウントNo = rowT040.L002_階層ID AndAlso Not rowT040.IsM032_M_予備1Null() AndAlso rowT040.M032_M_予備1.Contains("A011=その他") AndAlso rowT040.I011_集計 > 0 Then
                                    ' The bit position is the last digit of 集計. For 集計 = 23,
                                    ' intKeta is 3. A 集計 ending in 0 leaves intKeta at 0, so the
                                    ' search continues.
                                    intKeta = CInt(Right(rowT040.I011_集計.ToString(), 1))
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If intKeta > 0 Then
                        Exit For
                    End If
                Next
            Else
                For Each rowU000 As DataSet_Sagyo.U000Row In _dsSagyo.U000
                    If rowU000.L001_設計書階層積算No = intSekisanNo Then
                        If rowU000.L004_設計書階層親No = rec.U000_L004_設計書階層親No Then
                            For Each rowU040 As DataSet_Sagyo.U040Row In _dsSagyo.U040
                                If rowU040.L001_積算No = intSekisanNo AndAlso rowU000.L002_設計書階層カウントNo = rowU040.L002_階層ID AndAlso Not rowU040.IsM032_M_予備1Null() AndAlso rowU040.M032_M_予備1.Contains("A011=その他") AndAlso rowU040.I011_集計 > 0 Then
                                    intKeta = CInt(Right(rowU040.I011_集計.ToString(), 1))
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If intKeta > 0 Then
                        Exit For
                    End If
                Next
            End If

            ' When no sibling qualifies, intKeta stays 0 and strAtai keeps its incoming value.
            If intKeta > 0 Then
                Dim strHikei As String = ""
                If rec.U040_I010_被系.HasValue Then
                    strHikei = CStr(rec.U040_I010_被系.Value)
                End If
                Dim strHikei_2 As String = ""
                If rec_2.U040_I010_被系.HasValue Then
                    strHikei_2 = CStr(rec_2.U040_I010_被系.Value)
                End If
                Dim intHikei As Integer
                If Integer.TryParse(基準枠による分岐_文字(strHikei, strHikei_2), intHikei) Then
                    ' intKeta counts bits from the right, starting at 1. For 被系 = 5 the bit string
                    ' is "101": intKeta 3 reads "1" and gives "有り", while intKeta 2 reads "0" and
                    ' gives "無し".
                    Dim strBit As String = Convert.ToString(intHikei, 2)
                    ' A bit position beyond the length of the binary string counts as an unset
                    ' bit. If the chosen 被系 text does not parse as an integer, strAtai is left
                    ' unchanged.
                    If strBit.Length < intKeta Then
                        strAtai = "無し"
                    Else
                        Select Case strBit.Substring(strBit.Length - intKeta, 1)
                            Case "0"
                                strAtai = "無し"
                            Case "1"
                                strAtai = "有り"
                        End Select
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    Private Function 項目計算_標準_明細被集計足し算文字列式(rec As H2Classes.Model.Row_U000_U040, rec_2 As H2Classes.Model.Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strYobi1 As String = ""
            If rec.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1 = rec.U040_M032_M_予備1
            End If
            Dim strYobi1_2 As String = ""
            If rec_2.U040_M032_M_予備1 IsNot Nothing Then
                strYobi1_2 = rec_2.U040_M032_M_予備1
            End If
            ' Rows marked "A011=その他" print blank here as well.
            If 基準枠による分岐_文字(strYobi1, strYobi1_2).Contains("A011=その他") Then
                strAtai = ""
                Return True
            End If

            Dim intKeta As Integer = 0
            Dim strSyukei As String = ""
            If rec.U040_I011_集計.HasValue Then
                strSyukei = CStr(rec.U040_I011_集計.Value)
            End If
            Dim strSyukei_2 As String = ""
            If rec_2.U040_I011_集計.HasValue Then
                strSyukei_2 = CStr(rec_2.U040_I011_集計.Value)
            End If
            Dim strSyukeiValue As String = 基準枠による分岐_文字(strSyukei, strSyukei_2)
            Dim intSyukei As Integer = 0
            ' intKeta comes from the row's own 集計, not from a sibling's. It is set only when the
            ' chosen value parses as a positive integer. For example, 集計 = 12 gives bit position
            ' 2.
            If Integer.TryParse(strSyukeiValue, intSyukei) AndAlso intSyukei > 0 Then
                intKeta = CInt(Right(strSyukeiValue, 1))
            End If

            Dim intSekisanNo1 As Integer = 0
            If rec.U000_L001_設計書階層積算No.HasValue Then
                intSekisanNo1 = rec.U000_L001_設計書階層積算No.Value
            End If
            Dim intSekisanNo2 As Integer = 0
            If rec_2.U000_L001_設計書階層積算No.HasValue Then
                intSekisanNo2 = rec_2.U000_L001_設計書階層積算No.Value
            End If
            Dim intSekisanNo As Integer = CInt(基準枠による分岐_数値(CStr(intSekisanNo1), CStr(intSekisanNo2), rec, rec_2, False))

            ' Without a bit position the formula is not built and strAtai is returned as received.
            If intKeta > 0 Then
                If Global_Variable.Sekkeisyo_Data Then
                    ' Sorting by parent No and then line No makes the terms come out in line order
                    ' within the parent.
                    For Each rowT000 As DataSet_Sekkeisyo.T000Row In _dsSekkeisyo.T000.OrderBy(Function(row) row.L004_設計書階層親No).ThenBy(Function(row) row.L003_設計書階層行)
                        If rowT000.L001_設計書階層積算No = intSekisanNo Then
                            If rowT000.L004_設計書階層親No = rec.U000_L004_設計書階層親No Then
                                For Each rowT040 As DataSet_Sekkeisyo.T040Row In _dsSekkeisyo.T040
                                    ' Every sibling with the same 積算No and parent No whose T040
                                    ' row has that bit set in 被系 adds a term. This loop does not
                                    ' stop at the first match.
                                    If rowT040.L001_積算No = intSekisanNo AndAlso rowT000.L002_設計書階層カウントNo = rowT040.L002_階層ID Then
                                        Dim strBit As String = Convert.ToString(rowT040.I010_被系, 2)
                                        If strBit.Length >= intKeta AndAlso strBit.Substring(strBit.Length - intKeta, 1) = "1" Then
                                            ' A "+" separator is added only when text is already
                                            ' present, which includes any text strAtai held on
                                            ' entry.
                                            If Not String.IsNullOrWhiteSpace(strAtai) Then
                                                strAtai = strAtai & "+"
                                            End If
                                            strAtai = strAtai & "K" & rowT000.L003_設計書階層行.ToString("00")
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                Else
                    ' This mirrors the design-document branch on the work dataset, with the same
                    ' ordering and the same bit test on U040.
                    For Each rowU000 As DataSet_Sagyo.U000Row In _dsSagyo.U000.OrderBy(Function(row) row.L004_設計書階層親No).ThenBy(Function(row) row.L003_設計書階層行)
                        If rowU000.L001_設計書階層積算No = intSekisanNo Then
                            If rowU000.L004_設計書階層親No = rec.U000_L004_設計書階層親No Then
                                For Each rowU040 As DataSet_Sagyo.U040Row In _dsSagyo.U040
                                    If rowU040.L001_積算No = intSekisanNo AndAlso rowU000.L002_設計書階層カウントNo = rowU040.L002_階層ID Then
                                        Dim strBit As String = Convert.ToString(rowU040.I010_被系, 2)
                                        If strBit.Length >= intKeta AndAlso strBit.Substring(strBit.Length - intKeta, 1) = "1" Then
                                            If Not String.IsNullOrWhiteSpace(strAtai) Then
                                                strAtai = strAtai & "+"
                                            End If
                                            strAtai = strAtai & "K" & rowU000.L003_設計書階層行.ToString("00")
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
