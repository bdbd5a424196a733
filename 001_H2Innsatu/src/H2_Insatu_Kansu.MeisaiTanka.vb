' These members of H2_Insatu_Kansu build the printed text for detail-row cells: quantity rate,
' quantity, unit price, unit-price rate, category, coefficient, unit, remarks and reference page.
' Each one reads the same field from two frame records, rec and rec_2, and reduces them to one
' value through 基準枠による分岐_数値 or 基準枠による分岐_文字. Numeric results then go through 数値項目_小数桁合わせ with a key
' such as "単価". The result is written to the ByRef strAtai, and the Boolean return reports
' success. Most methods catch exceptions, log them to both the event log and the file log, put
' strValue back into strAtai and return False. Several thin wrappers call a core method and then
' post-process its text, and they read shared state such as 印刷変数_枠, _明細種別 and _dic定数.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports H2Classes.Model
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Partial Public Class H2_Insatu_Kansu
    Implements IDisposable


    ''' <summary>
    ''' Builds the quantity-rate cell from the "数量率" parameter packed into M_予備2 of each frame. Both
    ''' rec and rec_2 must be non-Nothing; otherwise the Catch logs the error and returns False.
    ''' </summary>
    Private Function 項目計算_標準_明細数量率_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strValue As String, ByRef strAtai As String, _
