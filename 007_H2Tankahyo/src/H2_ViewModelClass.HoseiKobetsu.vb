' Works out, from a price-table row's base-price code and its kind, which correction (補正) label
' applies to that row, and fills in related setting values. Each _hantei function checks a code
' string and returns a label or a blank. Most first pass the code through コード_先頭3バイト削除.
' Hosei損率_hantei also writes a 損率 table into H2_SP_Yobidashi.gdic設定 as a side effect.
' ComboBoxSelectionChanged_Hosei and Meisai_Hosei_Check respond to a condition title: the first
' hands the lists on to 割増_損耗費引継ぎ_sub, and the second collects per-row values from each row's M900
' parameters into a ByRef string. Failures are logged to the event and file logs and become a
' blank or False result.
Imports H2.Tools
Imports H2Classes.Model

Imports GrapeCity.Documents.Excel
Imports System.ComponentModel.Design
Imports System.Windows
Imports GrapeCity.Windows.SpreadGrid
Imports SkClasses.Common

Partial Public Class H2_ViewModelClass

    ''' <summary>
    ''' Returns "賃料長期補正" only when the code, after コード_先頭3バイト削除, begins with "D0MZ", and a blank
    ''' otherwise.
    ''' </summary>
    Public Function Hosei賃料長期_hantei(ByVal strSPKijyun_Code As String) As String

        Try
            ' Codes shorter than 3 characters give a blank before any stripping. A Nothing code
            ' throws here, and the Catch turns that into a blank too.
            If strSPKijyun_Code.Length < 3 Then Return ""

            Dim str基準日コード = コード_先頭3バイト削除(strSPKijyun_Code)
            If str基準日コード.StartsWith("D0MZ") Then
                Return "賃料長期補正"
            End If
            Return ""

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Finds the loss-rate (損率) category whose code appears in the row's base-price code and
    ''' returns that category followed by "損率補正". As a side effect it stores a
    ''' "3ヶ月未満=…;6ヶ月未満=…;12ヶ月未満=…" rate string under "損率" in H2_SP_Yobidashi.gdic設定. The first
    ''' matching line wins.
    ''' </summary>
    Public Function Hosei損率_hantei(ByVal strSPKijyun_Code As String, ByVal dic設定 As Dictionary(Of String, Object)) As String
        Try

            Dim sk = New SkClasses.Common.SkStringMath.SkStringData
            If strSPKijyun_Code.Length < 3 Then Return ""

            Dim strHosei_表記 = ""
            ' The attribute names come only from the first "|" entry of 損率補正対象基礎単価コード, and the
            ' same names are then used for every entry in the loop below.
            Dim strHosei_コード = sk.ParameterCenter属性名配列(Split(dic設定("損率補正対象基礎単価コード"), "|")(0))

            For Each str損率補正対象基礎単価コード In Split(dic設定("損率補正対象基礎単価コード"), "|")

                If String.IsNullOrWhiteSpace(str損率補正対象基礎単価コード) Then Continue For

                ' Each entry is looked up for the current 歩掛年月. Entries with no code for that
                ' period are skipped, so the list holds only entries that are valid for that
                ' period.
                Dim str損率コード = sk.ParameterCenter値取出(dic設定("歩掛年月"), str損率補正対象基礎単価コード, strHosei_コード, "コード")
                If String.IsNullOrWhiteSpace(str損率コード) Then Continue For
                Dim Hosei_分類 = sk.ParameterCenter値取出(dic設定("歩掛年月"), str損率補正対象基礎単価コード, strHosei_コード, "分類")

                If Not String.IsNullOrWhiteSpace(strHosei_表記) Then
                    strHosei_表記 += vbCrLf
                End If
                ' Builds one line per entry in the form "code[,]分類", with lines separated by CrLf.
                ' The matching loop below splits the text back apart on both of these separators.
                strHosei_表記 += str損率コード & "[,]" & Hosei_分類

            Next

            '物価版の場合、設定がないことが多いため追加
            '追加_2023/02/20_物価版は上記で不具合がある
            If String.IsNullOrWhiteSpace(strHosei_表記) Then
                ' When no entry produced a line, two fixed ポリ・塩ビ管 codes are used, so a blank
                ' result then means the row code contains neither of them.
                strHosei_表記 += "D019190310[,]ポリ・塩ビ管"
                strHosei_表記 += vbCrLf & "D0191703[,]ポリ・塩ビ管"
            End If

            Dim str損率補正対象名 = Split(strHosei_表記, vbCrLf)

            Dim hvm As New H2_ViewModelClass
            Dim dic = New Dictionary

            '歩掛年月に該当する表名称を作成し、該当する名称がある場合、その損率を決定する

            'refの結果はiDictionaryに設定される

            Dim strRetSPKijyunCode = hvm.コード_先頭3バイト削除(strSPKijyun_Code.Trim)

            For Each str As String In str損率補正対象名

                ' This is a case-insensitive substring test against the stripped row code. For
                ' example, a stripped code "D019190310…" contains "D019190310" and matches the
                ' ポリ・塩ビ管 line.
                If LCase(strRetSPKijyunCode).Contains(LCase(Split(str, "[,]")(0).Trim)) Then
                    Dim strHoseiValue = Split(str, "[,]")(1)
                    If strHoseiValue.StartsWith("率指定") Then
                        strHoseiValue = sk.skReplace(strHoseiValue, "@", "=").Trim
                        strHoseiValue = sk.skReplace(strHoseiValue, ":", ";").Trim

                    Else
                        ' Other category names are widened to full-width characters, and then the
                        ' long-vowel mark "ー" is replaced with "－". That is why the Case labels
                        ' below are spelled with "－", as in "コルゲ－トパイプ".
                        strHoseiValue = StrConv(strHoseiValue, vbWide)
                    End If
                    strHoseiValue = sk.skReplace(strHoseiValue, "ー", "－")

                    Select Case strHoseiValue
                        Case Is = "月指定不明" '積上
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=;6ヶ月未満=;12ヶ月未満=")
                        Case Is = "ポリ・塩ビ管"
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=0.2;6ヶ月未満=0.3;12ヶ月未満=0.45")
                        Case Is = "コルゲ－トパイプ"
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=0.1;6ヶ月未満=0.2;12ヶ月未満=")
                        Case Is = "ヒュ－ム管"
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=0.3;6ヶ月未満=0.5;12ヶ月未満=0.6")
                        Case Is = "ケ－ブル用クレ－ン木材"
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=0.25;6ヶ月未満=0.35;12ヶ月未満=0.5")
                        Case Is = "鋼材"
                            dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", "3ヶ月未満=0.1;6ヶ月未満=0.2;12ヶ月未満=0.3")

                        ' For 率指定 the prefix is removed and the rest is stored as the rate string.
                        ' A category that matches no Case sets no rate, but it still returns its
                        ' label below.
                        Case Else
                            If strHoseiValue.StartsWith("率指定") Then
                                strHoseiValue = sk.skReplace(strHoseiValue, "率指定", "").Trim
                                dic.ValueSet(H2_SP_Yobidashi.gdic設定, "損率", strHoseiValue.Trim)

                            End If

                    End Select
                    ' The label uses the category text from before any conversion, so the caller
                    ' sees it exactly as it was configured.
                    Return Split(str, "[,]")(1) & "損率補正"
                End If

            Next
            Return ""

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Returns "施工量補正" when the row's price-table code matches a target table for the configured
    ''' region ("大都市" or "その他地域"), and a blank otherwise. It then clears that result for certain
    ''' Z-kind rows.
    ''' </summary>
    Public Function Hosei施工量補正_hantei(ByVal str単価表コード As String, ByVal strSPKijyun_Code As String, ByVal strSPKubun As String, ByVal dic設定 As Dictionary(Of String, Object)) As String

        Try
            Dim str施工量指定 As String = dic設定("施工量補正自動設定機能使用フラグ")


            If str単価表コード.Length < 3 Then Return ""

            Dim str施工量補正対象指定数量 = ""
            ' Each line has six "[,]" fields: a C code, a CB code, the B3K table code, "大都市",
            ' "その他地域" or empty, and a name. Only field 2 is compared, and fields 3 and 4 decide
            ' which region the line belongs to.
            Dim str施工量補正対象指定数量_aaa = "C2210090[,]CB222710[,]B3K00002-222710-00[,]大都市[,]その他地域[,]プレキャストＬ形側溝（製品長０．６ｍ／個）" & vbCrLf &
                    "C2210030[,]CB222770[,]B3K00002-222770-00[,]大都市[,]その他地域[,]暗渠排水管" & vbCrLf &
                    "C2210050[,]CB222790[,]B3K00002-222790-00[,]大都市[,]その他地域[,]管（函）渠型側溝（製品長２ｍ／個）" & vbCrLf &
                    "C2210060[,]CB222800[,]B3K00002-222800-00[,]大都市[,]その他地域[,]プレキャスト集水桝" & vbCrLf &
                    "C2210130[,]CB222830[,]B3K00002-222830-00[,]大都市[,]その他地域[,]コルゲートフリューム" & vbCrLf &
                    "C2210100[,]CB222840[,]B3K00002-222840-00[,]大都市[,]その他地域[,]プレキャストマンホール" & vbCrLf &
                    "C2210120[,]CB222890[,]B3K00002-222890-00[,]大都市[,]その他地域[,]コルゲートパイプ" & vbCrLf &
                    "C2210150[,]CB222950[,]B3K00002-222950-00[,]大都市[,]その他地域[,]現場打ち集水桝・街渠桝（本体）" & vbCrLf &
                   "C4101020[,]CB410030[,]B3K00010-410030-00[,]大都市[,]その他地域[,]下層路盤(車道・路肩部)" & vbCrLf &
                   "C4101030[,]CB410031[,]B3K00010-410031-00[,]大都市[,]その他地域[,]下層路盤(歩道部)" & vbCrLf &
                   "C4101040[,]CB410040[,]B3K00010-410040-00[,]大都市[,]その他地域[,]上層路盤(車道・路肩部)" & vbCrLf &
                   "C4101050[,]CB410041[,]B3K00010-410041-00[,]大都市[,]その他地域[,]上層路盤(歩道部)" & vbCrLf &
                   "C4102010[,]CB410240[,]B3K00010-410240-00[,]大都市[,]その他地域[,]基層(車道・路肩部)" & vbCrLf &
                   "C4102040[,]CB410241[,]B3K00010-410241-00[,]大都市[,]その他地域[,]基層(歩道部)" & vbCrLf &
                   "C4102020[,]CB410250[,]B3K00010-410250-00[,]大都市[,]その他地域[,]中間層(車道・路肩部)" & vbCrLf &
                   "C4102050[,]CB410251[,]B3K00010-410251-00[,]大都市[,]その他地域[,]中間層(歩道部)" & vbCrLf &
                   "C4102030[,]CB410260[,]B3K00010-410260-00[,]大都市[,]その他地域[,]表層(車道・路肩部)" & vbCrLf &
                   "C4102060[,]CB410261[,]B3K00010-410261-00[,]大都市[,]その他地域[,]表層(歩道部)" & vbCrLf &
                   "C4103010[,]CB410510[,]B3K00010-410510-00[,]大都市[,]その他地域[,]排水性舗装・表層(車道・路肩部)" & vbCrLf &
                   "C4103030[,]CB410660[,]B3K00010-410660-00[,]大都市[,]その他地域[,]透水性アスファルト舗装" & vbCrLf &
                   "C4205030[,]CB422510[,]B3K00011-422510-00[,]大都市[,]その他地域[,]歩車道境界ブロック" & vbCrLf &
                   "C4205010[,]CB422540[,]B3K00011-422540-00[,]大都市[,]その他地域[,]歩車道境界ﾌﾞﾛｯｸ撤去" & vbCrLf &
                   "C4301010[,]CB430010[,]B3K00012-430010-00[,]大都市[,][,]路面切削" & vbCrLf &
                   "C4302010[,]CB430310[,]B3K00012-430310-00[,]大都市[,][,]舗装版破砕" & vbCrLf &
                   "C4303010[,]CB430510[,]B3K00012-430510-00[,]大都市[,][,]舗装版切断" & vbCrLf &
                   "C4402010[,]CB440500[,]B3K00013-440500-00[,]大都市[,][,]舗装版破砕積込" & vbCrLf &
                   "C4301020[,]CB430020[,]B3K00012-430020-00[,]大都市[,][,]殻運搬(路面切削)" & vbCrLf &
                   "C4107020[,]CB410080[,]B3K00010-410080-00[,]大都市[,][,]下層路盤（車道・路肩部）（ＩＣＴ）" & vbCrLf &
                   "C4107030[,]CB410090[,]B3K00010-410090-00[,]大都市[,][,]上層路盤（車道・路肩部）（ＩＣＴ）"


            '********** 共通関数に組み込み（呼び出し時、dic設定に値を設定すること50％_2023/02/13）
            Dim sk = New SkClasses.Common.SkStringMath.SkStringData

            Dim str施工量補正表名 = Split(str施工量補正対象指定数量_aaa, vbCrLf)

            Dim str施工量指定_key = ""

            ' When the region flag is neither of the two names, the key stays blank.
            If str施工量指定 = "大都市" Then str施工量指定_key = dic設定("施工量補正指定単価表大都市")
            If str施工量指定 = "その他地域" Then str施工量指定_key = dic設定("施工量補正指定単価表その他地域")

            '日付違いの表_対応

            str施工量指定_key = sk.KeywordHenkanToKey(str施工量指定_key)

            Dim strHosei_施工_コード = sk.ParameterCenter属性名配列(str施工量指定_key)

            Dim strHosei_施工_表記 = ""

            ' Codes found for the current 歩掛年月 are gathered into a comma-joined list. This happens
            ' only when the key text contains "B".
            For Each str損率補正対象基礎単価コード In Split(str施工量指定_key, "|")

                Dim str施工量指定対象コード = sk.ParameterCenter値取出(dic設定("歩掛年月"), str損率補正対象基礎単価コード, strHosei_施工_コード, "コード")
                If Not String.IsNullOrWhiteSpace(str施工量指定対象コード) Then

                    If str施工量指定_key.Contains("B") Then
                        If Not String.IsNullOrWhiteSpace(strHosei_施工_表記) Then
                            strHosei_施工_表記 += ","
                        End If
                        strHosei_施工_表記 += str施工量指定対象コード.Trim
                    End If

                End If

            Next

            ' When configuration produced codes, only those codes are checked. The built-in table
            ' is used only when configuration produced nothing.
            If Not String.IsNullOrWhiteSpace(strHosei_施工_表記) Then

                Dim str施工量指定対象コード_ As String() = Split(strHosei_施工_表記, ",")

                For Each str施工量指定対象コード In str施工量指定対象コード_

                    Select Case Hosei施工量補正_hantei_sub(str施工量指定対象コード, str単価表コード)
                        Case Is = "施工量補正"
                            str施工量補正対象指定数量 = "施工量補正"
                            Exit For
                    End Select

                Next

            Else
                For Each str損率補正対象基礎単価コード In str施工量補正表名

                    Dim str施工量指定対象コード As String = Split(str損率補正対象基礎単価コード, "[,]")(2)
                    ' Every built-in line splits into exactly six fields, so this check passes for
                    ' all of them as they stand.
                    If Split(str損率補正対象基礎単価コード, "[,]").Count <= 6 Then

                        ' For the "その他地域" region, lines whose field 4 is empty, such as 路面切削 and
                        ' 舗装版破砕, can never match. For "大都市", every line qualifies.
                        If (Not String.IsNullOrWhiteSpace(str施工量指定)) AndAlso (Split(str損率補正対象基礎単価コード, "[,]")(3) = str施工量指定 Or Split(str損率補正対象基礎単価コード, "[,]")(4) = str施工量指定) Then

                            Select Case Hosei施工量補正_hantei_sub(str施工量指定対象コード, str単価表コード)
                                Case Is = "施工量補正"
                                    str施工量補正対象指定数量 = "施工量補正"
                                    Exit For
                            End Select

                        End If
                    End If
                Next
            End If

            ' A row whose kind starts with "Z" and whose code is longer than 3 characters keeps
            ' the result only for the two listed D0093301/D0093303 codes. A kind of length 1, such
            ' as "Z" alone, is not checked here.
            If strSPKubun.Length > 1 Then
                If strSPKubun.Substring(0, 1) = "Z" And strSPKijyun_Code.Length > 3 Then
                    If コード_先頭3バイト削除(strSPKijyun_Code) <> "D009330100001000000000" And コード_先頭3バイト削除(strSPKijyun_Code) <> "D009330300001000000000" Then
                        str施工量補正対象指定数量 = ""
                    End If
                End If
            End If

            Return str施工量補正対象指定数量

        Catch ex As Exception

            ' This failure is shown to the user as well as logged, unlike the other hantei
            ' functions, which only log.
            MessageBox.Show("Hosei施工量補正_hantei に失敗しました")
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""

        End Try

    End Function

    ''' <summary>
    ''' Both codes are trimmed and compared case-insensitively from the fifth character onward, and
    ''' both must be longer than 4 characters. For example, "B3K00002-222710-00" and
    ''' "b3k00002-222710-00" both reduce to "0002-222710-00" and match.
    ''' </summary>
    Private Function Hosei施工量補正_hantei_sub(ByVal strCode As String, ByVal str単価表コード As String) As String

        '現場では同じ指定を行うため、最初に判定された値を使用する

        If strCode.Trim.Length > 4 And str単価表コード.Trim.Length > 4 Then

            If LCase(strCode.Trim.Substring(4)) = LCase(str単価表コード.Trim.Substring(4)) Then

                Return "施工量補正"

            Else
                Return ""

            End If

        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns "締固め密度補正" only for a Z-kind row whose stripped code equals "B0K00000-CB000000-02",
    ''' and a two-space string for other Z-kind rows.
    ''' </summary>
    Public Function Hosei締固め密度補正_判定_hantei(ByVal str条件名称 As String, ByVal strSPKijyun_Code As String, ByVal strSPKubun As String, ByVal strHoseiフラグ As String) As String

        Try

            If strHoseiフラグ.Contains("締固め密度補正") Then
            End If
            ' An empty kind string makes Substring throw, and the Catch then returns a blank. A
            ' non-Z kind returns early through a Boolean-to-String conversion.
            If strSPKubun.Substring(0, 1) <> "Z" Then Return False

            Dim str条件名称_ As String = "  "
            If strSPKijyun_Code.Length > 3 Then
                If コード_先頭3バイト削除(strSPKijyun_Code) = "B0K00000-CB000000-02" Then str条件名称_ = "締固め密度補正"
            End If
            Return str条件名称_

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' This uses the same code test as 締固め密度補正, so a row that gets one of these two labels also
    ''' gets the other.
    ''' </summary>
    Public Function Hosei厚み補正_判定_hantei(ByVal str条件名称 As String, ByVal strSPKijyun_Code As String, ByVal strSPKubun As String, ByVal strHoseiフラグ As String) As String
        Try

            If strHoseiフラグ.Contains("厚み補正") Then
            End If
            If strSPKubun.Substring(0, 1) <> "Z" Then Return False

            Dim str条件名称_ As String = "  "
            If strSPKijyun_Code.Length > 3 Then
                If コード_先頭3バイト削除(strSPKijyun_Code) = "B0K00000-CB000000-02" Then str条件名称_ = "厚み補正"
            End If
            Return str条件名称_
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Here the first 11 characters of the raw, unstripped code are compared with "D0 D0110302",
    ''' and the code must be longer than 11 characters.
    ''' </summary>
    Public Function Hosei散布量補正_判定_hantei(ByVal str名称 As String, ByVal strSPKijyun_Code As String, ByVal strSPKubun As String, ByVal strHoseiフラグ As String) As String
        Try

            If strHoseiフラグ.Contains("散布量補正") Then
            End If
            If strSPKubun.Substring(0, 1) <> "Z" Then Return False

            Dim str条件名称_ As String = "  "
            If strSPKijyun_Code.Length > 11 Then
                If strSPKijyun_Code.Substring(0, 11) = "D0 D0110302" Then str条件名称_ = "散布量補正"
            End If
            Return str条件名称_
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' This uses the same test as 散布量補正, so both labels apply to exactly the same rows.
    ''' </summary>
    Public Function Hosei乳剤補正_判定_hantei(ByVal str名称 As String, ByVal strSPKijyun_Code As String, ByVal strSPKubun As String, ByVal strHoseiフラグ As String) As String
        Try

            If strHoseiフラグ.Contains("乳剤補正") Then
            End If
            If strSPKubun.Substring(0, 1) <> "Z" Then Return False

            Dim str条件名称_ As String = "  "
            If strSPKijyun_Code.Length > 11 Then
                If strSPKijyun_Code.Substring(0, 11) = "D0 D0110302" Then str条件名称_ = "乳剤補正"
            End If
            Return str条件名称_
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' When the selected condition row's title is a known correction kind, all the lists and
    ''' dictionaries are passed on to 割増_損耗費引継ぎ_sub on a new H2_ViewModelClass instance. The lists
    ''' are the same objects, so that call can change them in place.
    ''' </summary>
    Public Function ComboBoxSelectionChanged_Hosei(ByVal intGyo As Integer,
                                                   ByRef strcombobox_SeletedItem_Disp As String,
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
                                          ByVal dic設定 As Dictionary(Of String, Object),
                                          ByVal dicShiki_Hosei_Moji As Dictionary(Of String, String),
                                          ByVal dicAtaiKijyun As Dictionary(Of String, Decimal)) As Boolean

        Try

            Dim hvm As New H2_ViewModelClass
            Dim sk = New SkClasses.Common.SkStringMath.SkStringData

            Dim blnItiran = False

            ' An intGyo outside lstJyokenMeisai throws, and the result is then False.
            If Not String.IsNullOrWhiteSpace(lstJyokenMeisai(intGyo).タイトル) Then
                'UC損率の判定
                If H2_SP_Yobidashi.gstr補正区分文字列.Contains(lstJyokenMeisai(intGyo).タイトル) Or
                    lstJyokenMeisai(intGyo).タイトル.Contains("賃料補正") Or lstJyokenMeisai(intGyo).タイトル.Contains("賃料長期補正") Or lstJyokenMeisai(intGyo).タイトル.Contains("損率補正") Or lstJyokenMeisai(intGyo).タイトル.Contains("施工量補正") Or lstJyokenMeisai(intGyo).タイトル.Contains("鉄筋工補正") Then


                    Dim str設定値 = lstJyokenMeisai(intGyo).タイトル
                    str設定値 = sk.skReplace(str設定値, "ｱｽﾌｧﾙﾄ", "")
                    If Not StrConv(str設定値, vbWide).Contains(StrConv("生コンクリート", vbWide)) Then
                        str設定値 = sk.skReplace(str設定値, "生ｺﾝ", "")
                    End If

                    str設定値 = sk.skReplace(str設定値, "砕石", "")

                    Dim ltbl = New List(Of Tankahyou_Meisai)
                    ltbl = lstTankahyoMeisai.ToList
                    hvm.割増_損耗費引継ぎ_sub(dicHosei, strHacyusya, lstJyoken, lstTankahyoShiki, lstTankahyoHyodai, lstTankahyoMeisai, lstTnkahyoHensu, lstKisoTanka, lstJyokenMeisai, IsEnableItiranSentakuGakysyu, strJyoken, intMaxRow_Jyoken, dicSelectedJoken, dicShiki_Hosei_Moji, dicAtaiKijyun, dic設定, H2_SP_Yobidashi.gdic発注者別_基準単価)

                    ComboBoxSelectionChanged_Hosei = True
                End If
            End If

            ' This is True whenever no exception occurs, whether or not the title qualified, so
            ' True does not mean that any work was done.
            Return True

        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            ComboBoxSelectionChanged_Hosei = False
        End Try

    End Function
    ''' <summary>
    ''' Builds str設定値 from the price-table rows whose correction name, from Hosei_Hantei_Sub,
    ''' contains the given title. Titles that are not a known correction kind trigger a message to
    ''' the user.
    ''' </summary>
    Public Function Meisai_Hosei_Check(ByVal lstTankahyoMeisai As List(Of Tankahyou_Meisai),
                                         ByVal strTitle As String,
                                         ByRef str設定値 As String,
                                         ByVal dic設定 As Dictionary(Of String, Object),
                                       ByVal lstJyokenMeisai As List(Of Jyoken_Meisai)) As Boolean
        Try

            Dim hvm As New H2_ViewModelClass
            Dim sk = New SkClasses.Common.SkStringMath.SkStringData

            Dim idx条件名称 = 0
            Dim ltbl = New List(Of Tankahyou_Meisai)
            ltbl = lstTankahyoMeisai.ToList

            ' The outer test does not list 鉄筋工補正, so that title reaches the branch below only when
            ' gstr補正区分文字列 contains it.
            If Not String.IsNullOrWhiteSpace(strTitle) Then
                'UC損率の判定
                If H2_SP_Yobidashi.gstr補正区分文字列.Contains(strTitle) Or
                    strTitle.Contains("賃料補正") Or strTitle.Contains("賃料長期補正") Or strTitle.Contains("損率補正") Or strTitle.Contains("１日未満補正") Then

                    If strTitle.Contains("損率補正") Or strTitle.Contains("鉄筋工補正") Or strTitle.Contains("賃料補正") Or strTitle.Contains("賃料長期補正") Then

                        For Each tbl In ltbl
                            Dim strHosei名称 = ""
                            Dim str適用範囲 = ""
                            Dim strSPKijyun_Code = sk.PrmGet(tbl.M900, "SPKijyun_Code")
                            Dim strSPKubun = sk.PrmGet(tbl.M900, "SPKubun")

                            strHosei名称 = Hosei_Hantei_Sub(strTitle, strHosei名称, str適用範囲,
                                                                     strSPKubun,
                                                                     strSPKijyun_Code,
                                                             dic設定, "", "")

                            ' For each "[,]" part of the title, a "part=value" line is appended,
                            ' and the value is read from M900 under the whole title. For example,
                            ' two matching rows with title "損率補正" give two "損率補正=…" lines
                            ' separated by CrLf.
                            For Each str条件名 In Split(strTitle, "[,]")
                                If strHosei名称.Contains(strTitle) Then
                                    If str設定値 <> "" Then
                                        str設定値 += vbCrLf
                                    End If
                                    str設定値 = str設定値 & str条件名 & "=" & sk.PrmGet(tbl.M900, strTitle)
                                End If
                            Next
                            idx条件名称 += 1
                        Next
                    Else

                        Dim strTitle_ = strTitle
                        strTitle_ = sk.skReplace(strTitle_, "ｱｽﾌｧﾙﾄ", "")
                        strTitle_ = sk.skReplace(strTitle_, "生ｺﾝ", "")
                        strTitle_ = sk.skReplace(strTitle_, "砕石", "")
                        For Each tbl In ltbl
                            Dim strHosei名称 = ""
                            Dim strSPKijyun_Code = sk.PrmGet(tbl.M900, "SPKijyun_Code")
                            Dim strSPKubun = sk.PrmGet(tbl.M900, "SPKubun")

                            strHosei名称 = Hosei_Hantei_Sub("割増　タイヤ損耗費", strHosei名称, "", strSPKubun, strSPKijyun_Code,
                                                             dic設定, "", "")

                            If strHosei名称.Contains(strTitle_) Then
                                ' ltbl is a copy of lstTankahyoMeisai in the same order, so
                                ' idx条件名称 points to the same row in the original list. Only the
                                ' first matching row's value is used.
                                str設定値 = sk.PrmGet(lstTankahyoMeisai(idx条件名称).M900, strTitle_)
                                Exit For
                            End If
                            idx条件名称 += 1
                        Next
                    End If
                Else
                    If Not String.IsNullOrWhiteSpace(strTitle) Then
                        MessageBox.Show("補正等の区分が不正です➡" & strTitle)
                    End If
                End If
            End If
            ' This returns True even when the title was rejected. False comes only from a logged
            ' exception.
            Return True
        Catch ex As Exception
            myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning)
            myFilelog.Append(ex.Message, EventLogEntryType.Warning)
            Meisai_Hosei_Check = False
        End Try
    End Function

End Class
