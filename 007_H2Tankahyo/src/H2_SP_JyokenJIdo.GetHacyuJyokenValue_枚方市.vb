' Works out which answer to pre-select for one order condition of a Hirakata price table, reading
' the PDF condition text, the PDF detail dictionary in dic設定, the global tables gdicT040,
' gdicHosei and gdic設定, and the current condition rows. The function first tries fixed rules:
' surcharge titles are settled from the PDF detail items and the gdicHosei amounts, and certain
' table codes or titles get preset answers. Only after those does it walk the [改行]-separated lines
' of strPDF条件 one at a time, passing each to GetHacyuJyokenValue_sub. Lines that give no answer
' are moved behind the remaining ones in the ByRef strPDF条件. Any exception is logged and yields an
' empty string.
Option Strict Off
Imports H2.Tankahyo.H2_SP_Yobidashi
Imports H2.Tankahyo.H2_SP_JyokenJIdo.OriginalLogic
Imports H2Classes
Imports H2Classes.Model
Imports H2Classes.ViewModel
Imports H2Classes.WPF.ViewModel
Imports SkClasses
Imports System.Data.SqlClient
Imports System.Windows

Partial Public Class H2_SP_JyokenJIdo


    '添付資料のPDFファイルの読込み
    Private Function GetHacyuJyokenValue_枚方市(str発注者_条件 As String, strTankahyoMei As String, ByRef strPDF条件 As String, strM900_表題 As String,
                                                  lstCombo As List(Of ListClass), intCurrentGyo As Integer, intGyo_JyokenOld_自動積上 As Integer, SentakuJyokenTitle As String,
                                                  ByRef lstJeokenMeisai As List(Of Jyoken_Meisai), intGyo_Jyoken As Integer,
                                                  dic設定 As Dictionary(Of String, Object)) As String
        ' Every path below returns a string; an empty string means no value was chosen, including
        ' after an error.
        Try

            Dim model_kensaku As New H2Classes.ViewModel.ViewModel_Kensaku
            Dim strPDF条件_All = ""
            Dim strPDF条件_First = ""
            Dim strPDF条件_Second = ""

            ' strPDF条件 holds several candidate conditions joined by the literal marker [改行]; only
            ' the first one is looked up at the start.
            Dim lst条件 = Split(strPDF条件, "[改行]").ToList
            strPDF条件_First = Split(strPDF条件, "[改行]")(0)
            ' strPDF条件_Second is filled by this call as an extra value taken from the same
            ' condition line; later steps test it as a number.
            Dim SentakuJyokenValue = model_kensaku.get発注書_条件リスト(str発注者_条件, strPDF条件_First, SentakuJyokenTitle, "", gdic設定, strPDF条件_Second)
            Dim CalcManager As New SkClasses.Common.Dictionary()

            ' The title is converted to full-width before matching, so half-width and full-width
            ' spellings of the same title reach the same case.
            Select Case StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0)
                Case "アスファルト小型車割増", "アスファルト夜間割増", "生コン小型車割増"
                    ' This branch runs only when dic設定 holds the PDF detail list as a nested
                    ' dictionary; otherwise control falls through to the general rules after End
                    ' Select.
                    If TypeOf CalcManager.ValueGet(dic設定, "DicPdf明細一覧", "") Is Dictionary(Of String, Object) Then
                        For Each DicPdf In gdicT040
                            ' Both the asphalt small-truck title and the asphalt night title look
                            ' for the same A000 code in gdicT040, while the ready-mix title looks
                            ' for a different one.
                            If (StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0) = "アスファルト小型車割増" AndAlso
                                    skData.PrmGet(DicPdf.Value, "A000", vbTab) = "B0K00000-CB000000-02") OrElse
                               (StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0) = "アスファルト夜間割増" AndAlso
                                    skData.PrmGet(DicPdf.Value, "A000", vbTab) = "B0K00000-CB000000-02") OrElse
                               (StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0) = "生コン小型車割増" AndAlso
                                    skData.PrmGet(DicPdf.Value, "A000", vbTab) = "B0K00000-CB000000-01") Then
                                ' The SPkubun of the matching gdicT040 entry, read from its
                                ' tab-separated M900 block, selects which PDF detail groups are
                                ' searched.
                                Dim dic100 = skData.PrmGet(DicPdf.Value, "M900", vbTab)
                                Dim text = skData.PrmGet(dic100, "SPkubun")
                                Dim dicDicPdf As Dictionary(Of String, Object) = CalcManager.ValueGet(dic設定, "DicPdf明細一覧", "")
                                ' The detail list is nested three levels deep: groups whose SP区分
                                ' equals that SPkubun hold sub-dictionaries, and those hold items
                                ' carrying 名称 and 規格.
                                For Each dicYouso In dicDicPdf
                                    If TypeOf dicYouso.Value Is Dictionary(Of String, Object) AndAlso CalcManager.ValueGet(dicYouso.Value, "SP区分", "") = text Then
                                        For Each yousoValue In dicYouso.Value
                                            If TypeOf yousoValue.Value Is Dictionary(Of String, Object) Then
                                                For Each yousoValue_itemValue In yousoValue.Value
                                                    If TypeOf yousoValue_itemValue.Value Is Dictionary(Of String, Object) Then
                                                        Dim strMeisyou = ""
                                                        Dim strKikaku = ""
                                                        ' 名称 and 規格 are used only when they are strings, so
                                                        ' a missing or non-string entry adds an empty part
                                                        ' to the combined text.
                                                        Dim strTarget = CalcManager.ValueGet(yousoValue_itemValue.Value, "名称", "")
                                                        If TypeOf strTarget Is String Then
                                                            strMeisyou = CalcManager.ValueGet(yousoValue_itemValue.Value, "名称", "")
                                                        End If
                                                        Dim strTarget2 = CalcManager.ValueGet(yousoValue_itemValue.Value, "規格", "")
                                                        If TypeOf strTarget2 Is String Then
                                                            strKikaku = CalcManager.ValueGet(yousoValue_itemValue.Value, "規格", "")
                                                        End If
                                                        Dim strMeisyou_kikaku = strMeisyou & " " & strKikaku
                                                        ' A small-truck title needs an item whose name and
                                                        ' spec together contain 4t, 小型車 and 割増; a night
                                                        ' title needs an item containing 夜間割.
                                                        If SentakuJyokenTitle.Contains("小型車") AndAlso strMeisyou_kikaku.Contains("4t") AndAlso
                                                            strMeisyou_kikaku.Contains("小型車") AndAlso strMeisyou_kikaku.Contains("割増") Then
                                                            Select Case StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0)
                                                                Case "アスファルト小型車割増"
                                                                    ' The answer comes from the surcharge amount in
                                                                    ' gdicHosei, keyed by a half-width name: a positive
                                                                    ' number gives あり, while anything else gives an
                                                                    ' empty string rather than なし.
                                                                    If (IsNumeric(CalcManager.ValueGet(gdicHosei, "ｱｽﾌｧﾙﾄ小型車割増", "")) AndAlso CDec(CalcManager.ValueGet(gdicHosei, "ｱｽﾌｧﾙﾄ小型車割増", "")) > 0) Then
                                                                        Return "あり"
                                                                    Else
                                                                        Return ""
                                                                    End If
                                                                Case "生コン小型車割増"
                                                                    If (IsNumeric(CalcManager.ValueGet(gdicHosei, "生ｺﾝ小型車割増", "")) AndAlso CDec(CalcManager.ValueGet(gdicHosei, "生ｺﾝ小型車割増", "")) > 0) Then
                                                                        Return "あり"
                                                                    Else
                                                                        Return ""
                                                                    End If
                                                            End Select
                                                        ElseIf SentakuJyokenTitle.Contains("夜間") AndAlso strMeisyou_kikaku.Contains("夜間割") Then
                                                            Select Case StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0)
                                                                Case "アスファルト夜間割増"
                                                                    If (IsNumeric(CalcManager.ValueGet(gdicHosei, "ｱｽﾌｧﾙﾄ夜間割増", "")) AndAlso CDec(CalcManager.ValueGet(gdicHosei, "ｱｽﾌｧﾙﾄ夜間割増", "")) > 0) Then
                                                                        Return "あり"
                                                                    Else
                                                                        Return ""
                                                                    End If
                                                            End Select
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                Next
                                ' Reached when the first gdicT040 entry with the right code has no
                                ' qualifying item; later gdicT040 entries are not examined.
                                Return "なし"
                            End If
                        Next
                    End If
                ' The crushed-stone small-truck title uses its own A000 code and only checks name
                ' plus spec for 4t, with no 小型車 or 割増 test.
                Case "砕石小型車割増"
                    If TypeOf CalcManager.ValueGet(dic設定, "DicPdf明細一覧", "") Is Dictionary(Of String, Object) Then
                        For Each DicPdf In gdicT040
                            If (skData.PrmGet(DicPdf.Value, "A000", vbTab) = "B0K00000-CB000000-03") Then
                                Dim dic100 = skData.PrmGet(DicPdf.Value, "M900", vbTab)
                                Dim text = skData.PrmGet(dic100, "SPkubun")
                                ' A blank SPkubun leaves the loop, and the function then returns
                                ' なし.
                                If String.IsNullOrWhiteSpace(text) Then
                                    Exit For
                                End If
                                Dim dicDicPdf As Dictionary(Of String, Object) = CalcManager.ValueGet(dic設定, "DicPdf明細一覧", "")
                                For Each dicYouso In dicDicPdf
                                    If TypeOf dicYouso.Value Is Dictionary(Of String, Object) AndAlso CalcManager.ValueGet(dicYouso.Value, "SP区分", "") = text Then
                                        ' Here 名称 and 規格 are read straight from the group, not
                                        ' from nested items, and are joined without a space.
                                        If ((CalcManager.ValueGet(dicYouso.Value, "名称", "") & "" & CalcManager.ValueGet(dicYouso.Value, "規格", "")).contains("4t") = True) Then
                                            If (IsNumeric(CalcManager.ValueGet(gdicHosei, "砕石小型車割増", "")) AndAlso CDec(CalcManager.ValueGet(gdicHosei, "砕石小型車割増", "")) > 0) Then
                                                Return "あり"
                                            Else
                                                Return ""
                                            End If
                                        End If
                                    End If
                                Next
                                ' Only the first gdicT040 entry with the crushed-stone code is
                                ' checked; if nothing in it matched, the result is なし.
                                Exit For
                            End If
                        Next
                        Return "なし"
                    End If
                Case Else
            End Select
            ' strPDF条件_All is never assigned in this function, so any title containing 夜間割増 that
            ' reaches this check returns here.
            If SentakuJyokenTitle.Contains("夜間割増") AndAlso strPDF条件_All.Contains("夜間割増") = False Then
                ' The answer is taken from the 夜間割増引継 setting in gdic設定: あり when it trims to あり,
                ' otherwise なし.
                If gdic設定("夜間割増引継").trim = "あり" Then
                    Return "あり"
                Else
                    Return "なし"
                End If
            End If

            ' For this one unit-price table with automatic build-up set to する, three titles get
            ' preset answers before any PDF line is used.
            If gstr単価表コード = "B3K00002-226320-00" Then
                If CalcManager.ValueGet(dic設定, "自動積み上げ", "") = "する" Then
                    If SentakuJyokenTitle = "基礎砕石の有無" Then
                        Return "有り"
                    ElseIf StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0) = "均しコンクリートの有無" Then
                        Return "無し"
                    ElseIf StrConv(SentakuJyokenTitle, VbStrConv.Wide, 0) = "養生工の種類" AndAlso SentakuJyokenValue = "養生" Then
                        Return "一般養生"
                    End If
                End If
            End If

            ' A numeric second part is handled here only when the title is not itself a
            ' numeric-input title.
            If SentakuJyokenTitle.Contains("(実数入力") = False AndAlso IsNumeric(strPDF条件_Second) Then
                If SentakuJyokenValue.Contains("運搬距離") Then
                    ' The distance is passed on under the key 運搬距離(実数入力_ so that
                    ' GetHikitugiJyokenValue can carry it into the matching numeric-input
                    ' condition; a blank result lets the normal processing continue.
                    Dim hnTunagu_START_dic As New Dictionary(Of String, String)
                    hnTunagu_START_dic.Add("運搬距離(実数入力_", strPDF条件_Second)
                    Dim str条件Jyoken見出_add = ""
                    Dim JyokenItems継続1 As String() = {}
                    Dim Index継続1 = 0
                    Dim lstJyoken As New List(Of H2Classes.Model.JyokenClass)
                    Dim lst_Jyoken_Meisai As New List(Of Jyoken_Meisai)
                    Dim str継続ヒットあり = GetHikitugiJyokenValue(intCurrentGyo, SentakuJyokenTitle, str条件Jyoken見出_add,
                                                      lstCombo, hnTunagu_START_dic, JyokenItems継続1, Index継続1,
                                                      lstJyoken, lst_Jyoken_Meisai, True)
                    If String.IsNullOrWhiteSpace(str継続ヒットあり) = False Then
                        Return str継続ヒットあり
                    End If
                ElseIf SentakuJyokenValue.Contains("不足分弁償金") Then

                    ' A shortage compensation of 0 renames the first combo entry showing 無 or なし
                    ' to the looked-up value and clears the number, so that entry can be matched
                    ' by name later.
                    If strPDF条件_Second.Trim = "0" Then
                        For Each itm In lstCombo
                            If itm.Disp.Contains("無") OrElse itm.Disp.Contains("なし") Then
                                itm.Disp = SentakuJyokenValue
                                strPDF条件_Second = ""
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' These block tables return a fixed numeric-input answer only when condition row 0 is
            ' 設置 and row 1 is of the 各種(600mm以下 type.
            If SentakuJyokenTitle.Contains("m当たり") AndAlso SentakuJyokenTitle.Contains("ブロック使用量") _
                               AndAlso gstr単価表コード.Length > 3 Then
                If gstr単価表コード.StartsWith("B3K") Then
                    If gstr単価表コード.Contains("422510") OrElse gstr単価表コード.Contains("422520") Then
                        If lstJeokenMeisai.Count > 1 AndAlso String.IsNullOrWhiteSpace(lstJeokenMeisai(0).選択条件) = False _
                                            AndAlso lstJeokenMeisai(0).選択条件 = "設置" _
                                            AndAlso String.IsNullOrWhiteSpace(lstJeokenMeisai(1).選択条件) = False _
                                            AndAlso lstJeokenMeisai(1).選択条件.Contains("各種(600mm以下") Then
                            ' The answer carries the 実数入力: prefix that marks a numeric-input
                            ' condition value.
                            Return "実数入力:" & "1.65"
                        End If
                    End If
                End If
            End If

            ' With no PDF condition and no lookup result there is nothing to choose, so the answer
            ' is empty and no message is shown.
            If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(SentakuJyokenValue) Then
                Return ""
            End If

            ' The message number 1 marks a failure of the first lookup, and 2 marks one while
            ' retrying the later lines.
            If String.IsNullOrWhiteSpace(SentakuJyokenValue) Then
                MessageBox.Show("1条件選択値が抽出できません")
                Return ""
            End If

            ' The original text is kept because strPDF条件 is rebuilt on every pass, while the loop
            ' bound and indexes refer to the original lines.
            Dim strPDF条件_Org As String = strPDF条件
            Dim strRet As String = ""
            Dim strPDF条件_Return = ""
            ' Example: with lines A[改行]B[改行]C, if A gives nothing then strPDF条件 becomes B[改行]C and
            ' A is kept aside; if B then succeeds, strPDF条件 is returned as B[改行]C[改行]A.
            For I As Integer = 0 To Split(strPDF条件_Org, "[改行]").Count() - 1
                strRet = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上,
                                                 SentakuJyokenTitle, SentakuJyokenValue, lstJeokenMeisai, strPDF条件_Second, dic設定, strPDF条件_First)
                If String.IsNullOrWhiteSpace(strRet) = False Then
                    '正常にユーザ選択したとき
                    If String.IsNullOrWhiteSpace(strPDF条件) = False AndAlso strPDF条件.Trim = "完了" Then
                        strPDF条件 = ""
                    End If
                    If String.IsNullOrWhiteSpace(strPDF条件) = False AndAlso String.IsNullOrWhiteSpace(strPDF条件_Return) = False Then
                        strPDF条件 = strPDF条件 & "[改行]"
                    End If
                    strPDF条件 = strPDF条件 & strPDF条件_Return
                    Return strRet
                End If

                ' The remaining text is rebuilt from the lines after the current one, skipping
                ' blank joins so no leading [改行] appears.
                strPDF条件 = ""             '一旦クリア
                For J = I + 1 To Split(strPDF条件_Org, "[改行]").Count() - 1
                    If String.IsNullOrWhiteSpace(strPDF条件) = False Then
                        strPDF条件 = strPDF条件 & "[改行]"
                    End If
                    strPDF条件 = strPDF条件 & Split(strPDF条件_Org, "[改行]")(J)
                Next
                ' After the last line has been tried, no lines remain, so the search ends with an
                ' empty answer.
                If String.IsNullOrWhiteSpace(strPDF条件) Then
                    Return ""
                Else
                    If String.IsNullOrWhiteSpace(strPDF条件_Return) = False Then
                        strPDF条件_Return = strPDF条件_Return & "[改行]"
                    End If
                    ' The line just tried is kept aside in order, so it can be appended again
                    ' after a later success.
                    strPDF条件_Return = strPDF条件_Return & Split(strPDF条件_Org, "[改行]")(I)
                    strPDF条件_First = Split(strPDF条件, "[改行]")(0)
                    ' strPDF条件_Second is reset before each new lookup so a number from the
                    ' previous line is not reused.
                    strPDF条件_Second = ""
                    '次の条件から選択する
                    SentakuJyokenValue = model_kensaku.get発注書_条件リスト(str発注者_条件, strPDF条件_First, SentakuJyokenTitle, "", gdic設定, strPDF条件_Second)
                    ' An empty or finished remainder whose next lookup also gives nothing ends
                    ' quietly without the message.
                    If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                        If String.IsNullOrWhiteSpace(SentakuJyokenValue) = True Then
                            Return ""
                        End If
                    End If
                End If
                If String.IsNullOrWhiteSpace(SentakuJyokenValue) Then
                    MessageBox.Show("2条件選択値が抽出できません")
                    Return ""
                End If
            Next

            ' The loop returns on every pass, so this line is reached only when strPDF条件 holds no
            ' lines at all.
            Return ""

        Catch ex As Exception
            ' The exception is written both to the event log and to the file log as a warning with
            ' id 1, and the caller receives an empty answer.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1, Nothing, Nothing, Nothing)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)

            Return ""
        End Try
    End Function

End Class