枠1と枠2が異なる時のみ出力する As Boolean, ByVal bln表題 As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            ' A title row prints an empty cell and never reads the records.
            If bln表題 = True Then
                strAtai = ""
                Return True
            End If

            Dim strValue1 As String = ""
            Dim strData1 As String = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)

            ' PrmGet pulls the named "数量率" entry out of the packed 予備2 text.
            strValue1 = skdata.PrmGet(strData1, "数量率")

            ' When no rate is stored, a non-zero 係数 is used instead, converted to text (for
            ' example 1.5 becomes "1.5"). A zero or missing coefficient leaves the rate blank.
            If String.IsNullOrWhiteSpace(strValue1) Then
                If rec.U040_C020_係数.HasValue Then
                    If rec.U040_C020_係数 = 0 Then
                    Else
                        strValue1 = rec.U040_C020_係数
                    End If
                End If
            End If

            ' Frame 2 follows the same rule as frame 1: first the "数量率" parameter, then a non-zero
            ' 係数 as fallback.
            Dim strData2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M900_M_予備2)

            strData1 = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)

            strData2 = skdata.PrmGet(strData2, "数量率")

            If String.IsNullOrWhiteSpace(strData2) Then
                If rec_2.U040_C020_係数.HasValue Then
                    If rec_2.U040_C020_係数 = 0 Then
                    Else
                        strData2 = rec_2.U040_C020_係数
                    End If


            End If
        End If

            strAtai = Me.基準枠による分岐_数値(strValue1, strData2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)

            ' The combined result may come back as "prefix:value". With exactly one colon only the
            ' part after it is kept, so "x:1.25" becomes "1.25". Text without a colon passes
            ' through unchanged, and text with two or more colons is left as it is.
            Dim arrVal() As String = Split(strAtai, ":")
            If UBound(arrVal) = 0 Then
                strAtai = arrVal(0)
            ElseIf UBound(arrVal) = 1 Then
                strAtai = arrVal(1)
            End If

            ' Only text that parses as a number is reformatted to the template's decimal places,
            ' so blank or non-numeric text prints as it is.
            If IsNumeric(strAtai) Then
                strAtai = Me.数値項目_小数桁合わせ("数量率", strAtai, RecTemplateKomokuProperty)
            End If

            Return True

        Catch ex As Exception
            ' Unlike the other Catch blocks, this one does not reset strAtai to strValue, so
            ' strAtai keeps whatever was assigned before the exception.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the standard quantity calculation with "print only when frames differ" set to True,
    ''' then shows a leading minus as ▲. For example, "-12.5" becomes "▲12.5". The callee's Boolean
    ''' result is ignored.
    ''' </summary>
    Private Function 項目計算_標準_明細数量_マイナス三角_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strValue As String, ByRef strAtai As String, ByVal bln表題 As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            Me.項目計算_標準_明細数量_枠1_枠2(Nothing, Nothing, rec, rec_2, recTemplateProperty, strValue, strAtai, True, bln表題, RecTemplateKomokuProperty)
            ' If the callee left strAtai as Nothing, StartsWith throws and the Catch puts strValue
            ' back. Replace changes every "-" in the text, not only the first one.
            If strAtai.StartsWith("-") Then
                strAtai = strAtai.Replace("-", "▲")
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For unit-price contracts, detail types containing 直工積上 always print a formatted quantity of
    ''' 1. All other types fall back to the standard quantity with the differ-only flag on and the
    ''' title flag off.
    ''' </summary>
    Private Function 項目計算_単価契約_明細数量_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, ByRef strValue As String, ByRef strAtai As String, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            If Me._明細種別.Contains("直工積上") Then
                strAtai = "1"
                strAtai = Me.数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
            Else
                Me.項目計算_標準_明細数量_枠1_枠2(Nothing, Nothing, rec, rec_2, recTemplateProperty, strValue, strAtai, True, False, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Core unit-price calculation. The special cases are checked in a fixed order: frame-2
    ''' placeholders, then title rows, then the C011 price, then the ％ miscellaneous-cost display.
    ''' </summary>
    Private Function 項目計算_標準_明細単価_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, _
recTemplateProperty As TemplateProperty, _
枠1と枠2が異なる時のみ出力する As Boolean, _
ByVal bln表題 As Boolean, _
RecTemplateKomokuProperty As TemplateKomokuProperty _
) As Boolean
        Try

            ' When printing frame 2 with no frame-2 record, the cell is blank if rec is missing or
            ' its 区分 is "W"; otherwise it is a formatted "0". `And` evaluates both sides here,
            ' which is harmless because neither side dereferences rec_2.
            If rec_2 Is Nothing And (Me.印刷変数_枠) = 2 Then
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = Me.数値項目_小数桁合わせ("単価", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If

            '見出し行の結果は率後ならブランク
            If rec_2 IsNot Nothing AndAlso
               (rec_2.U040_A000_カウントID = "" And rec_2.U040_A001_明細ID = "" And rec_2.U040_A006_区分 = "" And
            rec_2.U040_A011_名称 = "" And rec_2.U040_A012_規格 = "") AndAlso Me.印刷変数_枠 = 2 Then
                ' A frame-2 record whose ID, category, name and spec fields are all empty is
                ' treated like a missing one. It gets the same blank or "0" result.
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = Me.数値項目_小数桁合わせ("単価", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If
            ' The title check comes after the frame-2 checks, so on frame 2 a placeholder row
            ' prints "0" even when bln表題 is True.
            If bln表題 = True Then
                strAtai = ""
                Return True
            End If


            ' rec must be present from here on; a Nothing rec throws and ends in the Catch.
            Dim strValue1 As String = DBフィールドから値の取り出し(rec, rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)

            ' With no second frame there is nothing to compare, so frame 1's price is used
            ' directly.
            If rec_2 Is Nothing Then
                strAtai = strValue1
            Else

                Dim strValue2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)

                strAtai = Me.基準枠による分岐_数値(strValue1, strValue2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            End If


            ' Both sides are widened and lower-cased before comparison, so a half-width "%" in the
            ' template setting matches the full-width "％". In that mode, a row with a non-zero 係数
            ' shows its 諸雑費対象額 from M900 instead of the unit price, or blank if that value is not
            ' numeric.
            If LCase(StrConv(skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), VbStrConv.Wide, 0)) = LCase(StrConv("％", VbStrConv.Wide, 0)) Then
                ' The coefficient is taken from the record of the frame being printed. A missing
                ' 係数 compares as Nothing, and If treats that as false, so the price is kept.
                Dim rec係数 As Row_U000_U040 = If(Me.印刷変数_枠 = Define.enmKikaku.Waku2, rec_2, rec)
                If rec係数.U040_C020_係数 <> 0 Then
                    strValue1 = M900から値の取り出し(rec係数, "諸雑費対象額", "")
                    If IsNumeric(strValue1) Then
                        strAtai = strValue1
                    Else
                        strAtai = ""
                    End If

                End If

            End If

            If IsNumeric(strAtai) Then
                strAtai = Me.数値項目_小数桁合わせ("単価", strAtai, RecTemplateKomokuProperty)
            End If
            Return True

        Catch ex As Exception
            ' On failure the caller's original cell text is put back before logging.
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the standard unit price, except that rows whose resolved name contains 交通誘導警備員 print
    ''' a blank price.
    ''' </summary>
    Private Function 項目計算_標準_明細単価_枠1_枠2_交通誘導警備員は空白(
        rec As Row_U000_U040,
        rec_2 As Row_U000_U040,
        strValue As String, 
        ByRef strAtai As String, 
        recTemplateProperty As TemplateProperty,
        枠1と枠2が異なる時のみ出力する As Boolean, 
        ByVal bln表題 As Boolean,
        RecTemplateKomokuProperty As TemplateKomokuProperty 
        ) As Boolean
        Try
            Dim strNameStep As String = ""
            ' The name is resolved with the same two frames first. If that step fails, False is
            ' returned and strAtai is left untouched.
            If Not 項目計算_標準_明細名称_枠(rec, rec_2, strValue, strNameStep) Then
                Return False
            End If

            If strNameStep.Contains("交通誘導警備員") Then
                strAtai = ""
            Else
                If Not 項目計算_標準_明細単価_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, 枠1と枠2が異なる時のみ出力する, bln表題, RecTemplateKomokuProperty) Then
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unit price after rate. There is no Try here, so exceptions reach the caller. rec_2 must be
    ''' non-Nothing, because its 予備2 is read unconditionally.
    ''' </summary>
    Private Function 項目計算_標準_明細単価率後_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, _
