' Rewrites a PDF condition string in place for specific unit-price table codes. Both public
' functions take the text ByRef and return True, or log the exception as a warning to the event
' log and the file log and return False. Their branches depend on the global gstr単価表コード, and the
' second also on gintSyanaiMode and on the detail dictionaries passed in dic設定. The first function
' keeps the "[改行]"-separated line layout. The second builds a header from strM900, narrows and
' trims the text, applies fixed spacing rewrites, and emits de-duplicated tokens joined with
' "[改行]". Both share the skData helper and the loggers taken from application properties.
Imports SkClasses.Common

Partial Public Class H2_SP_JyokenJIdo

    ''' <summary>
    ''' Each logger and setting is read once per instance from Application.Current.Properties;
    ''' TryCast leaves the field Nothing when the entry is missing or has another type.
    ''' </summary>
    Private myEventlog As SkClasses.Common.SkLog.SKEventLog = TryCast(Windows.Application.Current.Properties("eventlog"), SkClasses.Common.SkLog.SKEventLog)
        Private myFilelog As SkClasses.Common.SkLog.SKFileLog = TryCast(Windows.Application.Current.Properties("filelog"), SkClasses.Common.SkLog.SKFileLog)
        Private Global_Protect As SkProtection.SkProtection.SkProtection_GI = TryCast(Windows.Application.Current.Properties("protect"), SkProtection.SkProtection.SkProtection_GI)
        Private Global_CultureInfo As System.Globalization.CultureInfo = TryCast(Windows.Application.Current.Properties("ci"), System.Globalization.CultureInfo)

        ''' <summary>
        ''' The single helper instance used by both functions for replacements, parameter lookup and
        ''' keyword conversion.
        ''' </summary>
        Dim skData As New SkClasses.Common.SkStringMath.SkStringData

        ''' <summary>
        ''' PDF条件表示設定_神奈川県 PDF条件編集
        ''' </summary>
        ''' <param name="strPDF条件"></param>
        ''' <param name="dic設定"></param>
        ''' <returns></returns>
        Public Function PDF条件表示設定_神奈川県(ByRef strPDF条件 As String, strM900 As String, dic設定 As Dictionary(Of String, Object)) As Boolean
            Try

                Dim dc As New Dictionary

                ' Only these two codes trigger the per-line rewrite. For them, each
                ' "[改行]"-separated line has its full-width spaces made half-width and its space
                ' runs collapsed before it is inspected.
                If gstr単価表コード = "B3K00010-410260-00" _
                    OrElse gstr単価表コード = "B3K00002-222850-00" Then

                    Dim aaa As String = ""
                    For Each str1 As String In Split(strPDF条件, "[改行]")
                        Dim bbb As String = str1
                        bbb = skData.skReplace(bbb, "　", " ")
                        ' Looped because one replace pass only halves a run, e.g. four spaces
                        ' become two, so it repeats until no double space remains.
                        Do While bbb.Contains("  ")
                            bbb = skData.skReplace(bbb, "  ", " ")
                        Loop
                        ' The line is widened before matching, so narrow and wide spellings of
                        ' either phrase both match. Example: "１層当平均仕上厚 a b 10 mm" has 5 tokens,
                        ' the last ("mm") is not numeric and the second-to-last ("10") is, so the
                        ' line becomes "10".
                        If StrConv(bbb, vbWide).Contains("１層当平均仕上厚") OrElse StrConv(bbb, vbWide).Contains("１個当りの管長さ") Then 'B3K00010-410260-00 002-222850-00
                            Dim cnt1 As Integer = Split(bbb, " ").Count
                            ' Continue For drops the line from the output entirely when it has
                            ' three or fewer tokens, ends in a number, or has a non-numeric
                            ' second-to-last token.
                            If cnt1 <= 3 OrElse IsNumeric(Split(bbb, " ")(cnt1 - 1)) OrElse Not IsNumeric(Split(bbb, " ")(cnt1 - 2)) Then
                                Continue For
                            End If
                            'st.2021.10.22
                            bbb = Split(bbb, " ")(cnt1 - 2).Trim
                            'ed.
                        End If
                        ' The separator is added only after aaa holds non-blank text, so leading
                        ' blank lines vanish instead of producing a leading "[改行]".
                        If Not String.IsNullOrWhiteSpace(aaa) Then
                            aaa = aaa & "[改行]"
                        End If
                        aaa = aaa & bbb
                    Next
                    strPDF条件 = aaa
                End If

                ' Only lines containing both markers are changed. The W/C marker becomes a single
                ' space and no collapse follows, so double spaces can remain.
                If gstr単価表コード = "B3K00004-CD240010-00" Then 'B3K00004-CD240010-00
                    Dim aaa As String = ""
                    For Each str1 As String In Split(strPDF条件, "[改行]")
                        Dim bbb As String = str1
                        If bbb.Contains("B18-8") AndAlso bbb.Contains("W/C指定無し") Then
                            bbb = skData.skReplace(bbb, "B18-8", "高炉18-8-25 ")
                            bbb = skData.skReplace(bbb, "W/C指定無し", " ")
                        End If
                        If Not String.IsNullOrWhiteSpace(aaa) Then
                            aaa = aaa & "[改行]"
                        End If
                        aaa = aaa & bbb
                    Next
                    strPDF条件 = aaa
                End If

                ' Also returned when no code matches, leaving the text unchanged.
                Return True

            Catch ex As Exception
                ' Only the message is logged, with event id 1. The ByRef text keeps whatever was
                ' last assigned before the failure.
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'ｲﾍﾞﾝﾄﾛｸﾞ出力
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1) 'ﾛｸﾞ出力
                Return False
            End Try
        End Function

        ''' <summary>
        '''  PDF条件表示設定_尾道_庄原 PDF条件編集
        ''' </summary>
        ''' <param name="strPDF条件"></param>
        ''' <param name="dic設定"></param>
        ''' <returns></returns>
        Public Function PDF条件表示設定_尾道_庄原(ByRef strPDF条件 As String, strM900 As String, dic設定 As Dictionary(Of String, Object)) As Boolean
            Try

                ' Used only as the receiver of ValueGet to read "名称" and "規格" from each detail
                ' entry, with "" as the fallback.
                Dim dc As New Dictionary

                ' The pdf名称 and pdf規格 values from strM900 are prefixed to the condition. The first
                ' token of this header is later cut away when the first line is trimmed.
                strPDF条件 = skData.PrmGet(strM900, "pdf名称") & " " & skData.PrmGet(strM900, "pdf規格") _
                    & " " & strPDF条件

                ' Narrowing first means every later match uses half-width katakana and ASCII
                ' forms, such as "ﾌﾟﾗｲﾑｺ-ﾄ" and "･".
                strPDF条件 = StrConv(strPDF条件, vbNarrow)

                ' LastIndexOf only tests for presence, but the cut uses IndexOf, so everything
                ' from the first occurrence onward is removed. The parenthesised form is checked
                ' first so its "(" goes with it.
                If strPDF条件.LastIndexOf("(共通-") > -1 Then
                    strPDF条件 = strPDF条件.Substring(0, strPDF条件.IndexOf("(共通-")).Trim
                End If
                If strPDF条件.LastIndexOf("共通-") > -1 Then
                    strPDF条件 = strPDF条件.Substring(0, strPDF条件.IndexOf("共通-")).Trim
                End If
                If strPDF条件.LastIndexOf("(河川･道路-") > -1 Then
                    strPDF条件 = strPDF条件.Substring(0, strPDF条件.IndexOf("(河川･道路-")).Trim
                End If
                If strPDF条件.LastIndexOf("河川･道路-") > -1 Then
                    strPDF条件 = strPDF条件.Substring(0, strPDF条件.IndexOf("河川･道路-")).Trim
                End If
                ' Removes a dangling " )" left at the end, e.g. "A B )" becomes "A B". The length
                ' guard keeps Substring in range.
                If strPDF条件.Trim.Length > 2 AndAlso
                    strPDF条件.Trim.Substring(strPDF条件.Trim.Length - 2, 2) = " )" Then
                    strPDF条件 = strPDF条件.TrimEnd.Substring(0, strPDF条件.TrimEnd.Length - 2)
                End If

                ' Runs before the comma-to-space replacement, so the helper still sees the
                ' original commas.
                strPDF条件 = skData.数値の中のカンマを取る(strPDF条件)

                strPDF条件 = skData.skReplace(strPDF条件, ",", " ")

                strPDF条件 = skData.skReplace(strPDF条件, "ｰ", "-")

                ' Defaults to an empty dictionary when the key is absent, so every loop over the
                ' details then does nothing.
                Dim DicPdf明細 As New Dictionary(Of String, Object)
                If dic設定.ContainsKey("DicPdf明細一覧") Then
                    DicPdf明細 = dic設定("DicPdf明細一覧")
                End If

                ' Blank text skips all shaping and is returned as it stands.
                If Not String.IsNullOrWhiteSpace(strPDF条件) Then

                    ' Select Case True runs the first Case whose condition is True. Only mode 1
                    ' applies these code-specific additions.
                    If gintSyanaiMode = 1 Then '出向先
                        Select Case True

                            Case gstr単価表コード.Contains("0004-240010-00") 'B3K00004-240010-00
                                ' The default wording depends on whether the text mentions 小型構造物.
                                ' Any detail named with クレーン (in that case) or ポンプ (otherwise)
                                ' replaces it, and since every match writes the same text, one
                                ' match is enough.
                                Dim Naiyou As String = ""
                                '構造物条件
                                '小型規模
                                'クレーン
                                'Pump
                                'Pump条件追加
                                If strPDF条件.Contains("小型構造物") Then
                                    '打設地上高さ2m以下
                                    Naiyou = "打設地上高さ2m以下"
                                Else
                                    '打設量10m3/日未満かつ打設地上高さ2m以下
                                    Naiyou = "打設量10m3/日未満かつ打設地上高さ2m以下"
                                End If
                                For Each obj As KeyValuePair(Of String, Object) In DicPdf明細
                                    Dim strKoumoku As String = dc.ValueGet(DicPdf明細(obj.Key), "名称", "")
                                    If strPDF条件.Contains("小型構造物") Then
                                        If StrConv(strKoumoku, vbWide).Contains("クレーン") Then
                                            Naiyou = "打設地上高さ2m超28m以下、水平距離30m以下"
                                        End If
                                    Else
                                        If StrConv(strKoumoku, vbWide).Contains("ポンプ") Then
                                            '打設量10m3/日以上又は打設地上高さ2m超
                                            Naiyou = "打設量10m3/日以上又は打設地上高さ2m超"
                                        End If
                                    End If
                                Next

                                ' Naiyou is appended to the first CRLF line. Only the second line
                                ' is kept after it, and any further lines are dropped.
                                If Split(strPDF条件, vbCrLf).Count > 1 Then
                                    strPDF条件 = Split(strPDF条件, vbCrLf)(0) & " " & Naiyou & vbCrLf _
                                    & Split(strPDF条件, vbCrLf)(1)
                                Else
                                    strPDF条件 = Split(strPDF条件, vbCrLf)(0) & " " & Naiyou
                                End If
                                If Not strPDF条件.Contains("現場内小運搬") Then
                                    strPDF条件 = strPDF条件 & " 現場内小運搬無 "
                                End If

                                Exit Select

                            Case gstr単価表コード.Contains("B3K00010-410010-00") 'B3K00010-410010-00

                                ' Only a detail count of exactly 6 or 7 changes the text, keeping
                                ' the first line plus the marker. Any other count leaves it
                                ' untouched.
                                If DicPdf明細.Count = 6 Then : strPDF条件 = Split(strPDF条件, vbCrLf)(0) & " 補足材料無し"
                                ElseIf DicPdf明細.Count = 7 Then : strPDF条件 = Split(strPDF条件, vbCrLf)(0) & " 補足材料有り"
                                End If

                                Exit Select

                        End Select
                    End If

                    'st.2021.10.18 Dic明細一覧($DicPdf明細)でレディーミクストコンクリートとアスファルト混合物がある場合

                    For Each DicItem As KeyValuePair(Of String, Object) In DicPdf明細
                        ' Only values whose runtime type is a two-argument generic Dictionary are
                        ' inspected; other values are skipped.
                        If DicItem.Value.GetType.Name = "Dictionary`2" Then
                            Dim koumoku As String = dc.ValueGet(DicPdf明細(DicItem.Key), "名称", "")
                            Dim kikaku As String = dc.ValueGet(DicPdf明細(DicItem.Key), "規格", "")
                            ' The text is padded with a trailing space so a " 小 " token at the
                            ' very end still matches. Exit For stops at the first concrete item,
                            ' so the PK checks below and all later items are skipped once it
                            ' matches.
                            If koumoku IsNot Nothing AndAlso StrConv(koumoku, vbWide).Contains("レディーミクストコンクリート") Then
                                If (strPDF条件.Trim & " ").Contains(" 小 ") Then
                                    strPDF条件 = skData.skReplace(strPDF条件.Trim & " ", " 小 ", " ").Trim
                                    strPDF条件 = strPDF条件 & " 小型車割増有 "
                                Else
                                    strPDF条件 = strPDF条件 & " 小型車割増無 "
                                End If
                                Exit For
                            ElseIf koumoku IsNot Nothing AndAlso StrConv(koumoku, vbWide).Contains("アスファルト混合物") Then
                                If (strPDF条件.Trim & " ").Contains(" 小型 ") Then
                                    strPDF条件 = skData.skReplace(strPDF条件.Trim & " ", " 小型 ", " ").Trim
                                    strPDF条件 = strPDF条件 & " 小型車割増有 "
                                Else
                                    strPDF条件 = strPDF条件 & " 小型車割増無 "
                                End If
                                If (strPDF条件.Trim & " ").Contains(" 夜間 ") Then
                                    strPDF条件 = skData.skReplace(strPDF条件.Trim & " ", " 夜間 ", " ").Trim
                                    strPDF条件 = strPDF条件 & " 夜間割増有 "
                                Else
                                    strPDF条件 = strPDF条件 & " 夜間割増無 "
                                End If
                            End If
                            ' The spec code is attached directly to the coat token, e.g. "
                            ' ﾌﾟﾗｲﾑｺ-ﾄ " becomes " ﾌﾟﾗｲﾑｺ-ﾄPK-3 ", and only when that spec appears
                            ' in the detail's 規格.
                            If kikaku IsNot Nothing AndAlso kikaku.Contains("PK-3") AndAlso (strPDF条件.Trim & " ").Contains(" ﾌﾟﾗｲﾑｺ-ﾄ ") Then
                                strPDF条件 = skData.skReplace(strPDF条件.Trim & " ", " ﾌﾟﾗｲﾑｺ-ﾄ ", " ﾌﾟﾗｲﾑｺ-ﾄPK-3 ").Trim
                            End If
                            If kikaku IsNot Nothing AndAlso kikaku.Contains("PK-4") AndAlso (strPDF条件.Trim & " ").Contains(" ﾀｯｸｺ-ﾄ ") Then
                                strPDF条件 = skData.skReplace(strPDF条件.Trim & " ", " ﾀｯｸｺ-ﾄ ", " ﾀｯｸｺ-ﾄPK-4 ").Trim
                            End If
                        End If
                    Next

                    'ed.

                    'st.2021.11.16
                    strPDF条件 = skData.skReplace(strPDF条件, "目地板 瀝青質目地板 t[ｲｺ-ﾙ]10mm", "目地板 瀝青質目地板t[ｲｺ-ﾙ]10mm")
                    ' These fixed rewrites join or split words so that the later space-based
                    ' tokenising yields the intended tokens.
                    strPDF条件 = skData.skReplace(strPDF条件, "目地板 瀝青繊維質目地板 t[ｲｺ-ﾙ]10mm", "目地板 瀝青繊維質目地板t[ｲｺ-ﾙ]10mm")
                    strPDF条件 = skData.skReplace(strPDF条件, ")一般養生", ") 一般養生")

                    ' Percentage suffixes are dropped, e.g. "高炉60%" becomes "高炉".
                    strPDF条件 = skData.skReplace(strPDF条件, "高炉60%", "高炉")
                    strPDF条件 = skData.skReplace(strPDF条件, "普通60%", "普通")

                    strPDF条件 = skData.skReplace(strPDF条件, "高炉55%", "高炉")
                    strPDF条件 = skData.skReplace(strPDF条件, "普通55%", "普通")
                    If strPDF条件.Contains("砕石 RC") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "砕石 RC", "砕石RC")
                    End If
                    If strPDF条件.Contains("砕石 C") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "砕石 C", "砕石C")
                    End If
                    If strPDF条件.Contains("砕石 RM") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "砕石 RM", "砕石RM")
                    End If
                    If strPDF条件.Contains("砕石 M") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "砕石 M", "砕石M")
                    End If
                    If strPDF条件.Contains("ﾗﾝ RC") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "ﾗﾝ RC", "ﾗﾝRC")
                    End If
                    If strPDF条件.Contains("ﾗﾝ C") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "ﾗﾝ C", "ﾗﾝC")
                    End If
                    ' Inserts a space before ﾊﾞｯｸﾎｳ山積 when a non-space character precedes it. The
                    ' > 0 test guarantees that a preceding character exists.
                    If strPDF条件.IndexOf("ﾊﾞｯｸﾎｳ山積") > 0 AndAlso Not String.IsNullOrWhiteSpace(strPDF条件.Substring(strPDF条件.IndexOf("ﾊﾞｯｸﾎｳ山積") - 1, 1)) Then
                        strPDF条件 = strPDF条件.Substring(0, strPDF条件.IndexOf("ﾊﾞｯｸﾎｳ山積")) & " " &
                                strPDF条件.Substring(strPDF条件.IndexOf("ﾊﾞｯｸﾎｳ山積"))
                    End If
                    If strPDF条件.Contains("一般型枠") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "一般型枠", "一般型枠 ")
                    End If
                    If strPDF条件.Contains("未満基礎") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "未満基礎", "未満 基礎")
                    End If
                    If strPDF条件.Contains(")厚") Then
                        strPDF条件 = skData.skReplace(strPDF条件, ")厚", ") 厚")
                    End If
                    If strPDF条件.Contains("台付管据付") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "台付管据付", "台付管 据付")
                    End If
                    If strPDF条件.Contains("台付管撤去") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "台付管撤去", "台付管 撤去")
                    End If
                    If strPDF条件.Contains("個)据付") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "個)据付", "個) 据付")
                    End If
                    If strPDF条件.Contains("個)撤去") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "個)撤去", "個) 撤去")
                    End If
                    If strPDF条件.Contains("人力軟岩") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "人力軟岩", "人力 軟岩")
                    End If
                    If strPDF条件.Contains("人力硬岩") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "人力硬岩", "人力 硬岩")
                    End If
                    If strPDF条件.Contains("人力土砂") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "人力土砂", "人力 土砂")
                    End If
                    If strPDF条件.Contains("障害等無し積込作業有") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "障害等無し積込作業有", "障害等無し 積込作業有")
                    End If
                    If strPDF条件.Contains("18-8-20(25)高炉") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "18-8-20(25)高炉", "18-8-25高炉")
                    End If
                    If strPDF条件.Contains("24-8-20(25)高炉") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "24-8-20(25)高炉", "24-8-25(20)高炉")
                    End If
                    If strPDF条件.Contains("軟岩軟岩") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "軟岩軟岩", "軟岩 軟岩")
                    End If
                    If strPDF条件.Contains("硬岩硬岩") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "硬岩硬岩", "硬岩 硬岩")
                    End If
                    If strPDF条件.Contains(" 一般･特殊養生(練炭)") Then
                        strPDF条件 = skData.skReplace(strPDF条件, " 一般･特殊養生(練炭)", " 一般養生･特殊養生(練炭)")
                    End If
                    If strPDF条件.Contains("土砂平均") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "土砂平均", "土砂 平均")
                    End If
                    If strPDF条件.Contains("表層(歩道部)平均") Then
                        strPDF条件 = skData.skReplace(strPDF条件, "表層(歩道部)平均", "表層(歩道部) 平均")
                    End If
                    'ﾀｲﾔ損耗費(良好)含む
                    strPDF条件 = skData.skReplace(strPDF条件, "ﾀｲﾔ損耗費(良好)含む", "")
                    'ed.

                    '全角スペースを半角に.
                    strPDF条件 = skData.skReplace(strPDF条件, "　", " ")
                    '二重スペースを一つに.
                    strPDF条件 = skData.skReplace(strPDF条件, "  ", " ")
                    ' Two passes reduce any run of up to four spaces to one. Five spaces become
                    ' three, then two.
                    strPDF条件 = skData.skReplace(strPDF条件, "  ", " ")

                    ' Appending CRLF guarantees the split yields at least two elements. The empty
                    ' second element only adds a trailing space, which the blank-token skip then
                    ' drops.
                    If Split(strPDF条件, vbCrLf).Count = 1 Then
                        strPDF条件 = strPDF条件 & vbCrLf
                    End If

                    'ｺｰﾄﾞ及び数量は削除
                    Dim StrConditionArray() As String = Split(strPDF条件, vbCrLf)
                    ' Drops the first token of the first line by keeping the text from its first
                    ' space onward, e.g. "ABC 1 x" becomes " 1 x". With no space, the whole line
                    ' is cleared.
                    StrConditionArray(0) = skData.skReplace(StrConditionArray(0), "　", " ").Trim
                    If StrConditionArray(0).IndexOf(" ") > -1 Then
                        StrConditionArray(0) = StrConditionArray(0).Substring(StrConditionArray(0).IndexOf(" "))
                    Else
                        StrConditionArray(0) = ""
                    End If
                    ' Joining with spaces flattens all lines into one stream, so tokens from every
                    ' line are processed together.
                    strPDF条件 = Join(StrConditionArray, " ")

                    Dim str10分割条件 As String = ""
                    Dim dicCri As New Dictionary(Of String, String)  '寸法対応
                    ' Each token is skipped if it is blank, a lone parenthesis, a 締固密度 or 厚み補正
                    ' token, or a duplicate. Duplicates are compared in wide form, so narrow and
                    ' wide spellings count as the same token. The first occurrence passes through
                    ' KeywordHenkanToKey and is joined with "[改行]".
                    For Each str10分割条件1 As String In Split(strPDF条件, " ")
                        If String.IsNullOrWhiteSpace(str10分割条件1) _
                                        Or str10分割条件1.Trim = "(" Or str10分割条件1.Trim = ")" Then
                            Continue For
                        ElseIf str10分割条件1.Contains("締固密度") Then
                            Continue For
                        ElseIf str10分割条件1.Contains("厚み補正") Then
                            Continue For
                        Else
                            If dicCri.ContainsKey(StrConv(str10分割条件1, vbWide)) Then
                                Continue For
                            Else
                                dicCri.Add(StrConv(str10分割条件1, vbWide), "")
                            End If
                        End If
                        If Not String.IsNullOrWhiteSpace(str10分割条件) Then
                            str10分割条件 = str10分割条件 & "[改行]"
                        End If
                        str10分割条件 = str10分割条件 &
                            skData.KeywordHenkanToKey(str10分割条件1)

                    Next
                    strPDF条件 = str10分割条件

                End If

                ' Success is reported whether or not the text was reshaped.
                Return True

            Catch ex As Exception
                myEventlog.WriteEntry(ex.Message, EventLogEntryType.Warning, 1) 'ｲﾍﾞﾝﾄﾛｸﾞ出力
                myFilelog.Append(ex.Message, EventLogEntryType.Warning, 1) 'ﾛｸﾞ出力
                Return False
            End Try
        End Function

    End Class
