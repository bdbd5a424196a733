' Builds the printed text of the amount, quantity and specification cells of detail rows. Each
' cell can draw on a frame-1 row (rec) and a frame-2 row (rec_2), and the frame returned by
' 印刷変数_枠() affects which row or value is used. The standard amount and quantity functions read
' both rows' fields and hand them to 基準枠による分岐_数値 or 基準枠による分岐_文字 to get one value. Specialised
' variants wrap them and override the result for particular names, flags or supplied-material
' categories. Many numeric results then pass through 数値項目_小数桁合わせ with "金額" or "数量" to get the
' template's decimal places.
Option Explicit On

Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.RoundOff
Imports SkClasses.Common.SkStringMath
Imports SkStringMath = SkClasses.Common.SkStringMath
Imports SkClasses.Common.SkLog
Imports SkClasses.WPF

Partial Public Class H2_Insatu_Kansu
    Implements IDisposable


#Region "項目値の取得"
#Region "項目値の取得_標準"

    ''' <summary>
    ''' 項目値の取得_標準_明細_規格
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_明細規格官庁用_枠(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal strValue As String, _
                                         ByRef strAtai As String) As Boolean

        Dim math As New SkStringMath.SkStringMath

        Try
            Dim strTEMP As String

            strTEMP = DBフィールドから値の取り出し(rec, rec.U040_A012_規格)

            Dim strTEMP_2 As String

            strTEMP_2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_A012_規格)

            ' Both frames' specs go to 基準枠による分岐_文字, and its result then passes through 取り消し. If
            ' rec or rec_2 is Nothing, the field access above throws and the catch handles it.
            strAtai = 基準枠による分岐_文字(strTEMP, strTEMP_2)
            strAtai = 取り消し(strAtai)

            Return True
        Catch ex As Exception
            ' Every Try block here ends the same way on an exception: strAtai is reset to the
            ' caller's strValue, the message is written as a warning to both the event log and the
            ' file log, and the function reports False.
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 項目値の取得_標準_明細_金額_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <param name="枠1と枠2が異なる時のみ出力する">警備員等の本体明細１行のみを表示したい場合Trueとする</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_明細金額_枠1_枠2(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal strValue As String, _
                                         ByRef strAtai As String, _
                                         ByVal recTemplateProperty As TemplateProperty, _
                                         ByVal 枠1と枠2が異なる時のみ出力する As Boolean, _
                                         ByVal bln表題 As Boolean, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try

            ' Handles frame-2 printing with no frame-2 row. The cell is blank when rec is also
            ' Nothing or rec is a 区分 "W" row. Otherwise it shows a zero amount formatted to the
            ' template's decimal places.
            If rec_2 Is Nothing And 印刷変数_枠() = Define.enmKikaku.Waku2 Then
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If
            ' A frame-2 row whose count ID, detail ID, 区分, name and spec are all empty is treated
            ' exactly like a missing one. AndAlso keeps these field checks from running on
            ' Nothing.
            If Not rec_2 Is Nothing AndAlso
                (rec_2.U040_A000_カウントID = "" And
                rec_2.U040_A001_明細ID = "" And
                rec_2.U040_A006_区分 = "" And
                rec_2.U040_A011_名称 = "" And
                rec_2.U040_A012_規格 = "") AndAlso
                印刷変数_枠() = Define.enmKikaku.Waku2 Then
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If

            Dim strTEMP As String
            ' From here on rec must not be Nothing. A missing rec throws and ends in the catch
            ' with strValue.
            strTEMP = DBフィールドから値の取り出し(rec, rec.U040_C012_金額)

            ' Without a frame-2 row the frame-1 C012 amount is used directly. In that case bln表題
            ' and the one-row flag have no effect.
            If rec_2 Is Nothing Then
                strAtai = strTEMP
            Else
                Dim strTEMP_2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_C012_金額)
                ' For title rows both frames read the C014 total instead of C012. The two values
                ' then go to 基準枠による分岐_数値 together with both rows and the one-row flag.
                If bln表題 Then
                    strTEMP = DBフィールドから値の取り出し(rec, rec.U040_C014_表題合計_経費明細_最低制限価格_調整金額)
                    strTEMP_2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_C014_表題合計_経費明細_最低制限価格_調整金額)
                Else
                    strTEMP = DBフィールドから値の取り出し(rec, rec.U040_C012_金額)
                    strTEMP_2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_C012_金額)
                End If
                strAtai = 基準枠による分岐_数値(strTEMP, strTEMP_2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            End If

            '2.21版対応追加 小数桁合わせパラメータ対応
            If IsNumeric(strAtai) Then
                ' Only numeric results are reformatted, so an empty or text result from the branch
                ' above passes through unchanged.
                strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 項目計算_標準_明細金額_スクラップ費0円_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    Private Function 項目計算_標準_明細金額_スクラップ費0円_枠1_枠2(ByVal rec As Row_U000_U040, _
                            ByVal rec_2 As Row_U000_U040, _
                            ByVal strValue As String, _
                            ByRef strAtai As String, _
                            ByVal 枠1と枠2が異なる時のみ出力する As Boolean, _
                             ByVal recTemplateProperty As TemplateProperty, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean
        Try

            Dim rec_temp As Row_U000_U040
            ' The scrap flag is read from the row of the frame being printed: rec for frame 1,
            ' rec_2 otherwise. A Nothing row here throws and falls to the catch.
            If 印刷変数_枠() = Define.enmKikaku.Waku1 Then
                rec_temp = rec
            Else
                rec_temp = rec_2
            End If
            If rec_temp.U040_I046_スクラップ費_0_設定しない_1_設定する = 1 Then
                ' A flagged row yields the bare string "0", without the decimal-place formatting
                ' that the amount path applies.
                strAtai = "0"
                Return True
            Else
                ' Otherwise the standard amount is computed with the title flag forced to False,
                ' and its success value is passed straight back.
                Return (項目計算_標準_明細金額_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, 枠1と枠2が異なる時のみ出力する, False, RecTemplateKomokuProperty))
            End If

        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 項目値の取得_標準_明細_金額_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_明細金額_マイナス三角_枠1_枠2(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal strValue As String, _
                                         ByRef strAtai As String, _
                                         ByVal recTemplateProperty As TemplateProperty,
                                         ByRef bln表題 As Boolean,
                                         ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            ' The call's Boolean result is ignored. If it failed, strAtai already holds strValue
            ' and the minus check below runs on that. The one-row flag is always True here.
            Call 項目計算_標準_明細金額_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, bln表題, RecTemplateKomokuProperty)
            ' Replace swaps every hyphen in the text, not only the leading one. For example,
            ' "-1,200" becomes "▲1,200".
            If strAtai.StartsWith("-") Then
                strAtai = strAtai.Replace("-", "▲")
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 項目値の取得_単価契約_明細_金額_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_単価契約_明細金額_枠1_枠2(ByVal rec As Row_U000_U040,
                                           ByVal rec_2 As Row_U000_U040, ByVal recTemplateProperty As TemplateProperty,
                                         ByVal strValue As String,
                                         ByRef strAtai As String, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            ' Rows whose 明細種別 contains "直工積上" show the unit price in the amount cell, and all
            ' others show the standard amount. Both calls fix the one-row flag to True and the
            ' title flag to False. Their results are dropped, so this function returns True unless
            ' it throws itself.
            If _明細種別.Contains("直工積上") Then
                Call 項目計算_標準_明細単価_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, False, RecTemplateKomokuProperty)
            Else
                Call 項目計算_標準_明細金額_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, False, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 単価契約_明細_金額_共通仮設無し_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_単価契約_明細金額_共通仮設費無し_枠1_枠2(ByVal rec As Row_U000_U040, _
                                        ByVal rec_2 As Row_U000_U040,
                                        ByVal recTemplateProperty As TemplateProperty,
                                        ByVal strValue As String, _
                                        ByRef strAtai As String, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            Dim strTEMP As String
            strTEMP = DBフィールドから値の取り出し(rec, rec.U040_A011_名称)
            Dim strTEMP_2 As String
            strTEMP_2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_A011_名称)
            ' Only an exact match of the chosen name with "*共通仮設費", leading asterisk included,
            ' blanks the cell. Names that merely contain it fall through to the unit-contract
            ' amount.
            If 基準枠による分岐_文字(strTEMP, strTEMP_2) = "*共通仮設費" Then
                strAtai = ""
            Else
                Call 項目計算_単価契約_明細金額_枠1_枠2(rec, rec_2, recTemplateProperty, strValue, strAtai, RecTemplateKomokuProperty)
            End If
            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 項目計算_広島市上水_明細金額_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_広島市上水_明細金額_枠1_枠2(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal strValue As String, _
                                         ByRef strAtai As String,
                                         ByVal recTemplateProperty As TemplateProperty, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            項目計算_標準_明細金額_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, False, RecTemplateKomokuProperty)

            ' The standard amount computed just above is kept unless the user aggregation class
            ' marks the row as supplied material. The class is read straight from both rows
            ' without DBフィールドから値の取り出し. A Nothing rec_2 therefore throws, and the catch replaces
            ' the amount with strValue.
            Dim str1 As String = rec.U040_A040_明細ユーザー集計区分
            Dim str2 As String = rec_2.U040_A040_明細ユーザー集計区分
            Dim strTemp As String = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
            If Not String.IsNullOrEmpty(strTemp) Then
                ' The class holds ';'-separated entries, and each listed name must equal a whole
                ' entry. "材料費;支給品費" matches on its second entry, while "支給品費A" matches nothing. A
                ' match sets the bare, unformatted string "0".
                Dim strDate As String() = strTemp.Split(";"c)
                If Array.IndexOf(strDate, "支給品費") > -1 Then
                    strAtai = "0"
                ElseIf Array.IndexOf(strDate, "支給管材費") > -1 Then
                    strAtai = "0"
                ElseIf Array.IndexOf(strDate, "支給特殊製品費") > -1 Then
                    strAtai = "0"
                ElseIf Array.IndexOf(strDate, "支給機器単体品・製作品") > -1 Then
                    strAtai = "0"
                ElseIf Array.IndexOf(strDate, "管・弁・機械類支給品") > -1 Then
                    strAtai = "0"
                ElseIf Array.IndexOf(strDate, "支給桁等購入費") > -1 Then
                    strAtai = "0"
                End If
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    '処分費超過額
    Private Function 項目計算_標準_明細金額_処分費超過額_枠1_枠2(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal strValue As String, _
                                         ByRef strAtai As String,
                                         ByVal recTemplateProperty As TemplateProperty, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try

            Dim strTEMP As String
            strTEMP = DBフィールドから値の取り出し(rec, rec.U040_A011_名称)

            Dim strTEMP_2 As String
            strTEMP_2 = DBフィールドから値の取り出し(rec_2, rec_2.U040_A011_名称)
            ' Rows whose chosen name contains "処分費超過額" take the C012 amount from both frames with
            ' the one-row flag on. This bypasses the missing-row and blank-row handling of the
            ' standard amount function.
            If 基準枠による分岐_文字(strTEMP, strTEMP_2).Contains("処分費超過額") Then
                Dim str1 As String = DBフィールドから値の取り出し(rec, rec.U040_C012_金額)

                Dim str2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_C012_金額)
                strAtai = 基準枠による分岐_数値(str1, str2, rec, rec_2, True)
                If IsNumeric(strAtai) Then
                    Dim math As New SkStringMath.SkStringMath
                    ' A numeric result is first passed through HasuSyori with the 四捨五入 mode and 0
                    ' digits, then formatted as an amount. Non-numeric results are left as
                    ' 基準枠による分岐_数値 returned them.
                    strAtai = CStr(math.HasuSyori("四捨五入", 0, strAtai))
                    strAtai = 数値項目_小数桁合わせ("金額", strAtai, RecTemplateKomokuProperty)
                End If
            Else
                ' All other rows use the standard amount with the one-row flag on and no title
                ' handling.
                Call 項目計算_標準_明細金額_枠1_枠2(rec, rec_2, strValue, strAtai, recTemplateProperty, True, False, RecTemplateKomokuProperty)
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Shows a quantity of 1 for any row whose resolved name contains 交通誘導警備員, and the standard
    ''' quantity otherwise. The name comes from 項目計算_標準_明細名称_枠 for the same pair of rows. If that
    ''' reports False, this function returns False without setting a quantity.
    ''' </summary>
    Private Function 項目計算_標準_明細数量_枠1_枠2_交通誘導警備員は1固定(ByVal rec As Row_U000_U040, _
                                         ByVal rec_2 As Row_U000_U040, _
                                         ByVal recTemplateProperty As TemplateProperty, ByRef strValue As String, ByRef strAtai As String, ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                                         ByVal bln表題 As Boolean, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try
            Dim strName As String = ""
            If Not 項目計算_標準_明細名称_枠(rec, rec_2, strValue, strName) Then
                Return False
            End If
            If strName.Contains("交通誘導警備員") Then
                strAtai = "1"
                strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
            Else
                ' Nothing is passed for both row lists, so the Estima aggregation-row check inside
                ' the standard quantity is skipped. strValue is ByRef, and the callee may clear
                ' it.
                If Not 項目計算_標準_明細数量_枠1_枠2(Nothing, Nothing, rec, rec_2, recTemplateProperty, strValue, strAtai, 枠1と枠2が異なる時のみ出力する, bln表題, RecTemplateKomokuProperty) Then
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 項目値の取得_標準_明細_数量_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <param name="枠1と枠2が異なる時のみ出力する">警備員等の本体明細１行のみを表示したい場合Trueとする</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_明細数量_枠1_枠2(ByVal lstU000_U040_Waku_1 As List(Of Row_U000_U040),
                                                    ByVal lstU000_U040_Waku_2 As List(Of Row_U000_U040),
                                                    ByVal rec As Row_U000_U040,
                                                    ByVal rec_2 As Row_U000_U040,
                                                    ByVal recTemplateProperty As TemplateProperty,
                                                    ByRef strValue As String,
                                                    ByRef strAtai As String,
                                                    ByVal 枠1と枠2が異なる時のみ出力する As Boolean,
                                                    ByVal bln表題 As Boolean,
                                                    ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean

        Try

            ' Missing or all-blank frame-2 rows are handled as in the amount function, but the
            ' zero is formatted as 数量.
            If rec_2 Is Nothing And 印刷変数_枠() = Define.enmKikaku.Waku2 Then
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If
            If Not rec_2 Is Nothing AndAlso
                (rec_2.U040_A000_カウントID = "" And
                rec_2.U040_A001_明細ID = "" And
                rec_2.U040_A006_区分 = "" And
                rec_2.U040_A011_名称 = "" And
                rec_2.U040_A012_規格 = "") AndAlso
                印刷変数_枠() = Define.enmKikaku.Waku2 Then
                If rec Is Nothing Then
                    strAtai = ""
                Else
                    If rec.U040_A006_区分 = "W" Then
                        strAtai = ""
                    Else
                        strAtai = "0"
                        strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
                    End If
                End If
                Return True
            End If

            ' Title rows are handed entirely to 項目計算_標準_表題算定数量_枠1_枠2, whose result is not checked.
            ' They skip everything below, including the clearing of strValue.
            If bln表題 Then
                項目計算_標準_表題算定数量_枠1_枠2(rec, rec_2, strValue, strAtai, RecTemplateKomokuProperty)
                Return True
            End If

            Dim math As New SkStringData

            ' The Estima check runs only when the constant exists with the value "有効にする" and both
            ' row lists were supplied. A row it identifies as an aggregation row is shown blank.
            If _dic定数.ContainsKey("エスティマ様式の集計行対応") _
                    AndAlso _dic定数("エスティマ様式の集計行対応") = "有効にする" _
                    AndAlso Not lstU000_U040_Waku_1 Is Nothing AndAlso Not lstU000_U040_Waku_2 Is Nothing Then


                If エスティマ集計行有無(lstU000_U040_Waku_1, lstU000_U040_Waku_2, rec, rec_2, 枠1と枠2が異なる時のみ出力する) Then
                    strAtai = ""
                    Return True
                End If
            End If

            Dim strTEMP As String = ""
            ' The summary-table quantity C050 takes precedence. It falls back to the raw C010
            ' quantity when C050 is Nothing or 0, so a summary quantity of 0 is never shown as
            ' such.
            If rec.U040_C050_総括表用数量 Is Nothing OrElse rec.U040_C050_総括表用数量 = 0 Then
                strTEMP = rec.U040_C010_数量.ToString
            Else
                strTEMP = rec.U040_C050_総括表用数量.ToString
            End If

            ' Without a frame-2 row the frame-1 quantity is used as is, whichever frame is
            ' printed.
            If rec_2 Is Nothing Then
                strAtai = strTEMP
            Else
                Dim strTEMP_2 As String = ""
                If rec_2.U040_C050_総括表用数量 Is Nothing OrElse rec_2.U040_C050_総括表用数量 = 0 Then
                    strTEMP_2 = rec_2.U040_C010_数量.ToString
                Else
                    strTEMP_2 = rec_2.U040_C050_総括表用数量.ToString
                End If
                strAtai = 基準枠による分岐_数値(strTEMP, strTEMP_2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            End If

            '2021.04.02時点の仕様(履歴の更新欄参照)
            Dim dbl数量 As Decimal
            ' Only a value that parses as Decimal is adjusted here. If the caller's strValue
            ' contains "置換_", that text replaces the quantity; for example, "置換_一式" prints "一式".
            ' Otherwise a zero quantity is blanked only when the unit of the printed frame's row
            ' is blank, so a zero with a unit such as "m" stays.
            If Decimal.TryParse(strAtai, dbl数量) = True Then
                If strValue.Contains("置換_") Then
                    strAtai = Replace(strValue, "置換_", "")
                Else
                    If dbl数量 = 0 Then
                        Dim str単位 As String = ""
                        If 印刷変数_枠() = Define.enmKikaku.Waku1 Then
                            str単位 = rec.U040_A014_単位
                        Else
                            If Not rec_2 Is Nothing Then
                                str単位 = rec_2.U040_A014_単位
                            End If
                        End If

                        If Trim(str単位) = "" Then
                            strAtai = ""
                        End If
                    End If
                End If
            End If


            ' "諸雑費表示単位" が「％」であれば、係数に１００を乗じて出力する

            strValue = ""
            ' strValue is cleared just before this test, so the caller sees "" and any later
            ' exception makes the catch return "". The 諸雑費表示単位 check widens and lower-cases both
            ' sides, so a half-width % in the template definition also matches ％.
            If (LCase(StrConv(math.PrmGet(recTemplateProperty.定義情報, "諸雑費表示単位"), VbStrConv.Wide)) = LCase(StrConv("％", VbStrConv.Wide))) Then

                Dim rec係数 As Row_U000_U040 = rec
                If 印刷変数_枠() = Define.enmKikaku.Waku2 AndAlso Not rec_2 Is Nothing Then
                    rec係数 = rec_2
                End If

                ' The coefficient comes from rec_2 when printing frame 2 and rec_2 exists,
                ' otherwise from rec. It replaces the quantity only if it is positive and the
                ' row's M900 諸雑費対象額 value is numeric; a coefficient of 0.25 then shows as 25
                ' before formatting.
                If rec係数.U040_C020_係数 > 0 Then

                    strTEMP = M900から値の取り出し(rec係数, "諸雑費対象額", "")
                    If IsNumeric(strTEMP) Then
                        strAtai = (rec係数.U040_C020_係数 * 100).ToString
                    End If
                End If

            End If


            '2.21版対応追加 小数桁合わせパラメータ対応
            strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)

            Return True
        Catch ex As Exception
            strAtai = strValue
            'エラー処理
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' エスティマ様式の集計行対応
    ''' </summary>
    ''' <param name="lstU000_U040_Waku_1"></param>
    ''' <param name="lstU000_U040_Waku_2"></param>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="枠1と枠2が異なる時のみ出力する"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function エスティマ集計行有無(ByVal lstU000_U040_Waku_1 As List(Of Row_U000_U040),
                                          ByVal lstU000_U040_Waku_2 As List(Of Row_U000_U040),
                                          ByVal rec As Row_U000_U040,
                                          ByVal rec_2 As Row_U000_U040,
                                          ByVal 枠1と枠2が異なる時のみ出力する As Boolean) As Boolean

        ' The frame-1 lookup matches rec's count ID and detail ID among rows accepted by
        ' 価格移動表が行っている現場代理人補正処理を施してはいけない行. The first match supplies its design class, which is 0
        ' when there is no match or the class is Nothing.
        Dim LinqTable2 =
            From
                a In lstU000_U040_Waku_1
            Where
                a.U040_A000_カウントID = rec.U040_A000_カウントID _
            AndAlso a.U040_A001_明細ID = rec.U040_A001_明細ID _
            AndAlso 価格移動表が行っている現場代理人補正処理を施してはいけない行(a)
            Select
                a


        Dim rec2 As Row_U000_U040 = LinqTable2.FirstOrDefault
        Dim setting1 As Short = 0
        If Not rec2 Is Nothing Then
            If Not rec2.U040_I040_設計区分 Is Nothing Then
                setting1 = rec2.U040_I040_設計区分
            End If
        End If

        Dim setting2 As Short = 0
        ' This query refers to rec_2 but is deferred. It is only enumerated through FirstOrDefault
        ' when rec_2 is not Nothing, so a missing frame-2 row leaves setting2 at 0 without
        ' touching rec_2.
        Dim LinqTable As IEnumerable(Of Row_U000_U040) =
            From
                a In lstU000_U040_Waku_2
            Where
                a.U040_A000_カウントID = rec_2.U040_A000_カウントID _
            AndAlso a.U040_A001_明細ID = rec_2.U040_A001_明細ID _
            AndAlso 価格移動表が行っている現場代理人補正処理を施してはいけない行(a)
            Select
                a

        Dim rec_LinqTable As Row_U000_U040 = Nothing
        If Not rec_2 Is Nothing Then
            rec_LinqTable = LinqTable.FirstOrDefault
        End If
        If Not rec_LinqTable Is Nothing Then
            If Not rec_LinqTable.U040_I040_設計区分 Is Nothing Then
                setting2 = rec_LinqTable.U040_I040_設計区分
            End If
        End If

        ' Both classes go to 基準枠による分岐_数値 as integer strings, so 3 becomes "3". A resulting class
        ' of 1 or 3 marks an aggregation row. There is no Try block here, so exceptions reach the
        ' calling quantity function's catch.
        Dim saiyogo As String = 基準枠による分岐_数値(CStr(CInt(setting1)), CStr(CInt(setting2)), rec, rec_2, 枠1と枠2が異なる時のみ出力する)

        If saiyogo = "1" Or saiyogo = "3" Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' 項目値の取得_標準_明細_数量率後_枠1_枠2
    ''' </summary>
    ''' <param name="rec"></param>
    ''' <param name="rec_2"></param>
    ''' <param name="strValue"></param>
    ''' <param name="strAtai"></param>
    ''' <param name="枠1と枠2が異なる時のみ出力する">警備員等の本体明細１行のみを表示したい場合Trueとする</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function 項目計算_標準_明細数量率後_枠1_枠2(ByVal rec As Row_U000_U040,
                                         ByVal rec_2 As Row_U000_U040, ByVal recTemplateProperty As TemplateProperty,
                                         ByRef strValue As String,
                                         ByRef strAtai As String, ByVal 枠1と枠2が異なる時のみ出力する As Boolean, ByVal bln表題 As Boolean, ByVal RecTemplateKomokuProperty As TemplateKomokuProperty) As Boolean


        Dim strTemp1 As String = ""
        ' The 数量率後 parameter is read by skdata.PrmGet from the M900 spare field of each frame's
        ' row. rec_2 must not be Nothing, and with no Try block any exception propagates to the
        ' caller.
        Dim strTemp As String = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)
        strTemp1 = skdata.PrmGet(strTemp, "数量率後")

        Dim strTemp2 As String = ""
        Dim strTemp_2 As String = DBフィールドから値の取り出し(rec_2, rec_2.U040_M900_M_予備2)
        strTemp = DBフィールドから値の取り出し(rec, rec.U040_M900_M_予備2)
        strTemp2 = skdata.PrmGet(strTemp_2, "数量率後")

        ' When neither frame carries the parameter, the standard quantity is used without row
        ' lists and its result is ignored. Otherwise the two rates go to 基準枠による分岐_数値, and numeric
        ' results are formatted as quantities. Whenever the function returns normally, it returns
        ' True.
        If String.IsNullOrEmpty(strTemp1) And String.IsNullOrEmpty(strTemp2) Then
            項目計算_標準_明細数量_枠1_枠2(Nothing, Nothing, rec, rec_2, recTemplateProperty, strValue, strAtai, 枠1と枠2が異なる時のみ出力する, bln表題, RecTemplateKomokuProperty)
        Else
            strAtai = 基準枠による分岐_数値(strTemp1, strTemp2, rec, rec_2, 枠1と枠2が異なる時のみ出力する)
            If IsNumeric(strAtai) Then
                strAtai = 数値項目_小数桁合わせ("数量", strAtai, RecTemplateKomokuProperty)
            End If
        End If

        Return True
    End Function

#End Region


#End Region
End Class