枠1と枠2が異なる時のみ出力する As Boolean, ByVal bln表題 As Boolean, _
RecTemplateKomokuProperty As TemplateKomokuProperty _
) As Boolean
        Dim strValue1 As String = ""

        Dim strData1 As String = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)

        ' Each frame prefers its stored "単価率後" parameter and falls back to the plain C011 unit
        ' price.
        strValue1 = skdata.PrmGet(strData1, "単価率後")

        If String.IsNullOrWhiteSpace(strValue1) Then
            strValue1 = DBフィールドから値の取り出し(rec, rec.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
        End If

        Dim strValue2 As String

        Dim strData2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M900_M_予備2)

        strValue2 = skdata.PrmGet(strData2, "単価率後")

        If String.IsNullOrWhiteSpace(strValue2) Then
            strValue2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_C011_単価_単位当り_I055で計上の場合は_C051PlusC052PlusC052_になる)
        End If

        ' Only when both frames are empty after the fallback does the full unit-price logic run,
        ' with its title and frame-2 rules. Its return value is ignored, and this method still
        ' returns True.
        If String.IsNullOrEmpty(strValue1) And String.IsNullOrEmpty(strValue2) Then
            項目計算_標準_明細単価_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, 枠1と枠2が異なる時のみ出力する, bln表題, RecTemplateKomokuProperty)
        Else
            strAtai = Me.基準枠による分岐_数値(strValue1, strValue2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            If IsNumeric(strAtai) Then
                strAtai = Me.数値項目_小数桁合わせ("単価", strAtai, RecTemplateKomokuProperty)
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Unit-price rate taken only from the "単価率" parameter of each frame, with no coefficient or
    ''' price fallback. Without a Try, a Nothing record throws straight to the caller.
    ''' </summary>
    Private Function 項目計算_標準_明細単価率_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, ByVal 枠1と枠2が異なる時のみ出力する As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Dim strValue1 As String = ""

        Dim strData1 As String = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)

        strValue1 = skdata.PrmGet(strData1, "単価率")

        Dim strValue2 As String

        Dim strData2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M900_M_予備2)

        strData1 = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)

        strValue2 = skdata.PrmGet(strData2, "単価率")


        strAtai = Me.基準枠による分岐_数値(strValue1, strValue2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)

        ' Same colon rule as the quantity rate: for a single "prefix:value" pair, only the value
        ' is kept.
        Dim arrVal() As String = Split(strAtai, ":")
        If UBound(arrVal) = 0 Then
            strAtai = arrVal(0)
        ElseIf UBound(arrVal) = 1 Then
            strAtai = arrVal(1)
        End If

        If IsNumeric(strAtai) Then
            ' The decimal places come from the "単価率" setting, not from "単価".
            strAtai = Me.数値項目_小数桁合わせ("単価率", strAtai, RecTemplateKomokuProperty)
        End If

        Return True
    End Function
    ''' <summary>
    ''' Standard unit price with the differ-only flag set to True, and a leading minus shown as ▲;
    ''' for example, "-300" becomes "▲300".
    ''' </summary>
    Private Function 項目計算_標準_明細単価_マイナス三角_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, ByVal bln表題 As Boolean, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            Me.項目計算_標準_明細単価_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty)
            If strAtai.StartsWith("-") Then
                strAtai = strAtai.Replace("-", "▲")
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' For unit-price contracts, detail types containing 直工積上 print no unit price. Other types use
    ''' the standard price with the title flag off.
    ''' </summary>
    Private Function 項目計算_単価契約_明細単価_枠1_枠2(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            If Me._明細種別.Contains("直工積上") Then
                strAtai = ""
            Else
                Me.項目計算_標準_明細単価_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, False, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Category text from both frames is compared as strings. Both records are dereferenced, so
    ''' either being Nothing ends in the Catch.
    ''' </summary>
    Private Function 項目計算_標準_明細区分A006_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strValue1 As String = ""
            Dim strValue2 As String = ""
            strValue1 = rec.U040_A006_区分
            strValue2 = rec_2.U040_A006_区分
            strAtai = Me.基準枠による分岐_文字(strValue1, strValue2)
            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Shows the frame coefficient as a percentage with two leading spaces and one decimal place;
    ''' for example, 0.125 becomes "  12.5%". Zero or negative values print blank. Text that does
    ''' not parse is left as 係数_枠1_枠2 returned it.
    ''' </summary>
    Private Function 項目計算_標準_明細係数(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String, recTemplateProperty As TemplateProperty, RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try
            Dim value As Decimal

            If Me.係数_枠1_枠2(rec, rec_2, strAtai) Then
                If Decimal.TryParse(strAtai, value) Then
                    If value > 0 Then
                        strAtai = "  " & Format(value * 100, "#0.0") & "%"
                    Else
                        strAtai = ""
                    End If
                End If
            End If


            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rows whose resolved name contains 交通誘導警備員 always show the unit "式". All others use the
    ''' standard unit logic.
    ''' </summary>
    Private Function 項目計算_標準_明細単位_枠_交通誘導警備員は式固定(rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strNameStep As String = ""
            If Not 項目計算_標準_明細名称_枠(rec, rec_2, strValue, strNameStep) Then
                Return False
            End If

            If strNameStep.Contains("交通誘導警備員") Then
                strAtai = "式"
            Else
                ' Nothing is passed for both row lists, so the エスティマ summary-row check inside the
                ' unit logic is always skipped on this path.
                If Not 項目計算_標準_明細単位_枠(Nothing, Nothing, rec, rec_2, recTemplateProperty, strValue, strAtai) Then
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves the unit text for the two frames. A literal override, the エスティマ summary-row rule
    ''' and the ％ display rule can each replace the field values.
    ''' </summary>
    Private Function 項目計算_標準_明細単位_枠(lstU000_U040_Waku_1 As List(Of Row_U000_U040), lstU000_U040_Waku_2 As List(Of Row_U000_U040), rec As Row_U000_U040, rec_2 As Row_U000_U040, recTemplateProperty As TemplateProperty, strValue As String, ByRef strAtai As String) As Boolean
        Dim strValue1 As String = ""
        Dim strValue2 As String = ""
        ' PrmGet here runs on this local SkStringData instance rather than on the skdata
        ' referenced by the other methods.
        Dim skdata As New SkClasses.Common.SkStringMath.SkStringData()
        Try

            ' A cell definition containing "置換_" is a literal: every occurrence of the marker is
            ' removed and the rest is printed, so "置換_式" becomes "式".
            If strValue.Contains("置換_") Then
                strAtai = Replace(strValue, "置換_", "")
                Return True
            End If

            ' The summary-row blank applies only when the constant exists and equals "有効にする", both
            ' lists are supplied, and エスティマ集計行有無 reports a summary row.
            If Me._dic定数.ContainsKey("エスティマ様式の集計行対応") Then
                If Me._dic定数("エスティマ様式の集計行対応") = "有効にする" Then
                    'エスティマ 見出し
                    If (Not lstU000_U040_Waku_1 Is Nothing) AndAlso (Not lstU000_U040_Waku_2 Is Nothing) AndAlso Me.エスティマ集計行有無(lstU000_U040_Waku_1, lstU000_U040_Waku_2, rec, rec_2, True) = True Then
                        strAtai = ""
                        Return True
                    End If
                End If
            End If

            ' 総括表用単位 replaces the unit only when A014 already has a value. A summary-table unit on
            ' a record with an empty A014 is ignored.
            If Not String.IsNullOrEmpty(rec.U040_A014_単位) Then
                strValue1 = rec.U040_A014_単位

                If rec.U040_A050_総括表用単位 <> "" Then
                    strValue1 = rec.U040_A050_総括表用単位
                End If
            End If

            If Not String.IsNullOrEmpty(rec_2.U040_A014_単位) Then
                strValue2 = rec_2.U040_A014_単位
                If rec_2.U040_A050_総括表用単位 <> "" Then
                    strValue2 = rec_2.U040_A050_総括表用単位
                End If
            End If

            strAtai = Me.基準枠による分岐_文字(strValue1, strValue2)

            ' Uses the same ％ rule as the unit price, so a price shown as 諸雑費対象額 is labelled "％"
            ' in its unit column.
            If LCase(StrConv(skdata.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), VbStrConv.Wide, 0)) = LCase(StrConv("％", VbStrConv.Wide, 0)) Then
                Dim rec係数 As Row_U000_U040 = If(Me.印刷変数_枠 = Define.enmKikaku.Waku2, rec_2, rec)
                If rec係数.U040_C020_係数 <> 0 Then
                    strAtai = "％"
                End If

            End If


            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds remarks by combining A013 and A016 for each frame before the frames are compared.
    ''' </summary>
    Private Function 項目計算_標準_明細備考_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Dim objStr As New SkStringMath()
        Dim arr1(2) As String
        Dim arr2(2) As String
        Dim strValue1 As String = ""
        Dim strValue2 As String = ""

        Try

            ' Without A013, the detail remark A016 is used alone. Otherwise A013 is passed through
            ' the "取り消し" string function with "割増賃金比" and ";" as arguments. A016 is appended to
            ' the output, and the result is left-trimmed.
            If String.IsNullOrEmpty(rec.U040_A013_備考) Then
                strValue1 = DBフィールドから値の取り出し(rec, rec.U040_A016_明細備考)
            Else
                arr1(0) = DBフィールドから値の取り出し(rec, rec.U040_A013_備考)
                arr1(1) = "割増賃金比"
                arr1(2) = ";"

                strValue1 = LTrim(objStr.Function_String("取り消し", arr1) & DBフィールドから値の取り出し(rec, rec.U040_A016_明細備考))
            End If

            If String.IsNullOrEmpty(rec_2.U040_A013_備考) Then
                strValue2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_A016_明細備考)
            Else
                arr2(0) = DBフィールドから値の取り出し(rec_2, rec_2.U040_A013_備考)
                arr2(1) = "割増賃金比"
                arr2(2) = ";"

                strValue2 = LTrim(objStr.Function_String("取り消し", arr2) & DBフィールドから値の取り出し(rec_2, rec_2.U040_A016_明細備考))
            End If

            strAtai = Me.基準枠による分岐_文字(strValue1, strValue2)


            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Compares only the A013 remark of the two frames.
    ''' </summary>
    Private Function 項目計算_標準_明細備考(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strValue1 As String = DBフィールドから値の取り出し(rec, rec.U040_A013_備考)
            Dim strValue2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A013_備考)

            strAtai = Me.基準枠による分岐_文字(strValue1, strValue2)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Compares only the A016 detail remark of the two frames.
    ''' </summary>
    Private Function 項目計算_標準_明細明細備考_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Dim strValue1 As String = DBフィールドから値の取り出し(rec, rec.U040_A016_明細備考)
            Dim strValue2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_A016_明細備考)

            strAtai = Me.基準枠による分岐_文字(strValue1, strValue2)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Fills the reference-page cell using kind "B". 明細資料ページ_枠 writes straight into strAtai, and
    ''' its return value is not checked.
    ''' </summary>
    Private Function 項目計算_標準_明細資料ページ_標単_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Try
            Me.明細資料ページ_枠("B", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same as the method above, but passes kind "D" to 明細資料ページ_枠.
    ''' </summary>
    Private Function 項目計算_標準_明細資料ページ_標基_枠(rec As Row_U000_U040, rec_2 As Row_U000_U040, strValue As String, ByRef strAtai As String) As Boolean
        Dim rec単価 As Row_U000_U040 = New Row_U000_U040


        Try
            Me.明細資料ページ_枠("D", rec, rec_2, strValue, strAtai)

            Return True
        Catch ex As Exception
            strAtai = strValue
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return False
        End Try
    End Function


End Class
