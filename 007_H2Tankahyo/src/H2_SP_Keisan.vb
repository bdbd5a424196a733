' For each condition detail whose selection condition and title both carry a real-number input,
' this parses the entered number and a base value, then adds them into the correction dictionary
' under keys built from the title's second underscore field. Repeated keys are summed, so several
' rows sharing a key add up. The base value is chosen by 歩車道境界ブロック_判定, then 鉄筋コンクリート台付管_判定, then
' the selection condition, then the title. Some entries also replace the base unit price with a
' hand-entered price from gdicGakusyu.
Imports System.Windows

Partial Public Class H2_SP_Keisan


    ''' <summary>
    ''' 条件名の数字 x 実数入力値(例：距離:220(実数入力_範囲_0))
    ''' </summary>
    ''' <param name="dicAtaiKijyun"></param>
    ''' <param name="dicKoseiHosei">補正用辞書(備考.項目名_実数=値 or 備考.項目名割増額_実数=値)を返す</param>
    ''' <param name="lstJyokenMeisai">条件明細</param>
    ''' <param name="dicAtaiTiku">数量</param>

    Private Sub jyoken_Jisu(ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                            ByRef dicKoseiHosei As Dictionary(Of String, String),
                            ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByRef dicAtaiTiku As Dictionary(Of String, Decimal))

        Try
            For Each jyoken_meisai In lstJyokenMeisai
                ' Rows whose title names any of the five listed corrections, such as 賃料補正, are
                ' skipped.
                With jyoken_meisai
                    ''■選択条件に実数入力が含まれて且つ項目名にも実数入力が含まれている場合
                    If .選択条件.Contains("実数入力") And .タイトル.Contains("実数入力") AndAlso
                        Not (.タイトル.Contains("賃料補正") Or .タイトル.Contains("賃料長期補正") Or .タイトル.Contains("損率補正") Or
                        .タイトル.Contains("施工量補正") Or .タイトル.Contains("鉄筋工補正")) _
                        Then

                        Dim 実数入力値 As Decimal = 0
                        Dim 基準値 As Decimal = 0
                        ' Split takes the whole string as its delimiter, so "[,]" and "[_]" match
                        ' with their brackets. The text before "(実数入力" is then kept, so
                        ' "距離:220(実数入力_範囲_0)" gives "距離:220".
                        Dim strジュウソク名 As String = Split(Split(.選択条件, "[,]")(0), "[_]")(0)
                        '汎用補正で使用する評価区分を削除
                        strジュウソク名 = Split(strジュウソク名, "(実数入力")(0)
                        ' The input value is the number after the first colon, 220 in that
                        ' example; with no colon, or with non-numeric text, it stays 0.
                        If (Split(strジュウソク名, ":").Count > 1) Then
                            If IsNumeric(Split(strジュウソク名, ":")(1)) Then
                                実数入力値 = CDec(Split(strジュウソク名, ":")(1))
                            Else
                                実数入力値 = "0"
                            End If
                        Else
                            実数入力値 = "0"
                        End If

                        ' A base value is derived only when the third underscore field of the
                        ' title, counted from 実数入力, is numeric once ")" is removed; otherwise the
                        ' base is 0.
                        If (Split(.タイトル.Substring(.タイトル.IndexOf("実数入力")), "_")).Count > 2 AndAlso
                             IsNumeric(Replace(Split(.タイトル.Substring(.タイトル.IndexOf("実数入力")), "_")(2), ")", "")) Then
                            Dim クラス As New H2_ViewModelClass
                            If クラス.歩車道境界ブロック_判定(gstr単価表コード, Split(.選択条件, "(実数入力_")(0)) Then
                                ' For the block case, the base is the second field after "(実数入力_"
                                ' in the title only when the title mentions 個当り長さ; otherwise it is
                                ' 1.
                                If .タイトル.Contains("個当り長さ") = True Then
                                    基準値 = Split(Split(.タイトル, "(実数入力_")(1), "_")(1)
                                Else
                                    基準値 = 1
                                End If
                            ElseIf クラス.鉄筋コンクリート台付管_判定(gstr単価表コード, "") Then
                                基準値 = 1
                            ElseIf (Split(.選択条件, "(実数入力_")).Count > 1 Then
                                ' The condition text after "(実数入力_" must split into exactly three
                                ' fields with a numeric middle one, so "範囲_2_0)" gives a base of
                                ' 2.
                                If Split(Split(.選択条件, "(実数入力_")(1), "_").Count = 3 AndAlso IsNumeric(Split(Split(.選択条件, "(実数入力_")(1), "_")(1)) Then
                                    基準値 = CDec(Split(Split(.選択条件, "(実数入力_")(1), "_")(1))
                                Else
                                    ' After this message the base stays 0 and the row is still
                                    ' stored.
                                    MessageBox.Show("選択条件 が不正です" & .選択条件)
                                End If
                            Else
                                基準値 = CDec(Replace(Split(.タイトル.Substring(.タイトル.IndexOf("実数入力")), "_")(2), ")", ""))
                            End If
                        Else
                            '    ダミー=0　数が多くなるので補正用辞書に数字は追加しない
                            基準値 = 0
                        End If

                        '実数入力の実数(0,+,+1～)
                        Dim strJyouken As String = Mid(.タイトル, InStr(.タイトル, "(実数入力") + 1)
                        ' The result is the text between "(" and the next ")", such as
                        ' "実数入力_X_5_Y". If no ")" follows, Mid gets a negative length and raises,
                        ' which jumps to the Catch.
                        strJyouken = Mid(strJyouken, 1, InStr(strJyouken, ")") - 1)
                        Dim str As String() = Split(strJyouken, "_")

                        ' The title needs at least four fields and a numeric third one; otherwise
                        ' the row adds nothing to the dictionaries.
                        If str.Count < 4 OrElse Not IsNumeric(str(2)) Then
                            MessageBox.Show("実数基準値が不正です⇒" & If(str.Count > 2, str(2), strJyouken))
                        Else

                            Dim strKey As String = CStr(str(1))
                            ' Titles with 割増 or 補正 store only the input value under a surcharge
                            ' key, with no base entry.
                            If .タイトル.Contains("割増") Or .タイトル.Contains("補正") Then
                                '改良体積割増
                                If dicKoseiHosei.ContainsKey(strKey & "割増額実数入力値") Then
                                    ' The dictionary holds text, so the stored value is converted
                                    ' and added numerically: "3" plus 2 stores "5".
                                    dicKoseiHosei(strKey & "割増額実数入力値") += 実数入力値
                                Else
                                    dicKoseiHosei.Add(strKey & "割増額実数入力値", 実数入力値)
                                End If
                            Else
                                '実数入力値
                                If dicKoseiHosei.ContainsKey(strKey & "実数入力値") Then
                                    dicKoseiHosei(strKey & "実数入力値") += 実数入力値
                                Else
                                    dicKoseiHosei.Add(strKey & "実数入力値", 実数入力値)
                                End If
                                '実数入力値_基準
                                If dicKoseiHosei.ContainsKey(strKey & "実数入力値_基準") Then
                                    ' Bases add up the same way, so two rows with base 1 give 2.
                                    dicKoseiHosei(strKey & "実数入力値_基準") += 基準値
                                Else
                                    dicKoseiHosei.Add(strKey & "実数入力値_基準", 基準値)
                                End If
                                '単価計算式の場合、基準単価をMIN(最小費)から本実数年月日で計算
                                '根拠：【R6】新運用：機械経費（表・式）に於ける要素の計算方法について
                                If (IsNumeric(skData.PrmGet(.備考, "基準価格")) Or .タイトル.Contains("使用量") Or .タイトル.Contains("設置数量")) AndAlso
                                    gdicGakusyu.ContainsKey(strKey & "_基準") AndAlso IsNumeric(skData.PrmGet(gdicGakusyu(strKey & "_基準"), "手入力基準単価")) Then
                                    ' This replaces any earlier base unit price for the key.
                                    dicAtaiKijyun(strKey) = CDec(skData.PrmGet(gdicGakusyu(strKey & "_基準"), "手入力基準単価"))
                                End If

                            End If
                        End If

                    End If
                End With

            Next jyoken_meisai

        Catch ex As Exception
            ' Rows after the failing one are not processed; the error is logged to the event log
            ' and the file log, then shown.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
