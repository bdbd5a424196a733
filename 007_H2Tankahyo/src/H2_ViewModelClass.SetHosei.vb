' Sets the chosen condition (選択条件) on one condition row for a given correction (補正) kind, as part
' of the partial H2_ViewModelClass. Rental, long-term rental, loss-rate and rebar corrections are
' read from existing detail rows through Meisai_Hosei_Check, or taken from the order-sheet PDF
' text gstrPDF条件. Every other correction becomes "あり" or "なし" the same way. When nothing matches,
' the setting named str補正 & "初期値" supplies the default.
Imports H2.Kiniri
Imports H2Classes
Imports H2Classes.Class_SQL
Imports H2Classes.Data_Access
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports SkClasses
Imports SkClasses.Common.SkStringMath
Imports SkClasses.WPF.Controls.DataGridNumeric

Partial Public Class H2_ViewModelClass

#Region "メンバー変数"


#End Region


#Region "補正設定する"


    ''' <summary>
    ''' 補正設定する
    ''' </summary>
    Private Function set補正(ByRef rec_Jyoken As Jyoken_Meisai, lstTankahyoMeisai As List(Of Tankahyou_Meisai), str補正 As String, dic設定 As Dictionary(Of String, Object), str条件_発注者 As String, lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean
        Try
            ' Trimming changes only the local copy, because str補正 is passed ByVal and the caller's
            ' string stays untouched.
            str補正 = str補正.Trim
            ' strMojiretu is str補正 with the material words removed, so that order-sheet lines can
            ' be matched on the correction name alone.
            Dim strMojiretu = skData.skReplace(str補正, "生ｺﾝ", "")
            strMojiretu = skData.skReplace(strMojiretu, "ｱｽﾌｧﾙﾄ", "")
            strMojiretu = skData.skReplace(strMojiretu, "砕石", "")


            If str補正.Contains("賃料補正") Or str補正.Contains("賃料長期補正") Or str補正.Contains("損率補正") Or str補正.Contains("鉄筋工補正") Then
                ' Existing rows are read back unless the mode is "新規" and the auto-set flag holds
                ' "初期値". Only that combination falls through to the PDF scan below.
                If gstrMode <> "新規" OrElse dic設定("賃料補正自動設定機能使用フラグ").contains("初期値") = False Then
                    Dim str補正文字 As String = ""

                    Meisai_Hosei_Check(lstTankahyoMeisai, str補正, str補正文字, dic設定, lstJyokenMeisai)

                    ' Only the part after the first "_" is kept. For example, "A_B_C" yields "B",
                    ' while a value with no "_" clears the condition.
                    If Split(skData.PrmGet(str補正文字, str補正), "_").Count > 1 Then
                        rec_Jyoken.選択条件 = Split(skData.PrmGet(str補正文字, str補正), "_")(1)
                    Else
                        rec_Jyoken.選択条件 = ""
                    End If

                Else
                    Dim classKensaku As New ViewModel_Kensaku
                    Dim classAutoSet As New H2_SP_JyokenJIdo
                    Dim str発注書用条件文 As String = ""
                    ' gstrPDF条件 holds the order-sheet conditions as one string with "[改行]"
                    ' markers, so each piece is treated as one line.
                    Dim arレコード As String() = Split(gstrPDF条件, "[改行]")

                    Dim s As String = ""
                    For Each str条件行 In arレコード
                        If String.IsNullOrWhiteSpace(str条件行) Then
                            Continue For
                        End If
                        s = classKensaku.get発注書_条件リスト(str条件_発注者, str条件行, rec_Jyoken.タイトル, str補正, gdic設定, "")

                        ' The first line containing the correction name wins and ends the method,
                        ' so any later matching lines are ignored.
                        If s.Contains(strMojiretu) Then
                            rec_Jyoken.選択条件 = "標準以外:" & s
                            Return True
                        End If
                        Continue For
                    Next
                    ' With no PDF match, the configured default is used when it isn't blank.
                    ' Otherwise a fixed value is chosen by correction kind.
                    If String.IsNullOrWhiteSpace(dic設定(str補正 & "初期値")) = False Then
                        rec_Jyoken.選択条件 = dic設定(str補正 & "初期値")
                    Else
                        If str補正.Contains("賃料長期補正") Then
                            rec_Jyoken.選択条件 = "あり"
                        ElseIf str補正.Contains("賃料補正") Then
                            rec_Jyoken.選択条件 = "標準"
                        Else
                            rec_Jyoken.選択条件 = "標準:1"
                        End If
                    End If
                End If
            Else
                ' Outside "新規" mode, the yes/no state comes from the existing detail rows, and any
                ' answer other than "あり" counts as "なし".
                If gstrMode <> "新規" Then
                    Dim str補正有無 As String = ""

                    Meisai_Hosei_Check(lstTankahyoMeisai, str補正, str補正有無, dic設定, lstJyokenMeisai)

                    If str補正有無.Trim = "あり" Then
                        rec_Jyoken.選択条件 = "あり"
                    Else
                        rec_Jyoken.選択条件 = "なし"
                    End If
                Else
                    Dim classKensaku As New ViewModel_Kensaku
                    Dim arレコード As String() = Split(gstrPDF条件, "[改行]")

                    Dim str条件 As String = ""
                    For Each str条件行 In arレコード
                        If String.IsNullOrWhiteSpace(str条件行) Then
                            Continue For
                        End If
                        str条件 = classKensaku.get発注書_条件リスト(str条件_発注者, str条件行, rec_Jyoken.タイトル, str補正, gdic設定, "")
                        If str条件.Contains(strMojiretu) Then
                            ' A matched line counts as present if it contains either "あり" or "有";
                            ' otherwise it is "なし".
                            If str条件.Contains("あり") Or str条件.Contains("有") Then
                                rec_Jyoken.選択条件 = "あり"
                            Else
                                rec_Jyoken.選択条件 = "なし"
                            End If
                            Return True
                        End If
                        Continue For
                    Next
                    ' With no matching line, a blank default leaves the condition empty rather
                    ' than "なし".
                    If String.IsNullOrWhiteSpace(dic設定(str補正 & "初期値")) = True Then
                        rec_Jyoken.選択条件 = ""
                    Else
                        rec_Jyoken.選択条件 = dic設定(str補正 & "初期値")
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ' Failures are written to the event log and the file log and shown to the user, then
            ' False is returned, which leaves rec_Jyoken with whatever had been set before the
            ' error.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            System.Windows.MessageBox.Show("set補正に失敗しました。 " & ex.Message)
            Return False
        End Try

    End Function

#End Region

End Class
