' Recalculation support for the unit-price table view model. It has filters that rebuild arrays of
' tab-separated lines, and checks that each return an empty string when all is well or a message
' saying the table must be rebuilt. It also adjusts the shared gdict421 entries for the
' under-one-day correction, appends detail rows, builds the numbered T420_n parameter dictionary,
' and drives the two-pass recalculation around the surcharge carry-over. These members share state
' through globals such as gdict421, gdict424, gdict427, gdicT055, gdicGakusyu, gstrMode and
' gintautotan. Option Strict Off allows late-bound calls on the Object values of dic設定, such as
' .contains and the comparison with "True".
Option Strict Off
Imports H2.Kiniri
Imports System.Windows
Imports H2Classes.Model
Imports SkClasses
Imports H2Classes.ViewModel
Imports H2Classes.View
Imports System.Windows.Documents
Imports System.Linq

Partial Public Class H2_ViewModelClass
    ''' <summary>
    ''' Returns the lines that remain after dropping those whose sixth tab field marks a real-number
    ''' input. Kept lines are joined with "[区切]" and split again, so a kept line that itself
    ''' contains "[区切]" comes back as two elements. When every line is dropped, the result is one
    ''' empty string, not an empty array.
    ''' </summary>
    Private Function 再計算チェック_実数入力削除(ByVal strArray As String()) As String()
        Dim strTankaArrayto As String()
        Try
            Dim strTemp As String = ""
            For Each str As String In strArray
                ' Skipping blank lines and lines with fewer than six tab fields also protects the
                ' index (5) used by the later branches from going out of range.
                If String.IsNullOrWhiteSpace(str) = True Then
                    Continue For
                ElseIf Split(str, vbTab).Count < 6 Then
                    Continue For
                ElseIf String.IsNullOrWhiteSpace(Split(str, vbTab)(5)) = True Then
                    Continue For
                ElseIf Split(Split(str, vbTab)(5), "[_]")(0).StartsWith("実数入力") = True Then
                    Continue For
                ElseIf Split(Split(str, vbTab)(5), "[_]")(0).Contains("(実数入力_") = True Then
                    Continue For
                End If
                ' The separator goes in only once something is already collected, so the first
                ' kept line has no leading "[区切]".
                If String.IsNullOrWhiteSpace(strTemp) = False Then strTemp &= "[区切]"
                strTemp = strTemp & str
            Next
            strTankaArrayto = Split(strTemp, "[区切]")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            ' On any failure the input array is returned unchanged, so callers always receive an
            ' array.
            strTankaArrayto = strArray
        End Try
        Return strTankaArrayto
    End Function

    ''' <summary>
    ''' Removes one bracketed parameter item from the sixth tab field of each line and keeps every
    ''' line, including lines with fewer than six fields. Example: for str項目名 "数量" and field
    ''' "[単価_1][数量_2]", the text "[数量_2]" is found and replaced away, leaving "[単価_1]".
    ''' </summary>
    Private Function 再計算チェック_指定パラメータ項目除外(ByVal str項目名 As String, ByVal strArray As String()) As String()
        Dim strTankaArrayto As String()
        Try
            Dim strTemp As String = ""
            For Each str As String In strArray
                Dim strHesuyori = Split(str, vbTab)
                ' Splitting on "[" & str項目名 and counting more than one piece is a test for whether
                ' that prefix occurs anywhere in the field.
                If strHesuyori.Count > 5 AndAlso Split(strHesuyori(5), "[" & str項目名).Count > 1 Then
                    Dim strTemp5 = strHesuyori(5)
                    Dim strTemp2 = strTemp5.Substring(strTemp5.IndexOf("[" & str項目名))
                    ' The cut runs from the first occurrence up to and including the next "]". If
                    ' no "]" follows, the rest of the field is removed.
                    If strTemp2.IndexOf("]") > 0 Then strTemp2 = strTemp2.Substring(0, strTemp2.IndexOf("]") + 1)
                    strHesuyori(5) = skData.skReplace(strHesuyori(5), strTemp2, "")
                End If
                str = Join(strHesuyori, vbTab)
                If String.IsNullOrWhiteSpace(strTemp) = False Then strTemp &= "[区切]"
                strTemp = strTemp & str
            Next
            ' Whitespace entries at the start of the array are not followed by a separator, so the
            ' next line is appended straight onto them.
            strTankaArrayto = Split(strTemp, "[区切]")
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            strTankaArrayto = strArray
        End Try
        Return strTankaArrayto
    End Function

    ''' <summary>
    ''' Applies the under-one-day correction when gdict424 has entries and a condition detail title
    ''' mentions １日未満補正. It returns False only when an exception occurs, and strRec_w is set only
    ''' when some gdict421 entry is rewritten.
    ''' </summary>
    Private Function 再計算_１日未満補正(ByVal lstJyokenMeisai As List(Of Jyoken_Meisai), ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByRef strRec_w As String) As Boolean
        Dim blnRet As Boolean
        Try
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            Dim cdD As New SkClasses.Common.Dictionary

            If gdict424.Count > 0 Then
                Dim blnExist As Boolean = False
                For Each ele In lstJyokenMeisai
                    If ele.タイトル.Contains("１日未満補正") Then
                        blnExist = True
                        Exit For
                    End If
                Next
                If blnExist Then
                    Dim dictemp As New Dictionary(Of String, String)
                    ' Loops read from dictemp, which cdD.dicCopy fills from gdict421, while writes
                    ' go to gdict421. This way the dictionary being enumerated is not the one
                    ' being changed.
                    cdD.dicCopy(dictemp, gdict421)
                    '単価表データ
                    For Each kvp1 In dictemp
                        Dim str100 = sdSp.PrmGet(kvp1.Value, "A012", vbTab)
                        ' Clears an existing correction code that is a 22-character A012 starting
                        ' with "D". Example: a 22-character value becomes "D0 D00" plus its
                        ' characters from index 3 onward, which is 25 characters with "D" at index
                        ' 3. A rerun therefore no longer matches.
                        If str100.Length = 22 AndAlso str100.Substring(0, 1) = "D" AndAlso str100.Substring(3, 1) <> "D" Then
                            ' 補正コード抹消
                            gdict421(kvp1.Key) = sdSp.PrmSet(gdict421(kvp1.Key), "A012=D0 D00" & str100.Substring(3), vbTab)
                        End If
                    Next
                    ' Each gdict424 entry is applied only when its trimmed A010 code is not
                    ' already a detail row A001 and is found as an A001 in gdicT055.
                    For Each kvp1 In gdict424
                        blnExist = False
                        ' 補正名称
                        For Each 明細ele In lstTankahyoMeisai
                            If 明細ele.A001 = コード_先頭3バイト削除(sdSp.PrmGet(kvp1.Value, "A010", vbTab)) Then
                                blnExist = True
                                Exit For
                            End If
                        Next
                        If blnExist = False Then
                            For Each kvp4 In gdicT055
                                If sdSp.PrmGet(kvp4.Value, "A001", vbTab) = コード_先頭3バイト削除(sdSp.PrmGet(kvp1.Value, "A010", vbTab)) Then
                                    ' dictemp is refilled for each matching gdicT055 entry so that
                                    ' it reflects the A012 values already rewritten earlier in
                                    ' this loop.
                                    cdD.dicCopy(dictemp, gdict421)
                                    For Each kvp2 In dictemp
                                        ' Every gdict421 entry whose A011 equals this entry's A011
                                        ' gets A012 set to the full, untrimmed A010 code.
                                        If sdSp.PrmGet(kvp2.Value, "A011", vbTab) = sdSp.PrmGet(kvp1.Value, "A011", vbTab) Then
                                            gdict421(kvp2.Key) = sdSp.PrmSet(gdict421(kvp2.Key), "A012=" & sdSp.PrmGet(kvp1.Value, "A010", vbTab), vbTab)
                                            strRec_w = "１日未満補正"
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            End If
            blnRet = True
        Catch ex As Exception
            blnRet = False
        End Try
        Return blnRet
    End Function

    ''' <summary>
    ''' Compares the rebar code recorded in the detail rows with the rebar auto-correction setting.
    ''' The last matching row wins. A message is returned only when the recorded code belongs to the
    ''' other setting.
    ''' </summary>
    Private Function 再計算_鉄筋工チェック(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai), ByVal dic設定 As Dictionary(Of String, Object)) As String
        Dim strTekkinko As String = ""
        Dim strTekkinkoStr1 = "B0K00231-810010-00"
        Dim strTekkinkoStr2 = "D096050510000000000000"
        For Each ele In lstTankahyoMeisai
            If ele.A001.Contains(strTekkinkoStr1) = True Or ele.A001.Contains(strTekkinkoStr2) = True Then
                strTekkinko = ele.A001
            End If
        Next
        ' With no rebar row, there is nothing to compare.
        If String.IsNullOrWhiteSpace(strTekkinko) = True Then Return ""
        ' A missing key is handled like a setting that does not contain "する", so the second code
        ' is checked. "しない" does not contain "する", so it also takes the else branch.
        If dic設定.ContainsKey("鉄筋工補正自動設定機能使用フラグ") = True AndAlso dic設定("鉄筋工補正自動設定機能使用フラグ").contains("する") Then
            If strTekkinko.Contains(strTekkinkoStr1) = True Then
                Return "施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。鉄筋工の計上方法が[鉄筋工補正自動設定機能使用しない->使用する]に変更されています。"
            End If

        Else
            If strTekkinko.Contains(strTekkinkoStr2) = True Then
                Return "施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。鉄筋工の計上方法が[鉄筋工補正自動設定機能使用する->使用しない]に変更されています。"
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the rebuild message when gdict427 records the small-truck ready-mixed-concrete
    ''' surcharge as "あり" but a condition detail now selects "なし". Errors are logged and yield an
    ''' empty string.
    ''' </summary>
    Private Function 再計算_補正チェック(ByRef lstJyokeMeisai As List(Of Jyoken_Meisai)) As String
        Try
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            For Each kvp In gdict427
                If sdSp.PrmGet(kvp.Value, "A011", vbTab).Contains("生コン小型車割増") = True AndAlso sdSp.PrmGet(kvp.Value, "A012", vbTab).Contains("あり") = True Then
                    ' 補正あり
                    For Each ele In lstJyokeMeisai
                        ' StrConv to wide characters lets half-width title and selection text
                        ' match the full-width literals.
                        If StrConv(ele.タイトル, VbStrConv.Wide).Contains("生コン小型車割増") = True AndAlso StrConv(ele.選択条件, VbStrConv.Wide).Contains("なし") = True Then
                            ' 補正なし
                            Return "施工ﾊﾟｯｹｰｼﾞ単価表は再作成が必要です。お手数ですが「明細を一度削除」して新規に計上してください。"
                        End If
                    Next
                End If
            Next
            Return ""

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Detail rows whose M900 SPKijyun_Code equals this drain code need a rebuild when the night or
    ''' small-truck surcharge in M900 contains "あり". Errors are logged and yield an empty string.
    ''' </summary>
    Private Function 再計算_ドレーンチェック(ByRef lstTankahyou_Meisai As List(Of Tankahyou_Meisai)) As String
        Try
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            For Each ele In lstTankahyou_Meisai
                If sdSp.PrmGet(ele.M900, "SPKijyun_Code") = "D0 D011031810120000000000" Then
                    ' ドレーンの場合
                    If sdSp.PrmGet(ele.M900, "夜間割増").Contains("あり") = True Or sdSp.PrmGet(ele.M900, "小型車割増").Contains("あり") = True Then
                        Return "この単価表は再作製が必要です。"""
                    End If
                End If
            Next
            Return ""
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Appends one Tankahyou_Meisai built from the given values. If the conversion or construction
    ''' throws, the error is logged and nothing is added.
    ''' </summary>
    Public Sub lstTankahyou_Add(ByVal lstTankahyou_Meisai As List(Of Tankahyou_Meisai),
                                ByVal intGyo As Integer,
                                ByVal strCodeA004 As String,
                                ByVal strKubun As String,
                                ByVal strUser As String,
                                ByVal strtype As String,
                                ByVal strMeisyo As String,
                                ByVal strKikaku As String,
                                ByVal decKoseiKijyun As Decimal,
                                ByVal decHosei As Decimal,
                                ByVal decSuryo As Decimal,
                                ByVal strTani As String,
                                ByVal decTanka As Decimal,
                                ByVal decKingaku As Decimal,
                                ByVal strHassusyori As String,
                                ByVal decKijyun As Decimal,
                                ByVal decHikaku As Decimal,
                                ByVal strM010 As String,
                                ByVal strM011 As String,
                                ByVal strM013 As String,
                                ByVal strM014 As String,
                                ByVal strM900 As String,
                                ByVal strDicNo As String,
                                ByVal strTukekaeCode As String,
                                ByVal strBiko As String, ByVal decC014 As Decimal, ByVal strCodeA001 As String,
                                ByVal intI000 As Integer, ByVal intI020 As Integer, ByVal str機労材区分 As String,
                                ByVal str出現条件 As String, ByVal str単価補正値 As String, ByVal int構成番号 As Integer, ByVal str一覧定義 As String)


        Try
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            ' Text fields go through KeywordHenkanToKey before storage. strM014 is only trimmed,
            ' and strM900 is stored as given.
            strMeisyo = sdSp.KeywordHenkanToKey(strMeisyo)
            strKikaku = sdSp.KeywordHenkanToKey(strKikaku)
            strTani = sdSp.KeywordHenkanToKey(strTani)
            strBiko = sdSp.KeywordHenkanToKey(strBiko)
            strM010 = sdSp.KeywordHenkanToKey(strM010)
            strM011 = sdSp.KeywordHenkanToKey(strM011)
            strM013 = sdSp.KeywordHenkanToKey(strM013)

            ' 資料 and 採用単価名 are taken from the M900 parameter string and passed to the row as
            ' separate values.
            Dim strShiryo As String = sdSp.KeywordHenkanToKey(sdSp.PrmGet(strM900, "資料"))
            Dim strSaiyoTanka As String = sdSp.KeywordHenkanToKey(sdSp.PrmGet(strM900, "採用単価名"))
            ' The first text column joins name and specification with vbCrLf, while the name and
            ' specification are also stored separately.
            lstTankahyou_Meisai.Add(New Tankahyou_Meisai(intGyo, strCodeA004, strKubun, strUser, strtype,
                                                         strMeisyo & vbCrLf & strKikaku, strMeisyo, strKikaku, decKoseiKijyun, decHosei, decSuryo, strTani, decTanka, decKingaku, strHassusyori,
                                                         decKijyun, decHikaku, strM010, strM011, strM013, Trim(strM014),
                                                         strM900, strDicNo, strTukekaeCode, strBiko, strSaiyoTanka, strShiryo,
                                                         decC014, strCodeA001, intI000, intI020, str機労材区分, str出現条件, str単価補正値, int構成番号, str一覧定義))
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' 単価表パラメータ作成
    ''' </summary>
    ''' <param name="dicT420">単価表データ 格納先 第一要素 T420_1等 第二要素 列パラメータ(A011=変数_xxx\tA012=y等.)</param>
    ''' <param name="dicCode">コードデータ</param>
    ''' <param name="dicName">名称データ第一要素 変数_xxx 第二要素 yyy</param>
    ''' <param name="dicKoseiKijyun">構成基準単価データ 第一要素 変数_xxx第二要素 数値</param>
    ''' <param name="dicKoseiHosei">構成補正単価データ 第一要素 変数_xxx第二要素 コード</param>
    ''' <param name="dicAtaiKijyun">複数値基準単価データデータ 第一要素 変数_xxx第二要素 数値</param>
    ''' <remarks></remarks>
    Public Sub lstTankahyoHensu_Sub(ByRef dicT420 As Dictionary(Of String, String), ByVal dicCode As Dictionary(Of String, String), ByVal dicName As Dictionary(Of String, String), ByVal dicKoseiKijyun As Dictionary(Of String, Decimal), ByVal dicKoseiHosei As Dictionary(Of String, String), ByRef dicAtaiKijyun As Dictionary(Of String, Decimal))
        ' Builds dicT420 entries keyed "T420_1", "T420_2" and so on, from one counter shared by
        ' all four loops. Example: two nonzero standard prices and one correction give T420_1 to
        ' T420_3, and the next loop starts at 4. Only gdict420 is cleared here, so a dicT420 that
        ' already holds a generated key makes Add throw, and the remaining loops are abandoned
        ' after logging.
        Try
            Dim cnt As Integer
            Dim clsT As New H2Classes.Model.H2_SP_Models
            Dim strParam As String = ""
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            gdict420.Clear()
            For Each kvp In dicKoseiKijyun
                ' Zero prices and empty keys are left out. Trim of a Decimal always yields
                ' non-empty text, so the first test does not filter.
                If Trim(kvp.Value) <> "" And kvp.Value <> 0 And Len(kvp.Key) > 0 Then
                    cnt += 1
                    clsT.t423_Data_New(strParam)
                    strParam = sdSp.PrmSet(strParam, "A011=" & kvp.Key & vbTab & "A012=" & kvp.Value, vbTab)
                    dicT420.Add("T420_" & Trim(cnt), strParam)
                End If
            Next

            For Each kvp In dicKoseiHosei
                ' A correction is kept when its key has at least two characters and its value is
                ' nonzero if numeric or non-blank otherwise.
                If Trim(kvp.Value) <> "" AndAlso Len(kvp.Key) > 1 Then
                    If (IsNumeric(kvp.Value) = True AndAlso CDec(kvp.Value) <> 0) Or (IsNumeric(kvp.Value) = False AndAlso Not String.IsNullOrWhiteSpace(kvp.Value)) Then
                        cnt += 1
                        Dim strValue = kvp.Value
                        clsT.t423_Data_New(strParam)
                        strParam = sdSp.PrmSet(strParam, "A011=" & kvp.Key & vbTab & "A012=" & kvp.Value, vbTab)
                        dicT420.Add("T420_" & Trim(cnt), strParam)
                    End If
                End If
            Next

            '複数基準単価データ
            'dicAtaiKijyunが書き換わってしまう為退避変数に移す
            Dim dicAtaiKijyun_kihi As New Dictionary(Of String, Decimal)
            For Each kvp In dicAtaiKijyun
                dicAtaiKijyun_kihi.Add(kvp.Key, kvp.Value)
            Next

            For Each kvp In dicAtaiKijyun
                If Trim(kvp.Value) <> "" AndAlso kvp.Key.Contains("org") = False Then
                    cnt += 1
                    Dim str基準単価 As String = ""
                    Dim str基準単価PRM As String = ""
                    Dim str基準単価名 As String = ""
                    Dim str基準単価補正元名 As String = ""

                    ' Values are read from the saved copy. A key without a matching "_org1" entry
                    ' throws KeyNotFoundException, which ends this method at the Catch.
                    Dim dec基準単価 = dicAtaiKijyun_kihi(kvp.Key)
                    str基準単価PRM = dec基準単価.ToString()
                    dec基準単価 = dicAtaiKijyun_kihi(kvp.Key & "_org1")
                    str基準単価補正元名 = dec基準単価.ToString()
                    str基準単価名 = kvp.Key
                    ' A010 records whether the learned data marks this price as changed or
                    ' hand-entered, and stays empty otherwise.
                    If gdicGakusyu.ContainsKey(kvp.Key & "_基準") = True Then
                        If gdicGakusyu.Item(kvp.Key & "_基準").Contains("変更基準単価") = True Then
                            str基準単価 = "変更基準単価"
                        ElseIf gdicGakusyu.Item(kvp.Key & "_基準").Contains("手入力基準単価") = True Then
                            str基準単価 = "手入力基準単価"
                        End If
                    End If
                    clsT.t423_Data_New(strParam)
                    strParam = sdSp.PrmSet(strParam, "A010=" & str基準単価 & _
                                                     vbTab & "A011=" & str基準単価名 & "_基準" & _
                                                     vbTab & "A012=" & str基準単価PRM & _
                                                     vbTab & "A013=" & str基準単価補正元名, vbTab)
                    dicT420.Add("T420_" & Trim(cnt), strParam)


                End If
            Next

            ' The counter advances for every gdicGakusyu entry, but only keys containing 変数_ are
            ' added, so numbering can have gaps.
            For Each kvp In gdicGakusyu
                cnt += 1
                If kvp.Key.Contains("変数_") = True Then
                    clsT.t423_Data_New(strParam)
                    strParam = sdSp.PrmSet(strParam, vbTab & "A011=" & kvp.Key & vbTab & "A012=" & kvp.Value, vbTab)
                    dicT420.Add("T420_" & Trim(cnt), strParam)
                End If
            Next
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
        End Try
    End Sub
    ''' <summary>
    ''' 割増, 損耗費引継ぎ
    ''' </summary>
    ''' <param name="strItiranMode">一覧選択モード 「一覧」 「一覧外」</param>
    ''' <param name="dicHosei">補正値　保存先</param>
    ''' <param name="strHacyusya">発注者</param>
    ''' <param name="lstJyoken">条件設定リスト</param>
    ''' <param name="lstTankahyoShiki">単価表データ エレメントリスト</param>
    ''' <param name="lstTankahyoHyodai">単価表データ 表題リスト</param>
    ''' <param name="lstTankahyoMeisai">単価表データ 明細リスト</param>
    ''' <param name="lstTnkahyoHensu">単価表データ 変数リスト</param>
    ''' <param name="lstKisoTanka">標準単価リスト</param>
    ''' <param name="lstJyokenMeisai">条件設定内訳リスト</param>
    ''' <param name="IsEnableItiranSentakuGakysyu">一覧選択データ処理有無</param>
    ''' <param name="strJyoken">条件設定項目配列</param>
    ''' <param name="intMaxRow_Jyoken">条件設定項目行数</param>
    ''' <param name="dicSelectedJoken">処理前選択条件設定項目</param>
    ''' <param name="dicShiki_Hosei_Moji"> 単価表控え エレメント数式データディクショナリ</param>
    ''' <param name="dicAtaiKijyun">複数基準単価　第一要素 変数_xxx　第二要素 yyy</param>
    ''' <param name="dicAtaiTiku">複数変動値 第一要素 変数_xxx　第二要素 yyy</param>
    ''' <param name="dic設定">設定情報</param>
    ''' <param name="dic発注者別_基準単価">第一要素 発注者名_基準単価名 第二要素 基準単価数値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 割増_損耗費引継ぎ(ByVal strItiranMode As String,
                                ByRef dicHosei As Dictionary(Of String, Decimal),
                                ByVal strHacyusya As String,
                                ByVal lstJyoken As List(Of JyokenClass),
                                ByRef lstTankahyoShiki As List(Of Tankahyou_Shiki),
                                ByRef lstTankahyoHyodai As List(Of Tankahyou_Hyodai),
                                ByRef lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                ByRef lstTnkahyoHensu As List(Of Tankahyou_Hensu),
                                ByVal lstKisoTanka As List(Of KisoTanka),
                                ByVal lstJyokenMeisai As List(Of Jyoken_Meisai),
                                ByVal IsEnableItiranSentakuGakysyu As Boolean,
                                ByVal strJyoken() As String,
                                ByVal intMaxRow_Jyoken As Integer,
                                ByRef dicSelectedJoken As Dictionary(Of String, String),
                                ByRef dicShiki_Hosei_Moji As Dictionary(Of String, String),
                                ByRef dicAtaiKijyun As Dictionary(Of String, Decimal),
                                ByRef dicAtaiTiku As Dictionary(Of String, Decimal), ByVal dic設定 As Dictionary(Of String, Object),
                                ByVal dic発注者別_基準単価 As Dictionary(Of String, String)) As Boolean
        ' Runs Saikensan_sub, then carries surcharges and wear costs over with 割増_損耗費引継ぎ_sub, then
        ' runs Saikensan_sub again. It returns True after the second pass and False when the first
        ' pass sets gintautotan to -2 or an error is swallowed.
        Try
            Dim sdSp As New SkClasses.Common.SkStringMath.SkStringData
            Dim strModeTemp = gstrMode
            ' The 最終計算 flag is cleared so the first Saikensan_sub pass is not treated as final. It
            ' is put back before the last pass or on the -2 return. On an exception it stays
            ' "False".
            Dim blnFinalCalculation As Boolean = False
            If dic設定.ContainsKey("最終計算") = True Then
                If dic設定("最終計算") = "True" Then
                    blnFinalCalculation = True
                    dic設定("最終計算") = "False"
                End If
            End If
            Saikensan_sub(strItiranMode, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai,
                                        lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu,
                                        strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicHosei, dicShiki_Hosei_Moji,
                                        dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価)

            ' A gintautotan of -2 after the first pass stops here. The surcharge carry-over and
            ' second pass do not run; the 最終計算 flag and gstrMode are restored first.
            If gintautotan = -2 Then
                If blnFinalCalculation = True Then dic設定("最終計算") = "True"
                gstrMode = strModeTemp
                Return False
            End If
            ' gstrMode is restored between passes so the carry-over step sees the caller's mode
            ' whatever the first pass set. The carry-over receives the shared gdic発注者別_基準単価, while
            ' both passes receive the dic発注者別_基準単価 parameter.
            gstrMode = strModeTemp
            割増_損耗費引継ぎ_sub(dicHosei, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai,
                            lstTnkahyoHensu,
                            lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicShiki_Hosei_Moji, dicAtaiKijyun, dic設定, gdic発注者別_基準単価)
            If blnFinalCalculation = True Then dic設定("最終計算") = "True"
            ' The second pass runs with the 最終計算 flag as the caller set it, so only this pass can
            ' be the final calculation.
            Saikensan_sub(strItiranMode, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai,
                                        lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu,
                                        strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicHosei, dicShiki_Hosei_Moji,
                                        dicAtaiKijyun, dicAtaiTiku, dic設定, dic発注者別_基準単価)
            gstrMode = strModeTemp
            Return True
        Catch ex As Exception
            ' This test reads gstrMode as the failing call left it, because it is not restored on
            ' this path. In recalculation mode with the estimate-price NG flag set, the exception
            ' goes to the caller without logging or a message box.
            If gstrMode = "再計算" AndAlso gblnSaiKeisanMitumoriTankaNG Then Throw
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'Ver2.0.0.9
            myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1)
            MessageBox.Show("割増_損耗費引継ぎに失敗しました")
            Return False
        End Try

    End Function

End Class
