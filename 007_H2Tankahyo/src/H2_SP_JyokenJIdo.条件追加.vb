Option Strict Off
Imports System.Globalization
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' 条件レコードの追加
    ''' </summary>
    Public Function 条件追加(
                      ByRef int選択番号() As Integer,
                      strLstRec As String,
                      ByRef strLstRec_Old As String,
                      ByRef lstJyokenClass As List(Of JyokenClass),
                      dic発注者別_基準単価 As Dictionary(Of String, String),
                      strHacyusya As String
                       ) As Boolean
        Try

            Dim ci As CultureInfo = New CultureInfo("ja-JP", False)
            If H2_SP_Yobidashi.gdic設定("歩掛年月").ToString.Contains("令") OrElse H2_SP_Yobidashi.gdic設定("歩掛年月").ToString.Contains("平") Then
                ci.DateTimeFormat.Calendar = New JapaneseCalendar
            Else
                ci.DateTimeFormat.Calendar = New GregorianCalendar
            End If

            Dim skDB As H2_SP_Models = New H2_SP_Models

            Dim rec As JyokenClass = New JyokenClass
            rec = skDB.Get_SP_keisu(strLstRec)
            If Trim(rec.C_code) = "" Then Return True

            'JIDO条件の前処理
            Dim rec_Old As JyokenClass = New JyokenClass
            rec_Old = skDB.Get_SP_keisu(strLstRec_Old)

            strLstRec_Old = strLstRec

            'リストの条件
            '1. 歩車道境界ブロック設置の場合:１ｍ当りの使用量入力(Z1_1.65_個) を　設置に変える
            Dim skVw_JKCODE As H2_ViewModelClass = New H2_ViewModelClass
            If skVw_JKCODE.歩車道境界ブロック_判定(rec.C_code, "各種") Then
                Dim str境界ブロック歩車道 As String = "歩車道"
                If rec.C_code.Contains("422520") Then str境界ブロック歩車道 = "地先"

                rec.J13_name = rec.J12_name
                rec.J12_name = rec.J11_name
                rec.J11_name = rec.J10_name
                rec.J10_name = rec.J9_name
                rec.J9_name = rec.J8_name
                rec.J8_name = rec.J7_name
                rec.J7_name = rec.J6_name
                rec.J6_name = rec.J5_name
                rec.J5_name = rec.J4_name
                rec.J4_name = rec.J3_name

                If skVw_JKCODE.歩車道境界ブロック各種大阪府() Then
                    rec.J3_name = "m当たり" & str境界ブロック歩車道 & "境界ブロック使用量(実数入力_Z1_1.65_個)"
                ElseIf H2_SP_Yobidashi.gdic設定("適用基準単価").contains("広島県") = True Then
                    If IsDate(H2_SP_Yobidashi.gdic設定("歩掛年月")) AndAlso Date.Parse(H2_SP_Yobidashi.gdic設定("歩掛年月"), ci) < New DateTime(2018, 10, 1) Then
                        rec.J3_name = "1個当たりの製品長(実数入力_Z1_0.6_m)"
                    Else
                        rec.J3_name = "100m当りの使用量(実数入力_Z1_166_個)"
                    End If

                ElseIf H2_SP_Yobidashi.gblnEH公土研 _
                                AndAlso
                                H2_SP_Yobidashi.gdic設定("適用基準単価") = "EH東京都" _
                                AndAlso
                                Date.Parse(H2_SP_Yobidashi.gdic設定("歩掛年月"), ci) >= New DateTime(2020, 4, 1) Then
                    If rec.C_code.Contains("422520") Then
                        rec.J3_name = "E ブロック1個当り長さ(実数入力_Z1_0.6_m)"
                    Else
                        rec.J3_name = "D ブロック1個当り長さ(実数入力_Z1_0.6_m)"
                    End If
                Else
                    rec.J3_name = "m当たり" & str境界ブロック歩車道 & "境界ブロック使用量(実数入力_Z1_1.65_個)"
                End If

                rec.J13_data = rec.J12_data
                rec.J12_data = rec.J11_data
                rec.J11_data = rec.J10_data
                rec.J10_data = rec.J9_data
                rec.J9_data = rec.J8_data
                rec.J8_data = rec.J7_data
                rec.J7_data = rec.J6_data
                rec.J6_data = rec.J5_data
                rec.J5_data = rec.J4_data
                rec.J4_data = rec.J3_data
                If rec.J2_data.Contains("各種") AndAlso rec.J1_data = "設置" AndAlso _
                                  Not skVw_JKCODE.歩車道境界ブロック各種大阪府() Then
                    rec.J3_data = "実数入力"
                Else
                    rec.J3_data = ""
                End If

            End If
            '鉄筋コンクリート台付管
            '1個当たりの管の長さ(実数入力_Z1_1.00_m)
            If skVw_JKCODE.鉄筋コンクリート台付管_判定(rec.C_code, "") Then

                rec.J13_name = rec.J12_name
                rec.J12_name = rec.J11_name
                rec.J11_name = rec.J10_name
                rec.J10_name = rec.J9_name
                rec.J9_name = rec.J8_name
                rec.J8_name = rec.J7_name
                rec.J7_name = rec.J6_name
                rec.J6_name = rec.J5_name
                rec.J5_name = rec.J4_name
                rec.J4_name = rec.J3_name

                rec.J3_name = "1個当たりの管の長さ(実数入力_Z1_1.00_m)"

                rec.J13_data = rec.J12_data
                rec.J12_data = rec.J11_data
                rec.J11_data = rec.J10_data
                rec.J10_data = rec.J9_data
                rec.J9_data = rec.J8_data
                rec.J8_data = rec.J7_data
                rec.J7_data = rec.J6_data
                rec.J6_data = rec.J5_data
                rec.J5_data = rec.J4_data
                rec.J4_data = rec.J3_data
                If rec.J1_data.Contains("据付") Then
                    rec.J3_data = "実数入力"
                Else
                    rec.J3_data = ""
                End If
            End If



            Dim blnF As Boolean = True
            条件追加_sub(blnF, 1, int選択番号, rec.J1_name, rec.J1_data, rec_Old.J1_name, rec_Old.J1_data)
            条件追加_sub(blnF, 2, int選択番号, rec.J2_name, rec.J2_data, rec_Old.J2_name, rec_Old.J2_data)
            条件追加_sub(blnF, 3, int選択番号, rec.J3_name, rec.J3_data, rec_Old.J3_name, rec_Old.J3_data)
            条件追加_sub(blnF, 4, int選択番号, rec.J4_name, rec.J4_data, rec_Old.J4_name, rec_Old.J4_data)
            条件追加_sub(blnF, 5, int選択番号, rec.J5_name, rec.J5_data, rec_Old.J5_name, rec_Old.J5_data)
            条件追加_sub(blnF, 6, int選択番号, rec.J6_name, rec.J6_data, rec_Old.J6_name, rec_Old.J6_data)
            条件追加_sub(blnF, 7, int選択番号, rec.J7_name, rec.J7_data, rec_Old.J7_name, rec_Old.J7_data)
            条件追加_sub(blnF, 8, int選択番号, rec.J8_name, rec.J8_data, rec_Old.J8_name, rec_Old.J8_data)
            条件追加_sub(blnF, 9, int選択番号, rec.J9_name, rec.J9_data, rec_Old.J9_name, rec_Old.J9_data)
            条件追加_sub(blnF, 10, int選択番号, rec.J10_name, rec.J10_data, rec_Old.J10_name, rec_Old.J10_data)
            条件追加_sub(blnF, 11, int選択番号, rec.J11_name, rec.J11_data, rec_Old.J11_name, rec_Old.J11_data)
            条件追加_sub(blnF, 12, int選択番号, rec.J12_name, rec.J12_data, rec_Old.J12_name, rec_Old.J12_data)

            Dim str As String = ""
            For i As Integer = 0 To 11
                If String.IsNullOrWhiteSpace(str) = False Then
                    str &= ","
                End If
                str &= int選択番号(i).ToString
            Next
            rec.Rem2 = skData.PrmSet(rec.Rem2, "条件選択番号=" & str)

            lstJyokenClass.Add(rec)

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                                      EventLogEntryType.Warning,
                                      SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            Return (False)
        End Try
    End Function
    Private Function 条件追加_sub(ByRef blnF As Boolean, ByVal intNo As Integer, ByRef int選択番号() As Integer, strName As String, strData As String, _
                                  strName_Old As String, strData_Old As String) As Boolean
        Try
            Dim strNew As String = strName & "-" & strData
            Dim strOld As String = strName_Old & "-" & strData_Old

            If blnF AndAlso
                String.IsNullOrWhiteSpace(strNew) = False AndAlso
                strNew <> strOld Then
                '旧レコードと異なった場合
                int選択番号(intNo - 1) += 1
                For i As Integer = intNo To 19
                    int選択番号(i) = 0
                Next
                blnF = False
            ElseIf strNew = "-" Or String.IsNullOrWhiteSpace(strData) Then
                int選択番号(intNo - 1) = 0
            ElseIf int選択番号(intNo - 1) = 0 And Not String.IsNullOrWhiteSpace(strData) Then
                int選択番号(intNo - 1) = 1
            End If
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                                      EventLogEntryType.Warning,
                                      SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' 追加条件リストによって条件（リスト）を置き換える
    ''' </summary>
    Private Function 条件の追加リストによる置換(dic追加コンボリスト As Dictionary(Of String, String),
                                    ByRef lstJyokenClass As List(Of JyokenClass)) As Boolean
        Try
            Dim skVWjk As ViewModel_Jacic = New ViewModel_Jacic
            Dim strレコード選択 As String = skData.PrmGet(lstJyokenClass(lstJyokenClass.Count - 1).Rem2, "条件選択番号")
            For Each kvp As KeyValuePair(Of String, String) In dic追加コンボリスト
                Dim str() As String = Split(kvp.Key, vbTab)


                For i As Integer = 0 To 10
                    If Not IsNumeric(skData.skReplace(str(1), "タイトル", "")) Then
                        System.Windows.MessageBox.Show("タイトル番号が不正です⇒" & str(1))
                        Exit For
                    End If
                    If CInt(skData.skReplace(str(1), "タイトル", "")) <> i Then Continue For

                    ''区切りのデータ（各行の値）
                    Dim strItemList() As String = Split(kvp.Value, "[;]")

                    For Each str行の値 As String In strItemList

                        '単価テーブル[単価TBL参照]_「明示的に選択する。
                        '単価テーブル[単価TBL参照]_「明示的に選択する_[絞込&lt;=CC10]
                        Dim strItem() As String = Split(Split(str行の値, "[,]")(0), "[_]")
                        Dim str行の値タグ As String = ""
                        If strItem.Count > 1 Then
                            str行の値タグ = strItem(1)
                        Else
                            str行の値タグ = strItem(0)
                        End If
                        '比較式がある場合　判定式
                        If str行の値タグ.Contains("[絞込") Then
                            If Not skVWjk.Jacic_csv判定式_比較(str行の値タグ, strレコード選択) Then
                                Exit For '全体をループ
                            End If
                        End If

                        Dim strItem_H() As String = Split(str行の値, "[,]")
                        '表示する値
                        Dim str表示の値 As String = ""
                        str行の値 = Split(str行の値, "[,]")(0) & "[,]" & Split(str行の値, "[,]")(1) & "[,]" &
                            Split(str行の値, "[,]")(2) & "[,]" & "-----" & "[,]" & Split(str行の値, "[,]")(2) &
                            "[,]" & Split(str行の値, "[,]")(3) & "[,]" &
                            Split(str行の値, "[,]")(4)
                        Select Case i
                            Case 1
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J1_data, "×", ""), "[,]")(0) <>
                                        Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J1_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J1_data = str表示の値 + str行の値
                            Case 2
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J2_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J2_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J2_data = str表示の値 + str行の値
                            Case 3
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J3_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J3_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J3_data = str表示の値 + str行の値
                            Case 4
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J4_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J4_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J4_data = str表示の値 + str行の値
                            Case 5
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J5_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J5_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J5_data = str表示の値 + str行の値
                            Case 6
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J6_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J6_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J6_data = str表示の値 + str行の値
                            Case 7
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J7_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J7_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J7_data = str表示の値 + str行の値
                            Case 8
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J8_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J8_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J8_data = str表示の値 + str行の値
                            Case 9
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J9_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J9_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J9_data = str表示の値 + str行の値
                            Case 10
                                If Split(skData.skReplace(lstJyokenClass(lstJyokenClass.Count - 1).J10_data, "×", ""), "[,]")(0) <>
                                    Split(Split(str行の値, "[,]")(0), "[_]")(0) Then Continue For
                                If lstJyokenClass(lstJyokenClass.Count - 1).J10_data.Substring(0, 1) = "×" Then
                                    str表示の値 = "×"
                                End If
                                lstJyokenClass(lstJyokenClass.Count - 1).J10_data = str表示の値 + str行の値
                            Case Else
                                Continue For
                        End Select

                    Next
                Next
            Next

            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message,
                                      EventLogEntryType.Warning,
                                      SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            myFilelog.Append(ex.Message, EventLogEntryType.Warning, SkClasses.Common.SkLog.SKEventLog.EventID.計算)

            Return (False)
        End Try
    End Function

End Class
