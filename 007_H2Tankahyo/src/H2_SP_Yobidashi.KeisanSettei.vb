' Holds setting helpers for the caller-selection screen. The first builds a lookup from long
' calculation-setting names to short keisan_N keys. The second applies "key=value" text to gdic設定.
' The third trims a caller-owned combo-list dictionary according to settings in gdic設定 and the
' current gstr単価表コード. Order matters: gdic設定 must already hold the flag and 歩掛年月 entries before the
' combo check runs, because the check reads them with Item and no existence test.
Option Strict Off

Imports System.Globalization
Imports H2.Kiniri
Imports H2.Select
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports Microsoft.VisualBasic.CallType
Imports SkClasses.Common
Imports SkClasses.Common.Data
Imports SkClasses.WPF
Imports SkClasses.WPF.Main

Partial Public Class H2_SP_Yobidashi
    Implements IDisposable

    'メッセージ出力

    '計算設定登録項目の英名と日本語の変換(mjSub)
    Private Function 計算設定kyeword変換() As Dictionary(Of String, String)
        ' Builds the name-to-key table from one embedded text block. The short codes are not in
        ' numeric order, so look up a code by its name rather than its position. Any failure, such
        ' as a repeated name making Add throw, makes the method return Nothing instead of a
        ' partial table, so callers must test for Nothing.
        Try
            Dim myStr As String = "keisan_諸雑費計上:keisan_1" & vbCrLf _
                                    & "keisan_施工パッケージ_明細丸め桁:keisan_2" & vbCrLf _
                                    & "keisan_施工パッケージ_明細端数処理:keisan_3" & vbCrLf _
                                    & "keisan_施工パッケージ_表題端数処理:keisan_4" & vbCrLf _
                                    & "keisan_施工パッケージ_表題有効桁:keisan_5" & vbCrLf _
                                    & "keisan_マイナス金額端数処理:keisan_6" & vbCrLf _
                                    & "keisan_基礎単価_損料単価_明細単価端数処理:keisan_7" & vbCrLf _
                                    & "keisan_施工パッケージ_表題端数処理_位下げ:keisan_26" & vbCrLf _
                                    & "keisan_施工パッケージ_明細端数処理_位下げ:keisan_27" & vbCrLf _
                                    & "keisan_算定単位当たり１円未満は１円:keisan_28" & vbCrLf _
                                    & "keisan_基礎単価端数処理_材料費:keisan_30" & vbCrLf _
                                    & "keisan_基礎単価端数処理_労務費:keisan_31" & vbCrLf _
                                    & "keisan_基礎単価端数処理_経費:keisan_32" & vbCrLf _
                                    & "keisan_基礎単価端数処理_損料単価:keisan_33" & vbCrLf _
                                    & "keisan_基礎単価端数処理_市場単価:keisan_34" & vbCrLf _
                                    & "keisan_基礎単価端数処理_実行単価:keisan_35" & vbCrLf _
                                    & "keisan_損料単価端数処理:keisan_36" & vbCrLf _
                                    & "keisan_単価端数処理_一括区分別:keisan_37" & vbCrLf _
                                    & "keisan_単価表_明細数量端数処理強制チェック:keisan_8" & vbCrLf _
                                    & "keisan_機械運転単価表_明細数量端数処理強制チェック:keisan_9" & vbCrLf _
                                    & "keisan_基礎単価_材料費_明細数量端数処理強制チェック:keisan_10" & vbCrLf _
                                    & "keisan_基礎単価_労務費_明細数量端数処理強制チェック:keisan_11" & vbCrLf _
                                    & "keisan_基礎単価_経費_明細数量端数処理強制チェック:keisan_12" & vbCrLf _
                                    & "keisan_基礎単価_損料単価_明細数量端数処理強制チェック:keisan_13" & vbCrLf _
                                    & "keisan_基礎単価_市場単価_明細数量端数処理強制チェック:keisan_14" & vbCrLf _
                                    & "keisan_基礎単価_実行単価_明細数量端数処理強制チェック:keisan_15" & vbCrLf _
                                    & "keisan_損料単価_明細数量端数処理強制チェック:keisan_16" & vbCrLf _
                                    & "keisan_単価表_明細数量端数処理:keisan_17" & vbCrLf _
                                    & "keisan_機械運転単価表_明細数量端数処理:keisan_18" & vbCrLf _
                                    & "keisan_基礎単価_材料費_明細数量端数処理:keisan_19" & vbCrLf _
                                    & "keisan_基礎単価_労務費_明細数量端数処理:keisan_20" & vbCrLf _
                                    & "keisan_基礎単価_経費_明細数量端数処理:keisan_21" & vbCrLf _
                                    & "keisan_基礎単価_損料単価_明細数量端数処理:keisan_22" & vbCrLf _
                                    & "keisan_基礎単価_市場単価_明細数量端数処理:keisan_23" & vbCrLf _
                                    & "keisan_基礎単価_実行単価_明細数量端数処理:keisan_24" & vbCrLf _
                                    & "keisan_損料単価_明細数量端数処理:keisan_25"

            Dim dic計算設定_kyeword変換 As New Dictionary(Of String, String)

            ' Each line must contain exactly one colon. Element 0 becomes the key and element 1
            ' the value, so a name containing a colon would be cut short.
            For Each strLine In Split(myStr, vbCrLf)
                dic計算設定_kyeword変換.Add(Split(strLine, ":")(0), Split(strLine, ":")(1))
            Next

            Return dic計算設定_kyeword変換
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses update text in which lines are separated by the literal token "[改行]", items by ";"
    ''' and key from value by "=". It returns True even when no item was applied. It returns False
    ''' only after an exception has been logged and shown.
    ''' </summary>
    Private Function set_更新パラメータ(ByVal str更新パラメータ As String) As Boolean
        Dim dic更新パラメータ As New Dictionary(Of String, String)
        Try

            Dim dic As New Dictionary
            If String.IsNullOrWhiteSpace(str更新パラメータ) = False Then
                For Each strLine As String In Split(str更新パラメータ, "[改行]")
                    For Each strItem As String In Split(strLine, ";")
                        ' Blank items, such as the one left by a trailing ";", are skipped rather
                        ' than treated as errors.
                        If String.IsNullOrWhiteSpace(strItem) = True Then Continue For

                        Dim strwk As String()

                        strwk = Split(strItem, "=")
                        ' An item with no "=" or with more than one "=" is ignored. For example,
                        ' "a=b=c" splits into three parts and is dropped.
                        If strwk.Count <> 2 Then Continue For

                        ' 設定レベル is compared after Trim, but the ContainsKey test below uses the
                        ' untrimmed key. A key with surrounding spaces is therefore skipped there.
                        If strwk(0).Trim = "設定レベル" Then Continue For

                        ' Only names that already exist in gdic設定 are handed to ValueSet, so
                        ' unknown keys in the text are silently dropped.
                        If gdic設定.ContainsKey(strwk(0)) = True Then
                            dic.ValueSet(gdic設定, strwk(0), strwk(1))
                        Else
                            Continue For
                        End If
                    Next
                Next
            End If

            Return True
        Catch ex As Exception
            ' Failures are written to both the event log and the file log before the user is shown
            ' a message box.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.Forms.MessageBox.Show($"set_更新パラメータ失敗しました。")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Filters the caller's dictionary in place through ByRef. True is returned on the three early
    ''' exits and when the filter throws. False is returned only after the filter has finished and
    ''' replaced the dictionary.
    ''' </summary>
    Private Function dic追加コンボリスト_チェック(ByRef dic追加コンボリスト As Dictionary(Of String, String), strHacyusya As String) As Boolean


        ' The Gregorian calendar is set so that 歩掛年月 is parsed as a Western-era date under the
        ' ja-JP culture.
        Dim sysCulture As New CultureInfo("ja-JP", False)
        sysCulture.DateTimeFormat.Calendar = New GregorianCalendar()


        '材料の条件コンボリスト追加機能使用フラグが「使用しない」の場合【材料の条件コンボリスト追加】をクリア
        If gdic設定.Item("材料の条件コンボリスト追加機能使用フラグ").contains("使用しない") = True Then
            ' The flag check uses Contains, so any flag text that includes 使用しない clears the list,
            ' even if it has other words around it.
            dic追加コンボリスト.Clear()
            Return True

        ElseIf gdic設定.Item("材料の条件コンボリスト追加機能使用フラグ").contains("全て使用する") = True Then
            Return True

        ElseIf IsDate(gdic設定.Item("歩掛年月")) = True AndAlso
            DateTime.Parse(gdic設定.Item("歩掛年月"), sysCulture) >= #4/1/2018# AndAlso
            ("B3K00010-410031-00" & " " & "B3K00010-410041-00" & " " & "B3K00010-410040-00" & " " & "B3K00010-410030-00").Contains(gstr単価表コード.Substring(4)) Then
            'OK・表をそのまま使つかう
            Return True

        Else
            ' Reached when neither flag value matched and the date or table-code test failed.
            ' Entries are copied into a new dictionary and kept only if they pass the rules below.
            Try

                Dim dic As New Dictionary(Of String, String)

                For Each kvp In dic追加コンボリスト

                    ' Keys beginning with "EH_" and longer than two characters after Trim are kept
                    ' without inspecting their values.
                    If kvp.Key.Trim.Length > 2 AndAlso kvp.Key.Trim.StartsWith("EH_") Then
                        dic.Add(kvp.Key, kvp.Value)
                    Else

                        Dim blnOK As Integer = 0
                        ' The value is split on the literal text "[;]" into entries, and each
                        ' entry on "[,]" into fields. Entries with fewer than three fields, or a
                        ' third field shorter than six characters, are not examined. A key whose
                        ' entries are all like that is dropped.
                        For Each tlv As String In Split(kvp.Value, "[;]")
                            If Split(tlv, "[,]").Count >= 3 AndAlso Split(tlv, "[,]")(2).Length >= 6 Then

                                Dim uty As New H2_ViewModelClass
                                ' This call gets the raw third field. The lookups that follow use
                                ' a lower-cased, trimmed copy of it.
                                Dim str補正区分 As String = uty.補正対象コード判定(Split(tlv, "[,]")(2))
                                If str補正区分 = "生コン" OrElse str補正区分 = "砕石" OrElse str補正区分 = "アスコン" OrElse str補正区分 = "乳剤" Then blnOK = 1

                                ' The constants are passed through LCase too, which makes the
                                ' comparison case-insensitive. For example, "b0k00000-cb000000-02"
                                ' in field two matches the second case.
                                Select Case LCase(Split(tlv, "[,]")(1))
                                    Case LCase("B0K00000-CB000000-01") : blnOK = 1 '工場配合の生コン()
                                    Case LCase("B0K00000-CB000000-02") : blnOK = 1 '工場配合の生コン()
                                    Case LCase("B0K00000-CB000000-03") : blnOK = 1 '工場配合の生コン()
                                End Select
                                ' A single qualifying entry is enough. blnOK is never reset inside
                                ' the loop, so one match keeps the whole key and its full value.
                                If uty.歩車道境界ブロックなど判定(LCase(Split(tlv, "[,]")(2)).Trim) = True Then blnOK = 1          '令和３年
                                Select Case LCase(LCase(Split(tlv, "[,]")(2)).Trim) '令和3年時点
                                    Case LCase("D099000000014000000000") '下層・保護
                                        blnOK = 1
                                    Case LCase("D099000000015000000000") '路盤
                                        blnOK = 1
                                    Case LCase("D099000000011000000000") '瀝青
                                        blnOK = 1
                                    Case LCase("D099000000012000000000") '加熱
                                        blnOK = 1
                                    Case LCase("D099000000016000000000") '骨材
                                        blnOK = 1
                                    Case LCase("D099000000017000000000") '乳剤
                                        blnOK = 1
                                    Case LCase("D099000000018000000000") '石灰
                                        blnOK = 1
                                End Select
                            End If
                        Next

                        ' Trimmed keys are not used when copying. Original keys are copied
                        ' unchanged, and because they come from one dictionary, Add cannot hit a
                        ' duplicate.
                        If blnOK = 1 Then
                            dic.Add(kvp.Key, kvp.Value)
                        End If

                    End If
                Next

                ' The caller's reference is replaced only after the whole loop succeeds. If the
                ' loop throws, the original dictionary is left as it was.
                dic追加コンボリスト = dic

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
                ' After a filtering error the method reports True, the same as an early exit.
                Return True
            End Try
        End If
        Return False
    End Function

End Class
