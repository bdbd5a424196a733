' Picks the value for one ordering-condition row from the orderer name and the PDF condition text,
' whose entries are joined by the "[改行]" marker. GetHacyuJyokenValue first lets
' GetHacyuJyokenValue_前判定 answer surcharge and correction titles for orderers containing 広島 or 東京.
' It then dispatches on the orderer text to a per-orderer handler. The 広島県 and 岡山県 handlers look
' up the first PDF entry with get発注書_条件リスト and pass it to GetHacyuJyokenValue_sub; the 広島県 handler
' retries with each later entry. strPDF条件 is ByRef, so handlers return the remaining PDF entries
' to the caller, and the pre-check rewrites the shared gstrPDF条件_Work.
Imports H2Classes.ViewModel
Imports SkClasses.Common
Imports SkClasses.Common.SkLog
Imports SkClasses.Common.SkStringMath
Imports SkClasses.ProgressReport
Imports SkClasses.WPF.StartupOption
Imports GrapeCity.Windows.SpreadGrid.Implementation

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' 標準発注条件値を取得  
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="str単価表名">三次市（P3K030087=a,02 修繕 小修繕 一般 a=P3Y020002=a,02 修繕 小修繕 一般 b=P3Y020003=a,02 修繕 小修繕 一般 c=）を特定するため</param>
    ''' <param name="strPDF条件"></param>
    ''' <param name="strM900_表題"></param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intGyo_Jyoken"> 選択した行</param>
    ''' <param name="intGyo_JyokenOld_自動積上">標準発注条件[添付]をセットした行　次に選択行の優先順位が高い</param>
    ''' <param name="SentakuJyokenTitle">この行のタイトル</param>
    ''' <returns></returns>
    ''' <remarks>ARICの時のstrM900_表題に「砕石（陸送費:距離区分):」があると正しい値が入らないのでARIC選択の時はコンボ選択</remarks>
    Public Function GetHacyuJyokenValue(
        ByVal str発注者_条件 As String,
        ByVal str単価表名 As String,
        ByRef strPDF条件 As String,
        ByVal strM900_表題 As String,
        ByVal lstCombo As List(Of ListClass),
        ByVal intGyo_Jyoken As Integer,
        ByVal intGyo_JyokenOld_自動積上 As Integer,
        ByVal SentakuJyokenTitle As String,
        ByVal dic設定 As Dictionary(Of String, Object),
        ByRef lstJeokenMeisai As List(Of Jyoken_Meisai)
    ) As String

        Try
            Dim WV As New ViewModel_Kensaku
            Dim skDict As New Dictionary

            ' A blank title or a negative selected row ends the lookup with an empty string before
            ' any orderer logic runs.
            If String.IsNullOrWhiteSpace(SentakuJyokenTitle) OrElse intGyo_Jyoken < 0 Then Return ""

            ' A non-blank answer from the pre-check wins over every orderer handler. A blank
            ' answer falls through to the Select Case below.
            If str発注者_条件.Contains("広島") OrElse str発注者_条件.Contains("東京") Then
                Dim strWk As String = Me.GetHacyuJyokenValue_前判定(SentakuJyokenTitle, strM900_表題, str発注者_条件, strPDF条件, dic設定, lstCombo)
                If Not String.IsNullOrWhiteSpace(strWk) Then Return strWk
            End If

            ' Select Case True takes the first Case whose test is True, so order matters. 広島市 is
            ' tested before 広島県, and ARIC is tested before the broader 神奈川県 test, because
            ' 神奈川県_ARIC also contains 神奈川県. The Or operators evaluate both sides.
            Select Case True
                Case str発注者_条件.Contains("尾道市") Or str発注者_条件.Contains("世羅町") Or str発注者_条件.Contains("三次市")
                    Return Me.GetHacyuJyokenValue_尾道市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, dic設定)

                Case str発注者_条件.Contains("庄原市")
                    Return Me.GetHacyuJyokenValue_庄原市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, dic設定)

                ' An orderer containing 岡山市 goes to the 岡山市 handler only when strPDF条件 contains
                ' "=". Otherwise the next Case sends it to the 岡山県 handler.
                Case str発注者_条件.Contains("岡山市") And strPDF条件.Contains("=")
                    Return Me.GetHacyuJyokenValue_岡山市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, dic設定)

                Case str発注者_条件.Contains("岡山県") Or str発注者_条件.Contains("岡山市")
                    Return Me.GetHacyuJyokenValue_岡山県(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, dic設定)

                ' The 広島市 and 広島県 handlers receive intGyo_Jyoken twice, as both the current row
                ' and the selected row.
                Case str発注者_条件.Contains("広島市")
                    Return Me.GetHacyuJyokenValue_広島市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                Case str発注者_条件.Contains("広島県")
                    Return Me.GetHacyuJyokenValue_広島県(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                ' 中国地整 and 四国地整 reuse the 広島市 handler.
                Case str発注者_条件.Contains("中国地整") Or str発注者_条件.Contains("四国地整")
                    Return Me.GetHacyuJyokenValue_広島市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                Case str発注者_条件.Contains("神奈川県_ARIC") Or str発注者_条件.Contains("ARIC")
                    Return Me.GetHacyuJyokenValue_神奈川県_ARIC(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                Case str発注者_条件.Contains("神奈川県 県土整備局") Or str発注者_条件.Contains("神奈川県")
                    Return Me.GetHacyuJyokenValue_神奈川県_県土整備局(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)


                Case str発注者_条件.Contains("横浜市")
                    Return Me.GetHacyuJyokenValue_横浜市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                Case str発注者_条件.Contains("川崎市")
                    Return Me.GetHacyuJyokenValue_川崎市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)


                ' The Tokyo and Osaka cases compare the trimmed orderer text for equality rather
                ' than using Contains, so any extra words after the name do not match. 東京都水道
                ' shares the 東京都_その他 handler.
                Case str発注者_条件.Trim = "東京都_その他"
                    Return Me.GetHacyuJyokenValue_東京都_その他(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)
                Case str発注者_条件.Trim = "東京都"
                    Return Me.GetHacyuJyokenValue_東京都(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                Case str発注者_条件.Trim = "東京都水道"
                    Return Me.GetHacyuJyokenValue_東京都_その他(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)
                Case str発注者_条件.Trim = "大阪府"
                    Return Me.GetHacyuJyokenValue_大阪府(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                ' 枚方市 must appear at the start of the orderer text.
                Case str発注者_条件.StartsWith("枚方市")
                    Return Me.GetHacyuJyokenValue_枚方市(str発注者_条件, str単価表名, strPDF条件, strM900_表題, lstCombo, intGyo_Jyoken, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, lstJeokenMeisai, intGyo_Jyoken, dic設定)

                ' Any orderer not matched above has no handler and gets an empty string.
                Case Else '発注者区分 str発注者_条件　else
                    Return ""
            End Select

        Catch ex As Exception
            ' An exception in the pre-check or in a handler is logged as a warning to both the
            ' event log and the file log. The caller then gets an empty string instead of the
            ' exception.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Answers some condition titles without parsing PDF entries and returns "" when none of its
    ''' rules decides. The rules run in this order: small-vehicle surcharge, night surcharge, an
    ''' explicit title &amp; 初期値 setting, then the 標準 defaults for 賃料補正 and 鉄筋工補正. Unlike the
    ''' caller, it compares the orderer with = "広島県" and = "広島市", so other Hiroshima or Tokyo
    ''' orderers skip the defaults for missing entries.
    ''' </summary>
    Private Function GetHacyuJyokenValue_前判定(ByVal SentakuJyokenTitle As String, ByVal strM900_表題 As String, ByVal str発注者_条件 As String, ByVal strPDF条件 As String, ByVal dic設定 As Dictionary(Of String, Object), ByVal lstCombo As List(Of ListClass)) As String
        Dim skDict As New Dictionary
        Dim WV As New ViewModel_Kensaku
        ' AndAlso binds tighter than Or. This test is therefore true when the title is contained
        ' in gstr補正区分文字列, or contains 賃料補正 or 賃料長期補正, or contains both 鉄筋工補正 and 小型車割増.
        If gstr補正区分文字列.Contains(SentakuJyokenTitle) _
            Or SentakuJyokenTitle.Contains("賃料補正") _
            Or SentakuJyokenTitle.Contains("賃料長期補正") _
            Or SentakuJyokenTitle.Contains("鉄筋工補正") _
            AndAlso SentakuJyokenTitle.Contains("小型車割増") Then
            ' The PDF備考 parameter of the M900 title decides first. If it mentions 小型車割増, あり is
            ' checked before なし. If it mentions the surcharge with neither word, nothing is
            ' returned here and later rules run.
            Dim chk小型車 As String = skData.PrmGet(strM900_表題, "PDF備考")
            If chk小型車.Contains("小型車割増") Then
                If chk小型車.Contains("あり") Then Return "あり"
                If chk小型車.Contains("なし") Then Return "なし"
            ElseIf str発注者_条件 = "広島県" Then
                Dim IsYaChk As Boolean = False
                For Each vv As String In Split(strPDF条件, "[改行]")
                    If vv.Contains("小型車割増") Then IsYaChk = True : Exit For
                Next
                If Not IsYaChk Then Return "なし" '小型車割増の条件がPDFになくてもいい
            ElseIf str発注者_条件 = "広島市" Then
                Dim IsYaChk As Boolean = False
                For Each vv As String In Split(strPDF条件, "[改行]")
                    If vv.Contains("小型車割増") Then IsYaChk = True : Exit For
                Next
                If Not IsYaChk Then Return "なし" '小型車割増の条件がPDFになくてもいい

            End If
        End If


        '夜間割増 前判定 
        If SentakuJyokenTitle.Contains("夜間割増") Then
            ' The carried-over night-surcharge setting is read from the global gdic設定, not from
            ' dic設定. An あり there overrides the PDF remarks.
            If skDict.ValueGet(gdic設定, "夜間割増引継", "").trim = "あり" Then Return "あり"
            Dim chk夜 As String = skData.PrmGet(strM900_表題, "PDF備考")
            If chk夜.Contains("夜間割増") Then
                If chk夜.Contains("あり") Then Return "あり"
                If chk夜.Contains("なし") Then Return "なし"
            ElseIf str発注者_条件 = "広島県" Then
                Dim IsYaChk As Boolean = False
                For Each vv As String In Split(strPDF条件, "[改行]")
                    If vv.Contains("夜間割増") Then IsYaChk = True : Exit For
                Next
                If Not IsYaChk Then Return "なし" '夜間割増の条件がPDFになくてもいい
            ElseIf str発注者_条件 = "広島市" Then
                Dim IsYaChk As Boolean = False
                For Each vv As String In Split(strPDF条件, "[改行]")
                    If vv.Contains("夜間割増") Then IsYaChk = True : Exit For
                Next
                If Not IsYaChk Then Return "なし" '夜間割増の条件がPDFになくてもいい

            End If

        End If
        '初期値設定があるのはテストで追加した「東京都　その他」だけのはず
        If dic設定.ContainsKey(SentakuJyokenTitle & "初期値") AndAlso Not String.IsNullOrWhiteSpace(CStr(dic設定.Item(SentakuJyokenTitle & "初期値"))) Then
            Return CStr(dic設定.Item(SentakuJyokenTitle & "初期値"))
        End If
        '東京都　その他　夜間割増　初期値で「標準」状態　
        If SentakuJyokenTitle.Contains("賃料補正") AndAlso dic設定.ContainsKey("夜間割増引継") Then
            If dic設定.Item("夜間割増引継") = "なし" OrElse dic設定.Item("夜間割増引継").contains("無") = True Then
                'PDFに「標準　（=賃料複合補正:2.00）」　この時　2023/01/31 時点で戻りは "2.00"
                'PDFに「夜間割増なし　（=賃料複合補正:1.125）」　この時　2023/01/31 時点で戻りは "1.125"
                For Each cc As ListClass In lstCombo
                    If cc.Disp.Contains("標準") Then
                        Dim strWorkPDF As String = ""
                        ' The shared gstrPDF条件_Work is pruned so that entries already answered by
                        ' the 標準 choice are not parsed again. "完了" and blank text are kept
                        ' unchanged. Otherwise each non-blank entry whose lookup starts with 標準 is
                        ' dropped and the rest are rejoined with [改行]; for example, "X[改行]Y" where
                        ' only Y looks up as 標準 leaves "X".
                        If gstrPDF条件_Work.Trim = "完了" OrElse String.IsNullOrWhiteSpace(gstrPDF条件_Work) Then
                            strWorkPDF = gstrPDF条件_Work
                        Else
                            For Each vv As String In Split(gstrPDF条件_Work, "[改行]")
                                If Not String.IsNullOrWhiteSpace(vv) Then
                                    If Not WV.get発注書_条件リスト(str発注者_条件, vv, SentakuJyokenTitle, "", gdic設定).StartsWith("標準") Then
                                        If Not String.IsNullOrWhiteSpace(strWorkPDF) Then strWorkPDF &= "[改行]"
                                        strWorkPDF &= vv
                                    End If
                                End If
                            Next
                        End If
                        ' The pruned text is written back before the combo Name is returned, so
                        ' later readers of gstrPDF条件_Work see only the remaining entries.
                        gstrPDF条件_Work = strWorkPDF
                        Return cc.Name
                    End If
                Next
            End If
        End If

        '鉄筋補正　初期値で「標準」状態
        If SentakuJyokenTitle = "鉄筋工補正" Then
            If skDict.ValueGet(dic設定, "時間的制約", "") = "なし" OrElse skDict.ValueGet(dic設定, "時間的制約", "").contains("無") = True Then

                For Each cc As ListClass In lstCombo
                    If cc.Disp.Contains("標準") Then
                        Dim strWorkPDF As String = ""
                        If gstrPDF条件_Work.Trim = "完了" OrElse String.IsNullOrWhiteSpace(gstrPDF条件_Work) Then
                            strWorkPDF = gstrPDF条件_Work
                        Else
                            For Each vv As String In Split(gstrPDF条件_Work, "[改行]")
                                If Not String.IsNullOrWhiteSpace(vv) Then
                                    If Not WV.get発注書_条件リスト(str発注者_条件, vv, SentakuJyokenTitle, "", gdic設定).StartsWith("標準") Then
                                        If Not String.IsNullOrWhiteSpace(strWorkPDF) Then strWorkPDF &= "[改行]"
                                        strWorkPDF &= vv
                                    End If
                                End If
                            Next
                        End If
                        gstrPDF条件_Work = strWorkPDF
                        Return cc.Name
                    End If
                Next
            End If
        End If
        ' No rule applied, so the caller goes on to the orderer handler.
        Return ""

    End Function

    ''' <summary>
    ''' 広島県
    ''' </summary>
    ''' <param name="str発注者_条件"></param>
    ''' <param name="strTankahyoMei">三次市（P3K030087=a,02 修繕 小修繕 一般 a= P3Y020002=a,02 修繕 小修繕 一般 b=P3Y020003=a,02 修繕 小修繕 一般 c=）を特定するため</param>
    ''' <param name="strPDF条件"></param>
    ''' <param name="strM900_表題"></param>
    ''' <param name="lstCombo"></param>
    ''' <param name="intGyo_JyokenOld_自動積上"></param>
    ''' <param name="SentakuJyokenTitle"></param>
    ''' <param name="dic設定"></param>
    ''' <param name="lstJeokenMeisai"></param>
    ''' <param name="intCurrentGyo"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 2021/09/14　
    ''' 「単価表」と 「見積条件」タイトルを列挙　この発注条件欄の行を探し　解析　一致したら　発注条件値を返す
    ''' </remarks>
    Private Function GetHacyuJyokenValue_広島県(
    ByVal str発注者_条件 As String,
    ByVal strTankahyoMei As String,
    ByRef strPDF条件 As String,
    ByVal strM900_表題 As String,
    ByVal lstCombo As List(Of ListClass),
    ByVal intCurrentGyo As Integer,
    ByVal intGyo_JyokenOld_自動積上 As Integer,
    ByVal SentakuJyokenTitle As String,
    ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
    ByVal intGyo_Jyoken As Integer,
    ByVal dic設定 As Dictionary(Of String, Object)
    ) As String
        ' The lookup key is always the first [改行] entry of strPDF条件. When the sub-call finds no
        ' value for that entry, the loop below drops it and retries with the next one, so entries
        ' are consumed front to back.
        Try
            Dim WV As New ViewModel_Kensaku
            ' Split returns at least one element, so index 0 exists even for an empty PDF text.
            Dim strKoji名A1() As String = Split(strPDF条件, "[改行]")
            Dim strKoji名 As String = strKoji名A1(0)                         '工事名
            Dim str判定 As String = ""
            Dim str発注者_条件_jyouken As String = WV.get発注書_条件リスト(str発注者_条件, strKoji名, SentakuJyokenTitle, "", gdic設定, str判定)
            ' For 損率補正, the whole PDF text is scanned when the first entry's lookup neither
            ' mentions 損料率 nor equals "-". An entry with 損料率 but not 率乗算, or an entry ending in
            ' "-", replaces the lookup result, and the last such entry wins. Every other entry is
            ' kept.
            If SentakuJyokenTitle = "損率補正" Then
                If Not str発注者_条件_jyouken.Contains("損料率") AndAlso str発注者_条件_jyouken.Trim <> "-" Then
                    '1.19（個別要件などPDF条件に損料率があると対応できない。現場状況による材料損料率の率乗算_実数入力はPDFにあるので Then から始める。）
                    Dim strPDF = ""
                    For Each vv As String In Split(strPDF条件, "[改行]")
                        ' AndAlso binds tighter than OrElse in this test. An empty entry reaches
                        ' Substring with a start index of -1 and throws, which the Catch turns
                        ' into "".
                        If vv.Contains("損料率") AndAlso Not vv.Contains("率乗算") OrElse vv.Substring(vv.Length - 1, 1) = "-" Then
                            str発注者_条件_jyouken = WV.get発注書_条件リスト(str発注者_条件, vv, SentakuJyokenTitle, "", gdic設定, str判定)    '｛損料率」がPDFにあるタイトルを選択。
                        Else
                            If Not String.IsNullOrWhiteSpace(strPDF) Then strPDF += "[改行]"
                            strPDF += vv
                        End If

                    Next
                    ' strPDF条件 is ByRef, so the matched entries are removed from the caller's
                    ' text.
                    strPDF条件 = strPDF
                End If

            ElseIf SentakuJyokenTitle = "施工区分" AndAlso Not strPDF条件.Contains("層施工") AndAlso intGyo_Jyoken >= 0 AndAlso intGyo_Jyoken < lstJeokenMeisai.Count _
                        AndAlso Not String.IsNullOrEmpty(lstJeokenMeisai(intGyo_Jyoken).選択条件) Then

                ' For 施工区分, the saved 選択条件 on the selected row is returned without parsing the
                ' PDF. This happens when the PDF does not mention 層施工, the row index lies within
                ' lstJeokenMeisai, and that 選択条件 is non-empty.
                Return lstJeokenMeisai(intGyo_Jyoken).選択条件
                '2021/03/16 トグルボックスにマウスオーバーしたとき　連動させ施工区分の重複表示を解決させるため
                '次に判断　見積作成ボタン後の自動積算実行
            ElseIf SentakuJyokenTitle = "現場状況による材料損料率の率乗算_実数入力" Then
                '現場状況による材料損料率の率乗算_実数入力　は損料率がPDFになくても必要
                Dim strPDF As String = ""
                ' The PDF text is scanned only when the first entry's lookup mentions both 損料率 and
                ' 率乗算. Each such entry makes the result whatever str判定 holds after the lookup, and
                ' those entries are removed from strPDF条件. This title returns here in every case,
                ' even with the unchanged lookup result.
                If str発注者_条件_jyouken.Contains("損料率") AndAlso str発注者_条件_jyouken.Contains("率乗算") Then
                    For Each vv As String In Split(strPDF条件, "[改行]")
                        If vv.Contains("損料率") AndAlso vv.Contains("率乗算") Then
                            str発注者_条件_jyouken = str判定   '判定後実数文字列があるのは判定値["標準（-）"]だけ
                        Else
                            If Not String.IsNullOrWhiteSpace(strPDF) Then strPDF += "[改行]"
                            strPDF += vv
                        End If

                    Next
                    strPDF条件 = strPDF
                End If

                Return str発注者_条件_jyouken
            End If

            '「アスファルト舗装」工事を見つける
            If gstr単価表コード.Substring(3) = "B3K00002-226030-00".Substring(3) AndAlso SentakuJyokenTitle.Contains("規格") Then
                '「再生密粒度アスコン（再生） 4 P16.3 50 1:8.3」
                str発注者_条件_jyouken = Split(str発注者_条件_jyouken, "_")(0)  ' 広島県　アスファルト工は戻り値　規格-A2-S13-50　の次のような「_8+11」
                'つまりA2-S13-50    _8+11はコード後尾は　PDF条件に存在する 
            ElseIf gstr単価表コード.Substring(3) = "B3K00002-223920-00".Substring(3) AndAlso SentakuJyokenTitle.Contains("荷重") Then
                'カッコ類を半角に変換してからカッコがなくなるまでカッコ内の文字を削除する
                While Not String.IsNullOrWhiteSpace(str発注者_条件_jyouken) AndAlso StrConv(str発注者_条件_jyouken, vbNarrow).Contains("(")
                    ' Both tariff-code checks above compare gstr単価表コード from its fourth character
                    ' on, so its first three characters are ignored. For the 荷重 title, StrConv
                    ' narrowing makes full-width brackets count too. Bracketed text is removed
                    ' repeatedly until no "(" remains or the value is blank.
                    str発注者_条件_jyouken = WV.名称_カッコ内文字削除(str発注者_条件_jyouken, "")
                End While
            End If

            '戻り値を発注者登録した条件表題に変換済みとし検査する。
            If SentakuJyokenTitle = "損率補正" AndAlso str発注者_条件_jyouken = "-" Then str発注者_条件_jyouken = "補正しない:1"

            ' A blank PDF text together with a blank lookup result ends quietly. A blank result
            ' with PDF text remaining is reported by the dialog below. For 損率補正, a "-" has already
            ' become 補正しない:1, so it passes this check.
            If String.IsNullOrWhiteSpace(strPDF条件) AndAlso String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then Return ""

            '発注条件の選択がなかったらエラー
            If String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then
                System.Windows.MessageBox.Show("1条件選択値が抽出できません")
                Return ""
            End If

            '引数にする文字列を保存
            Dim strTempPDF条件 = strPDF条件

            ' strTempPDF条件 keeps the original entries for rebuilding. strPDF_切捨 collects entries
            ' that produced no value, so they can be put back later.
            Dim strPDF_切捨 = ""   '先頭から切り捨てた項目
            ' Trace for "A[改行]B[改行]C" where only B yields a value. Pass 0 fails on A, strPDF条件
            ' becomes "B[改行]C", strPDF_切捨 becomes "A", and B is looked up. Pass 1 succeeds; if the
            ' sub-call leaves strPDF条件 unchanged, the method returns with "B[改行]C[改行]A". If no
            ' entry yields a value, the last pass rebuilds an empty text and returns "".
            For index As Integer = 0 To Split(strTempPDF条件, "[改行]").Count - 1
                ' strPDF条件, strKoji名, str判定 and the lookup result all describe the current first
                ' entry when this call is made.
                Dim strHacyuJyoken = GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, str発注者_条件_jyouken, lstJeokenMeisai, str判定, dic設定, strKoji名)       '工事名
                If Not String.IsNullOrWhiteSpace(strHacyuJyoken) Then
                    ' On success, a "完了" marker is cleared and the skipped entries are appended
                    ' after the remaining text. [改行] joins them only when both parts are
                    ' non-blank.
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso strPDF条件.Trim = "完了" Then strPDF条件 = ""
                    If Not String.IsNullOrWhiteSpace(strPDF条件) AndAlso Not String.IsNullOrWhiteSpace(strPDF_切捨) Then strPDF条件 += "[改行]"
                    strPDF条件 += strPDF_切捨

                    Return strHacyuJyoken       '発注書項目の[分類または適用]項目へ選択した[分類または適用]をセットする。
                End If

                '戻り値がなければ 
                strPDF条件 = ""
                ' The PDF text is rebuilt from the original entries after the current index. This
                ' discards any changes the sub-call made to strPDF条件.
                For ix As Integer = index + 1 To Split(strTempPDF条件, "[改行]").Count - 1       'index + 1 から　改行を入れて再生
                    If Not String.IsNullOrWhiteSpace(strPDF条件) Then strPDF条件 += "[改行]"
                    strPDF条件 += Split(strTempPDF条件, "[改行]")(ix)
                Next
                If String.IsNullOrWhiteSpace(strPDF条件) Then Return ""

                ' The entry that just failed goes to the end of the skipped list, which keeps the
                ' skipped entries in their original order.
                If Not String.IsNullOrWhiteSpace(strPDF_切捨) Then strPDF_切捨 += "[改行]"
                strPDF_切捨 += Split(strTempPDF条件, "[改行]")(index)        '切り捨てた項目を strPDF_切捨へ


                '発注書条件解析に先頭項目を渡す

                strKoji名A1 = Split(strPDF条件, "[改行]")
                strKoji名 = strKoji名A1(0)
                str判定 = ""
                ' The new first entry is looked up with a fresh str判定. The checks after it mirror
                ' the ones before the loop, and a second dialog reports a missing result.
                str発注者_条件_jyouken = WV.get発注書_条件リスト(str発注者_条件, strKoji名, SentakuJyokenTitle, "", gdic設定, str判定)
                If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                    If String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then Return ""
                End If
                If String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then
                    System.Windows.MessageBox.Show("2条件選択値が抽出できません")
                    Return ""
                End If

            Next

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try


    End Function


    ''' <summary>
    ''' Handles 岡山県, and 岡山市 when its PDF text has no "=". It looks up only the first [改行] entry and
    ''' passes it to GetHacyuJyokenValue_sub, with no retry over later entries.
    ''' </summary>
    Private Function GetHacyuJyokenValue_岡山県(ByVal str発注者_条件 As String,
                                          ByVal strTankahyoMei As String,
                                          ByRef strPDF条件 As String,
                                          ByVal strM900_表題 As String,
                                          ByVal lstCombo As List(Of ListClass),
                                          ByVal intCurrentGyo As Integer,
                                          ByVal intGyo_JyokenOld_自動積上 As Integer,
                                          ByVal SentakuJyokenTitle As String,
                                          ByRef lstJeokenMeisai As List(Of Jyoken_Meisai),
                                          ByVal dic設定 As Dictionary(Of String, Object)
     ) As String
        Try

            Dim WV As New ViewModel_Kensaku
            Dim strKoji名A1() As String = Split(strPDF条件, "[改行]")
            Dim strKoji名 As String = strKoji名A1(0)                         '工事名
            Dim str判定 As String = ""
            Dim str発注者_条件_jyouken As String = WV.get発注書_条件リスト(str発注者_条件, strKoji名, SentakuJyokenTitle, "", gdic設定, str判定)

            '条件項目名で発注者登録があり選択行がみつかるかどうか
            If String.IsNullOrWhiteSpace(strPDF条件) OrElse strPDF条件.Trim = "完了" Then
                ' A blank lookup is returned quietly as "" when the PDF text is blank or "完了".
                ' Otherwise the dialog below reports it before "" is returned.
                If String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then Return ""
            End If

            If String.IsNullOrWhiteSpace(str発注者_条件_jyouken) Then
                System.Windows.MessageBox.Show("3条件選択値が抽出できません")
                Return ""
            End If

            ' The sub-call receives strPDF条件 ByRef from this method's caller, so any change it
            ' makes reaches that caller.
            Return GetHacyuJyokenValue_sub(str発注者_条件, strTankahyoMei, strPDF条件, strM900_表題, lstCombo, intCurrentGyo, intGyo_JyokenOld_自動積上, SentakuJyokenTitle, str発注者_条件_jyouken, lstJeokenMeisai, str判定, dic設定, strKoji名)       '工事名

        Catch ex As Exception
            ' Exceptions are logged as warnings to both logs and turned into an empty result, as
            ' in the other handlers.
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try

    End Function

End Class
