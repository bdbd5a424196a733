' Checks the conditions the user picked for each condition row against the condition text taken
' from the ordering document, held in H2_SP_Yobidashi.gstrPDF条件. For up to 20 rows, it narrows the
' candidate list through H2_H2_ViewModelClass and rebuilds the row's choices with get_JyokenList.
' It then compares the row's 選択条件 with the value GetHacyuJyokenValue gives for the same row,
' ignoring width and spaces. A mismatching row is marked by its CbxDisp and stops the loop, and a
' matching one is made visible. The result is returned as text in strMessage.
Option Explicit On

Imports H2.Tankahyo
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' 条件自動入力
    ''' </summary>
    Public Function JyokenNext_条件設定検証(ByVal strHacyusya As String,
                             ByVal lstJyoken As List(Of JyokenClass),
                             ByVal lstTankahyoShiki As List(Of Tankahyou_Shiki),
                             ByVal lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                             ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                             ByVal lstTankahyoHensu As List(Of Tankahyou_Hensu),
                             ByVal lstKisoTanka As List(Of KisoTanka),
                             ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                             ByVal IsEnableItiranSentakuGakysyu As Integer,
                             ByVal strJyoken() As String,
                             ByVal intMaxRow_Jyoken As Integer,
                             ByVal dicSelectedJoken As Dictionary(Of String, String),
                             ByVal dic設定 As Dictionary(Of String, Object),
                             ByRef strMessage As String) As Boolean

        ' Every path that does not throw returns True, so the check's outcome is carried by
        ' strMessage and the rows' CbxDisp, not by the return value.
        Try
            Dim clsJyoken As New H2_SP_JyokenJIdo
            Dim clsViewModel As New H2_ViewModelClass
            Dim strJyokenHatyu = H2_SP_Yobidashi.gstrPDF条件
            Dim lstJyoken_Temp As List(Of ListClass)
            Dim strTankyuIchi As String = ""
            Dim intTankyuRows As Integer = 0
            Dim strJyoukenEerror As String = ""
            Dim strShiteiJyoken As String = ""
            ' With no ordering-document condition there is nothing to compare, so the function
            ' returns True at once with an explanatory message and leaves every row untouched.
            If String.IsNullOrWhiteSpace(H2_SP_Yobidashi.gstrPDF条件) = True Then
                strMessage = "発注図書の条件情報がないため、自動チェック対象外です。"
                Return True
            End If
            ' Conditions containing 各種 cover several kinds at once and are not checked, so the
            ' function returns early.
            If H2_SP_Yobidashi.gstrPDF条件.Contains("各種") = True Then
                strMessage = "発注図書の条件に各種が含まれているため、自動チェック対象外です。"
                Return True
            End If
            ' lstJyokenMeisai is indexed from 0 to 19, so it needs at least 20 entries; a shorter
            ' list throws, which falls into the Catch and returns False.
            For i As Integer = 0 To 19 Step 1
                Dim clsJyokenWk As New JyokenClass
                If i <= 1 Then
                    ' Rows 0 and 1 start from a list rebuilt from glstsp_Keisu, while from row 2
                    ' on, each row narrows the list left by the row before it.
                    lstJyoken = clsJyokenWk.JyokenClassClone_list(H2_SP_Yobidashi.glstsp_Keisu)
                End If
                lstJyoken = clsViewModel.Jyoken_Shiborikomi(i, strJyoken, lstJyoken, lstJyokenMeisai, dic設定)
                ' Rows whose CbxDisp is "Collapsed" are hidden and are skipped entirely, so they
                ' are neither compared nor listed as unchecked.
                If lstJyokenMeisai(i).CbxDisp <> "Collapsed" Then
                    strTankyuIchi = lstJyokenMeisai(i).タイトル
                    If strTankyuIchi IsNot Nothing Then
                        If String.IsNullOrWhiteSpace(strTankyuIchi) = False Then
                            ' The Length > 3 test guards the Substring call; a title such as
                            ' "01_XXの一覧", with "_" as its third character, is skipped.
                            If (strTankyuIchi.Length > 3) AndAlso (strTankyuIchi.Substring(2, 1) = "_" And strTankyuIchi.Contains("の一覧") = True) Then
                                '条件読込の時に単価表の単価追加で一覧条件のチェック時選択肢がない場合表示させないために追加する
                            Else
                                lstJyoken_Temp = clsViewModel.get_JyokenList(i, lstJyokenMeisai, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTankahyoHensu, lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, intTankyuRows, dic設定)
                                ' In the "完了" state, each shown row is only recorded as
                                ' "title=selection" in the unchecked list and is never compared.
                                If strJyokenHatyu = "完了" Then
                                    If (String.IsNullOrWhiteSpace(strShiteiJyoken) = False) Then
                                        strShiteiJyoken = strShiteiJyoken & vbCrLf
                                    End If
                                    strShiteiJyoken = strShiteiJyoken & strTankyuIchi & "=" & lstJyokenMeisai(i).選択条件
                                ElseIf strJyokenHatyu = "異常" Then
                                Else
                                    ' Rows whose titles contain the rent-correction or
                                    ' under-one-day-correction wording are not compared; they are
                                    ' added to the same unchecked list.
                                    If strTankyuIchi.Contains("賃料補正") = True Then
                                        If (String.IsNullOrWhiteSpace(strShiteiJyoken) = False) Then
                                            strShiteiJyoken = strShiteiJyoken & vbCrLf
                                        End If
                                        strShiteiJyoken = strShiteiJyoken & strTankyuIchi & "=" & lstJyokenMeisai(i).選択条件
                                    ElseIf strTankyuIchi.Contains("賃料長期補正") = True Then
                                        If (String.IsNullOrWhiteSpace(strShiteiJyoken) = False) Then
                                            strShiteiJyoken = strShiteiJyoken & vbCrLf
                                        End If
                                        strShiteiJyoken = strShiteiJyoken & strTankyuIchi & "=" & lstJyokenMeisai(i).選択条件
                                    ElseIf strTankyuIchi.Contains("１日未満補正") = True Then
                                        If (String.IsNullOrWhiteSpace(strShiteiJyoken) = False) Then
                                            strShiteiJyoken = strShiteiJyoken & vbCrLf
                                        End If
                                        strShiteiJyoken = strShiteiJyoken & strTankyuIchi & "=" & lstJyokenMeisai(i).選択条件
                                    Else
                                        '選択条件が実数だった場合の対応
                                        Dim strJissu As String = ""
                                        ' For real-number rows, the current selection is saved
                                        ' before the call and put back afterwards, because the
                                        ' call can overwrite 選択条件.
                                        If lstJyokenMeisai(i).タイトル.Contains("実数入力") Then
                                            strJissu = lstJyokenMeisai(i).選択条件
                                        End If
                                        Dim strGetHacyuJyokenValue As String = clsJyoken.GetHacyuJyokenValue(H2_SP_Yobidashi.gstr条件_発注者, H2_SP_Yobidashi.gstr単価表名, strJyokenHatyu, H2_SP_Yobidashi.gstrM900_表題, lstJyoken_Temp, i, i, strTankyuIchi, dic設定, lstJyokenMeisai)
                                        If lstJyokenMeisai(i).タイトル.Contains("実数入力") Then
                                            lstJyokenMeisai(i).選択条件 = strJissu '一覧条件で毎回上書きされてしまうため
                                        End If
                                        ' Only the text before the first "[,]" is kept and
                                        ' converted to half width, and if it contains "[_]", the
                                        ' part after it is used; for example, "01[_]ＲＣ造[,]その他"
                                        ' becomes "RC造".
                                        Dim arrHacyu As String = StrConv(Split(strGetHacyuJyokenValue, "[,]")(0), vbNarrow)
                                        If Split(arrHacyu, "[_]").Count > 1 Then
                                            arrHacyu = StrConv(Split(arrHacyu, "[_]")(1), vbNarrow)
                                        End If
                                        ' The selected condition goes through the same reduction
                                        ' as the ordering-document value, so both sides compare in
                                        ' the same form.
                                        Dim arrMeisaiBase As String = StrConv(Split(lstJyokenMeisai(i).選択条件, "[,]")(0), vbNarrow)
                                        If Split(arrMeisaiBase, "[_]").Count > 1 Then
                                            arrMeisaiBase = StrConv(Split(arrMeisaiBase, "[_]")(1), vbNarrow)
                                        End If
                                        'スペースがなくなるまで繰り返し
                                        Do While ((arrHacyu IsNot Nothing) And (arrMeisaiBase IsNot Nothing)) AndAlso ((arrHacyu.Contains(" ")) Or (arrMeisaiBase.Contains(" ")))
                                            ' Since both strings are already half width,
                                            ' full-width spaces have become " " too, and the loop
                                            ' repeats until neither string contains a space, so
                                            ' spacing differences never count as a mismatch.
                                            arrHacyu = skData.skReplace(arrHacyu, " ", "")   'スペースを削除
                                            arrMeisaiBase = skData.skReplace(arrMeisaiBase, " ", "")   'スペースを削除
                                        Loop
                                        ' The two reduced strings must match exactly; a mismatch
                                        ' hides the row's checkbox state by setting "False", while
                                        ' a match sets "Visible".
                                        If arrHacyu <> arrMeisaiBase Then
                                            lstJyokenMeisai(i).CbxDisp = "False"
                                            If (String.IsNullOrWhiteSpace(strJyoukenEerror) = False) Then
                                                strJyoukenEerror = strJyoukenEerror & vbCrLf
                                            End If
                                            ' The error line records "title=selected->ordered",
                                            ' for example "構造=RC造->S造".
                                            strJyoukenEerror = strJyoukenEerror & strTankyuIchi & "=" & arrMeisaiBase & "->" & arrHacyu
                                            strJyokenHatyu = "異常"
                                            ' Leaving the loop at the first mismatch means later
                                            ' rows are not examined, so at most one error line is
                                            ' ever collected.
                                            Exit For
                                        Else
                                            lstJyokenMeisai(i).CbxDisp = "Visible"
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' The final message depends on the state string: "完了" means everything matched, any
            ' other non-empty text except "異常" means it was not checked, and anything else gives
            ' the error message with the collected mismatch.
            If strJyokenHatyu = "完了" Then
                strMessage = "条件は正しく選択されています。"
            ElseIf (String.IsNullOrWhiteSpace(strJyokenHatyu) = False) AndAlso (strJyokenHatyu <> "異常") Then
                ' The state text is converted by KeywordHenkanToKey and each double space is
                ' collapsed to one before it is shown inside the brackets.
                strMessage = "発注図書の条件" & vbCrLf & "[" & skData.skReplace(skData.KeywordHenkanToKey(strJyokenHatyu), "  ", " ") & "]" & vbCrLf & "のチェックはしていません。"
            Else
                strMessage = "条件の選択を誤っている可能性があります。チェックしてください。" & vbCrLf & vbCrLf & strJyoukenEerror
            End If
            ' Rows that were recorded but not compared are appended after the main message,
            ' whichever branch produced it.
            If (String.IsNullOrWhiteSpace(strShiteiJyoken) = False) Then
                strMessage = strMessage & vbCrLf & vbCrLf & "以下の選択条件のチェックはしていません" & vbCrLf & strShiteiJyoken
            End If
            Return True
        Catch ex As Exception
            ' Exceptions are written to both the event log and the file log as warnings, and False
            ' is returned, so callers can tell a failure from a finished check.
            myEventlog.WriteEntry(ex.Message,
                                  EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message,
                                  EventLogEntryType.Warning, 1)
            Return False
        End Try
    End Function

End Class
